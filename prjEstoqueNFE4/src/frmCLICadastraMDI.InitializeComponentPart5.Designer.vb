Partial Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCLICadastraMDI))
        Me.pnlDataAdt.Controls.Add(Me.chkDtaAltIni)
        Me.pnlDataAdt.Controls.Add(Me.chkDtaCriFim)
        Me.pnlDataAdt.Controls.Add(Me.chkDtaCriIni)
        Me.pnlDataAdt.Controls.Add(Me.txtDtaAltFim)
        Me.pnlDataAdt.Controls.Add(Me.txtDtaAltIni)
        Me.pnlDataAdt.Controls.Add(Me.cboUsuEdt)
        Me.pnlDataAdt.Controls.Add(Me.cboUsuAdt)
        Me.pnlDataAdt.Controls.Add(Me.txtDtaCriFim)
        Me.pnlDataAdt.Controls.Add(Me.txtDtaCriIni)
        Me.pnlDataAdt.Location = New System.Drawing.Point(376, 72)
        Me.pnlDataAdt.Name = "pnlDataAdt"
        Me.pnlDataAdt.Size = New System.Drawing.Size(419, 68)
        Me.pnlDataAdt.TabIndex = 10
        Me.pnlDataAdt.Visible = False
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(4, 40)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(60, 20)
        Me.Label23.TabIndex = 25
        Me.Label23.Text = "Alteração"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(4, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 20)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "Inclusão"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(291, 4)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(118, 13)
        Me.Label21.TabIndex = 23
        Me.Label21.Text = "Data Final"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(175, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(118, 13)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Data inicial"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(64, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 13)
        Me.Label4.TabIndex = vAltCtrl
        Me.Label4.Text = "Usuário"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkDtaAltFim
        '
        Me.chkDtaAltFim.AccessibleDescription = ""
        Me.chkDtaAltFim.AccessibleName = "txtDtaAltFim"
        Me.chkDtaAltFim.AutoSize = True
        Me.chkDtaAltFim.Location = New System.Drawing.Point(294, 45)
        Me.chkDtaAltFim.Name = "chkDtaAltFim"
        Me.chkDtaAltFim.Size = New System.Drawing.Size(15, 14)
        Me.chkDtaAltFim.TabIndex = 20
        Me.chkDtaAltFim.UseVisualStyleBackColor = True
        '
        'chkDtaAltIni
        '
        Me.chkDtaAltIni.AccessibleName = "txtDtaAltIni"
        Me.chkDtaAltIni.AutoSize = True
        Me.chkDtaAltIni.Location = New System.Drawing.Point(178, 45)
        Me.chkDtaAltIni.Name = "chkDtaAltIni"
        Me.chkDtaAltIni.Size = New System.Drawing.Size(15, 14)
        Me.chkDtaAltIni.TabIndex = 19
        Me.chkDtaAltIni.UseVisualStyleBackColor = True
        '
        'chkDtaCriFim
        '
        Me.chkDtaCriFim.AccessibleName = "txtDtaCriFim"
        Me.chkDtaCriFim.AutoSize = True
        Me.chkDtaCriFim.Location = New System.Drawing.Point(294, 24)
        Me.chkDtaCriFim.Name = "chkDtaCriFim"
        Me.chkDtaCriFim.Size = New System.Drawing.Size(15, 14)
        Me.chkDtaCriFim.TabIndex = 18
        Me.chkDtaCriFim.UseVisualStyleBackColor = True
        '
        'chkDtaCriIni
        '
        Me.chkDtaCriIni.AccessibleName = "txtDtaCriIni"
        Me.chkDtaCriIni.AutoSize = True
        Me.chkDtaCriIni.Location = New System.Drawing.Point(178, 24)
        Me.chkDtaCriIni.Name = "chkDtaCriIni"
        Me.chkDtaCriIni.Size = New System.Drawing.Size(15, 14)
        Me.chkDtaCriIni.TabIndex = 17
        Me.chkDtaCriIni.UseVisualStyleBackColor = True
        '
        'txtDtaAltFim
        '
        Me.txtDtaAltFim.Checked = False
        Me.txtDtaAltFim.CustomFormat = " "
        Me.txtDtaAltFim.Enabled = False
        Me.txtDtaAltFim.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaAltFim.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaAltFim.Location = New System.Drawing.Point(311, 40)
        Me.txtDtaAltFim.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaAltFim.Name = "txtDtaAltFim"
        Me.txtDtaAltFim.Size = New System.Drawing.Size(99, 20)
        Me.txtDtaAltFim.TabIndex = 16
        Me.txtDtaAltFim.TabStop = False
        Me.txtDtaAltFim.Tag = "dd/MM/yyyy"
        Me.txtDtaAltFim.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'txtDtaAltIni
        '
        Me.txtDtaAltIni.Checked = False
        Me.txtDtaAltIni.CustomFormat = " "
        Me.txtDtaAltIni.Enabled = False
        Me.txtDtaAltIni.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaAltIni.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaAltIni.Location = New System.Drawing.Point(194, 40)
        Me.txtDtaAltIni.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaAltIni.Name = "txtDtaAltIni"
        Me.txtDtaAltIni.Size = New System.Drawing.Size(99, 20)
        Me.txtDtaAltIni.TabIndex = 15
        Me.txtDtaAltIni.TabStop = False
        Me.txtDtaAltIni.Tag = "dd/MM/yyyy"
        Me.txtDtaAltIni.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'cboUsuEdt
        '
        Me.cboUsuEdt.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cboUsuEdt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUsuEdt.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUsuEdt.FormattingEnabled = True
        Me.cboUsuEdt.Location = New System.Drawing.Point(64, 41)
        Me.cboUsuEdt.Name = "cboUsuEdt"
        Me.cboUsuEdt.Size = New System.Drawing.Size(110, 20)
        Me.cboUsuEdt.TabIndex = 14
        '
        'cboUsuAdt
        '
        Me.cboUsuAdt.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cboUsuAdt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUsuAdt.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUsuAdt.FormattingEnabled = True
        Me.cboUsuAdt.Location = New System.Drawing.Point(64, 20)
        Me.cboUsuAdt.Name = "cboUsuAdt"
        Me.cboUsuAdt.Size = New System.Drawing.Size(110, 20)
        Me.cboUsuAdt.TabIndex = 11
        '
        'txtDtaCriFim
        '
        Me.txtDtaCriFim.Checked = False
        Me.txtDtaCriFim.CustomFormat = " "
        Me.txtDtaCriFim.Enabled = False
        Me.txtDtaCriFim.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaCriFim.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaCriFim.Location = New System.Drawing.Point(311, 20)
        Me.txtDtaCriFim.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaCriFim.Name = "txtDtaCriFim"
        Me.txtDtaCriFim.Size = New System.Drawing.Size(99, 20)
        Me.txtDtaCriFim.TabIndex = 13
        Me.txtDtaCriFim.TabStop = False
        Me.txtDtaCriFim.Tag = "dd/MM/yyyy"
        Me.txtDtaCriFim.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'txtDtaCriIni
        '
        Me.txtDtaCriIni.Checked = False
        Me.txtDtaCriIni.CustomFormat = " "
        Me.txtDtaCriIni.Enabled = False
        Me.txtDtaCriIni.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaCriIni.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaCriIni.Location = New System.Drawing.Point(194, 19)
        Me.txtDtaCriIni.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaCriIni.Name = "txtDtaCriIni"
        Me.txtDtaCriIni.Size = New System.Drawing.Size(99, 20)
        Me.txtDtaCriIni.TabIndex = 12
        Me.txtDtaCriIni.TabStop = False
        Me.txtDtaCriIni.Tag = "dd/MM/yyyy"
        Me.txtDtaCriIni.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'txtObsCom
        '
        Me.txtObsCom.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtObsCom.ForeColor = System.Drawing.Color.DarkGray
        Me.txtObsCom.Location = New System.Drawing.Point(150, 694)
        Me.txtObsCom.Multiline = True
        Me.txtObsCom.Name = "txtObsCom"
        Me.txtObsCom.Size = New System.Drawing.Size(100, 20)
        Me.txtObsCom.TabIndex = 125
        Me.txtObsCom.Visible = False
        '
        'tabHidden
        '
        Me.tabHidden.Controls.Add(Me.TabPage1)
        Me.tabHidden.Controls.Add(Me.TabPage2)
        Me.tabHidden.Location = New System.Drawing.Point(272, 694)
        Me.tabHidden.Name = "tabHidden"
        Me.tabHidden.SelectedIndex = 0
        Me.tabHidden.Size = New System.Drawing.Size(74, 29)
        Me.tabHidden.TabIndex = 126
        Me.tabHidden.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(66, 3)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(66, 3)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'PictDumm1
        '
        Me.PictDumm1.Location = New System.Drawing.Point(848, 396)
        Me.PictDumm1.Name = "PictDumm1"
        Me.PictDumm1.Size = New System.Drawing.Size(100, 50)
        Me.PictDumm1.TabIndex = 127
        Me.PictDumm1.TabStop = False
        Me.PictDumm1.Visible = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.White
        Me.ImageList2.Images.SetKeyName(0, "imgStatus_0.png")
        Me.ImageList2.Images.SetKeyName(1, "imgStatus_1.png")
        Me.ImageList2.Images.SetKeyName(2, "imgStatus_2.png")
        Me.ImageList2.Images.SetKeyName(3, "imgStatus_3.png")
        Me.ImageList2.Images.SetKeyName(4, "imgStatus_4.png")
        Me.ImageList2.Images.SetKeyName(5, "imgStatus_5.png")
        Me.ImageList2.Images.SetKeyName(6, "imgStatus_6.png")
        Me.ImageList2.Images.SetKeyName(7, "imgStatus_7.png")
        Me.ImageList2.Images.SetKeyName(8, "imgStatus_8.png")
        Me.ImageList2.Images.SetKeyName(9, "imgStatus_9.png")
        Me.ImageList2.Images.SetKeyName(10, "imgStatus_10.png")
        Me.ImageList2.Images.SetKeyName(11, "imgStatus_11.png")
        '
        'sayTotalGeral
        '
        Me.sayTotalGeral.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayTotalGeral.Location = New System.Drawing.Point(685, 295)
        Me.sayTotalGeral.Name = "sayTotalGeral"
        Me.sayTotalGeral.Size = New System.Drawing.Size(95, 13)
        Me.sayTotalGeral.TabIndex = 150
        Me.sayTotalGeral.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmCLICadastraMDI
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancela
        Me.ClientSize = New System.Drawing.Size(948, 786)
        Me.Controls.Add(Me.PictDumm1)
        Me.Controls.Add(Me.tabHidden)
        Me.Controls.Add(Me.txtObsCom)
        Me.Controls.Add(Me.pnlPrincipal)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCLICadastraMDI"
        Me.Text = "Cadastro de Clientes"
        Me.pnlPrincipal.ResumeLayout(False)
        Me.pnlExtend.ResumeLayout(False)
        Me.TabExtend.ResumeLayout(False)
        Me.TabExt_1.ResumeLayout(False)
        CType(Me.sprContato, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitItens_0.ResumeLayout(False)
        Me.pnlTitItens_0.PerformLayout()
        Me.TabExt_2.ResumeLayout(False)
        CType(Me.sprEvento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitItens_1.ResumeLayout(False)
        Me.pnlTitItens_1.PerformLayout()
        Me.pnlProcesso.ResumeLayout(False)
        CType(Me.sprProcesso, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabExt_3.ResumeLayout(False)
        Me.pnlScrollOrca.ResumeLayout(False)
        CType(Me.sprItensOrc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitItens_2.ResumeLayout(False)
        Me.pnlTitItens_2.PerformLayout()
        Me.TabExt_4.ResumeLayout(False)
        CType(Me.txtVlrTotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprItens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitItens_3.ResumeLayout(False)
        Me.pnlTitItens_3.PerformLayout()
        Me.TabExt_5.ResumeLayout(False)
        CType(Me.sprMovFinanceiro, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitItens_4.ResumeLayout(False)
        Me.pnlTitItens_4.PerformLayout()
        Me.TabExt_6.ResumeLayout(False)
        Me.pnlTitItens_5.ResumeLayout(False)
        Me.pnlTitItens_5.PerformLayout()
        Me.TabExt_7.ResumeLayout(False)
        CType(Me.txtVlrDesCta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSaldoIni, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprExtrato, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitItens_6.ResumeLayout(False)
        Me.pnlTitItens_6.PerformLayout()
        Me.pnlEdicao.ResumeLayout(False)
        Me.pnlEdicao.PerformLayout()
        CType(Me.txtVlrLimite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_Endereco.ResumeLayout(False)
        Me.Tab_end_fat.ResumeLayout(False)
        Me.Tab_end_fat.PerformLayout()
        Me.Tab_end_ent.ResumeLayout(False)
        Me.Tab_end_ent.PerformLayout()
        Me.Tab_end_cob.ResumeLayout(False)
        Me.Tab_end_cob.PerformLayout()
        Me.pnlInfEdic.ResumeLayout(False)
        Me.pnlInfEdic.PerformLayout()
        Me.pnlComando.ResumeLayout(False)
        Me.pnlComando.PerformLayout()
        Me.pnlCursor.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.pnlDataAdt.ResumeLayout(False)
        Me.pnlDataAdt.PerformLayout()
        Me.tabHidden.ResumeLayout(False)
        CType(Me.PictDumm1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
