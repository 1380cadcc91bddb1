Partial Class frmMATCadPedVenda
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMATCadPedVenda))
        Me.txtEndBai.CampoRet9 = Nothing
        Me.txtEndBai.ComboWidth = 0
        Me.txtEndBai.Connect = Nothing
        Me.txtEndBai.FlaDesprezaHifen = False
        Me.txtEndBai.FlaNoCursor = False
        Me.txtEndBai.FlaNoMatch = True
        Me.txtEndBai.FlaPesqAvancada = False
        Me.txtEndBai.Location = New System.Drawing.Point(471, 25)
        Me.txtEndBai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndBai.MaxLeght = 32767
        Me.txtEndBai.Name = "txtEndBai"
        Me.txtEndBai.Size = New System.Drawing.Size(204, 20)
        Me.txtEndBai.SQL = Nothing
        Me.txtEndBai.TabIndex = 24
        Me.txtNomVend.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomVend.CampoCodigo = "CodFunc"
        Me.txtNomVend.CampoPesquisa = "NomFunc"
        Me.txtNomVend.CampoRet1 = Nothing
        Me.txtNomVend.CampoRet2 = Nothing
        Me.txtNomVend.CampoRet3 = Nothing
        Me.txtNomVend.CampoRet4 = Nothing
        Me.txtNomVend.CampoRet5 = Nothing
        Me.txtNomVend.CampoRet6 = Nothing
        Me.txtNomVend.CampoRet7 = Nothing
        Me.txtNomVend.CampoRet8 = Nothing
        Me.txtNomVend.CampoRet9 = Nothing
        Me.txtNomVend.ComboWidth = 0
        Me.txtNomVend.Connect = Nothing
        Me.txtNomVend.FlaDesprezaHifen = False
        Me.txtNomVend.FlaNoCursor = False
        Me.txtNomVend.FlaNoMatch = False
        Me.txtNomVend.FlaPesqAvancada = False
        Me.txtNomVend.Location = New System.Drawing.Point(332, 208)
        Me.txtNomVend.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomVend.MaxLeght = 32767
        Me.txtNomVend.Name = "txtNomVend"
        Me.txtNomVend.Size = New System.Drawing.Size(138, 18)
        Me.txtNomVend.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        Me.txtNomVend.TabIndex = 127
        Me.lblCidade.BackColor = System.Drawing.Color.Transparent
        Me.lblCidade.Location = New System.Drawing.Point(136, 24)
        Me.lblCidade.Name = "lblCidade"
        Me.lblCidade.Size = New System.Drawing.Size(76, 20)
        Me.lblCidade.TabIndex = 95
        Me.lblCidade.Text = "Cidade"
        Me.lblCidade.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtCodVend.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodVend.Location = New System.Drawing.Point(285, 208)
        Me.txtCodVend.Name = "txtCodVend"
        Me.txtCodVend.Size = New System.Drawing.Size(45, 13)
        Me.txtCodVend.TabIndex = 126
        Me.ComboBox1.BackColor = System.Drawing.SystemColors.Window
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ComboBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Consumidor", "Revenda", "Industria"})
        Me.ComboBox1.Location = New System.Drawing.Point(91, 200)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(110, 22)
        Me.ComboBox1.TabIndex = 125
        Me.cmdDetObs.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.cmdDetObs.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.cmdDetObs.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.cmdDetObs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDetObs.Location = New System.Drawing.Point(654, 87)
        Me.cmdDetObs.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDetObs.Name = "cmdDetObs"
        Me.cmdDetObs.Size = New System.Drawing.Size(21, 20)
        Me.cmdDetObs.TabIndex = 35
        Me.cmdDetObs.TabStop = False
        Me.cmdDetObs.UseVisualStyleBackColor = False
        Me.txtObs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObs.Location = New System.Drawing.Point(285, 88)
        Me.txtObs.Margin = New System.Windows.Forms.Padding(0)
        Me.txtObs.MaxLength = 50
        Me.txtObs.Name = "txtObs"
        Me.txtObs.Size = New System.Drawing.Size(367, 20)
        Me.txtObs.TabIndex = 34
        Me.lblRazSoc.BackColor = System.Drawing.Color.Transparent
        Me.lblRazSoc.Location = New System.Drawing.Point(6, 3)
        Me.lblRazSoc.Name = "lblRazSoc"
        Me.lblRazSoc.Size = New System.Drawing.Size(84, 21)
        Me.lblRazSoc.TabIndex = 89
        Me.lblRazSoc.Text = " Raz. Social"
        Me.lblRazSoc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtDDD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDDD.Location = New System.Drawing.Point(91, 67)
        Me.txtDDD.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDDD.MaxLength = 4
        Me.txtDDD.Name = "txtDDD"
        Me.txtDDD.Size = New System.Drawing.Size(36, 20)
        Me.txtDDD.TabIndex = 128
        Me.lblGen_1.BackColor = System.Drawing.Color.Transparent
        Me.lblGen_1.Location = New System.Drawing.Point(6, 108)
        Me.lblGen_1.Name = "lblGen_1"
        Me.lblGen_1.Size = New System.Drawing.Size(84, 21)
        Me.lblGen_1.TabIndex = 129
        Me.lblGen_1.Text = "Atividade"
        Me.lblGen_1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtCodAtv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodAtv.Location = New System.Drawing.Point(92, 109)
        Me.txtCodAtv.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodAtv.MaxLength = 4
        Me.txtCodAtv.Name = "txtCodAtv"
        Me.txtCodAtv.Size = New System.Drawing.Size(36, 20)
        Me.txtCodAtv.TabIndex = 130
        Me.txtNomAtv.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomAtv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomAtv.CampoCodigo = "SeqReg"
        Me.txtNomAtv.CampoPesquisa = "NomAtv"
        Me.txtNomAtv.CampoRet1 = "CodAtv"
        Me.txtNomAtv.CampoRet2 = Nothing
        Me.txtNomAtv.CampoRet3 = Nothing
        Me.txtNomAtv.CampoRet4 = Nothing
        Me.txtNomAtv.CampoRet5 = Nothing
        Me.txtNomAtv.CampoRet6 = Nothing
        Me.txtNomAtv.CampoRet7 = Nothing
        Me.txtNomAtv.CampoRet8 = Nothing
        Me.txtNomAtv.CampoRet9 = Nothing
        Me.txtNomAtv.ComboWidth = 0
        Me.txtNomAtv.Connect = Nothing
        Me.txtNomAtv.FlaDesprezaHifen = False
        Me.txtNomAtv.FlaNoCursor = False
        Me.txtNomAtv.FlaNoMatch = False
        Me.txtNomAtv.FlaPesqAvancada = False
        Me.txtNomAtv.Location = New System.Drawing.Point(129, 109)
        Me.txtNomAtv.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomAtv.MaxLeght = 32767
        Me.txtNomAtv.Name = "txtNomAtv"
        Me.txtNomAtv.Size = New System.Drawing.Size(245, 20)
        Me.txtNomAtv.SQL = "SELECT * FROM SysAtividade ORDER BY NomAtv"
        Me.txtNomAtv.TabIndex = 131
        Me.lblGen_27.BackColor = System.Drawing.Color.Transparent
        Me.lblGen_27.Location = New System.Drawing.Point(0, 48)
        Me.lblGen_27.Name = "lblGen_27"
        Me.lblGen_27.Size = New System.Drawing.Size(92, 14)
        Me.lblGen_27.TabIndex = 120
        Me.lblGen_27.Text = "Contato"
        Me.lblGen_27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtContatoNew.BackColor = System.Drawing.SystemColors.Window
        Me.txtContatoNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContatoNew.CampoCodigo = "SeqCon"
        Me.txtContatoNew.CampoPesquisa = "Nome"
        Me.txtContatoNew.CampoRet1 = "EMail"
        Me.txtContatoNew.CampoRet2 = Nothing
        Me.txtContatoNew.CampoRet3 = Nothing
        Me.txtContatoNew.CampoRet4 = Nothing
        Me.txtContatoNew.CampoRet5 = Nothing
        Me.txtContatoNew.CampoRet6 = Nothing
        Me.txtContatoNew.CampoRet7 = Nothing
        Me.txtContatoNew.CampoRet8 = Nothing
        Me.txtContatoNew.CampoRet9 = Nothing
        Me.txtContatoNew.ComboWidth = 0
        Me.txtContatoNew.Connect = Nothing
        Me.txtContatoNew.FlaDesprezaHifen = False
        Me.txtContatoNew.FlaNoCursor = False
        Me.txtContatoNew.FlaNoMatch = True
        Me.txtContatoNew.FlaPesqAvancada = False
        Me.txtContatoNew.Location = New System.Drawing.Point(95, 45)
        Me.txtContatoNew.Margin = New System.Windows.Forms.Padding(0)
        Me.txtContatoNew.MaxLeght = 32767
        Me.txtContatoNew.Name = "txtContatoNew"
        Me.txtContatoNew.Size = New System.Drawing.Size(525, 20)
        Me.txtContatoNew.SQL = "SELECT * FROM StContato "
        Me.txtContatoNew.TabIndex = 121
        Me.cmdContato.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.cmdContato.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.cmdContato.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.cmdContato.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdContato.Location = New System.Drawing.Point(620, 45)
        Me.cmdContato.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdContato.Name = "cmdContato"
        Me.cmdContato.Size = New System.Drawing.Size(21, 20)
        Me.cmdContato.TabIndex = 122
        Me.cmdContato.TabStop = False
        Me.cmdContato.UseVisualStyleBackColor = False
        Me.lblGen_4.BackColor = System.Drawing.Color.Transparent
        Me.lblGen_4.Location = New System.Drawing.Point(39, 150)
        Me.lblGen_4.Name = "lblGen_4"
        Me.lblGen_4.Size = New System.Drawing.Size(84, 21)
        Me.lblGen_4.TabIndex = 132
        Me.lblGen_4.Text = "Conta"
        Me.lblGen_4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtColCodDest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtColCodDest.Location = New System.Drawing.Point(124, 151)
        Me.txtColCodDest.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColCodDest.MaxLength = 4
        Me.txtColCodDest.Name = "txtColCodDest"
        Me.txtColCodDest.Size = New System.Drawing.Size(36, 20)
        Me.txtColCodDest.TabIndex = 133
        Me.txtColNomDestino.BackColor = System.Drawing.SystemColors.Window
        Me.txtColNomDestino.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtColNomDestino.CampoCodigo = "SeqReg"
        Me.txtColNomDestino.CampoPesquisa = "Nome"
        Me.txtColNomDestino.CampoRet1 = "Codigo"
        Me.txtColNomDestino.CampoRet2 = Nothing
        Me.txtColNomDestino.CampoRet3 = Nothing
        Me.txtColNomDestino.CampoRet4 = Nothing
        Me.txtColNomDestino.CampoRet5 = Nothing
        Me.txtColNomDestino.CampoRet6 = Nothing
        Me.txtColNomDestino.CampoRet7 = Nothing
        Me.txtColNomDestino.CampoRet8 = Nothing
        Me.txtColNomDestino.CampoRet9 = Nothing
        Me.txtColNomDestino.ComboWidth = 0
        Me.txtColNomDestino.Connect = Nothing
        Me.txtColNomDestino.FlaDesprezaHifen = False
        Me.txtColNomDestino.FlaNoCursor = False
        Me.txtColNomDestino.FlaNoMatch = False
        Me.txtColNomDestino.FlaPesqAvancada = False
        Me.txtColNomDestino.Location = New System.Drawing.Point(161, 151)
        Me.txtColNomDestino.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColNomDestino.MaxLeght = 32767
        Me.txtColNomDestino.Name = "txtColNomDestino"
        Me.txtColNomDestino.Size = New System.Drawing.Size(165, 20)
        Me.txtColNomDestino.SQL = "SELECT * FROM SysAtividade ORDER BY NomAtv"
        Me.txtColNomDestino.TabIndex = 134
        Me.txtColCodSubDest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtColCodSubDest.Location = New System.Drawing.Point(327, 151)
        Me.txtColCodSubDest.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColCodSubDest.MaxLength = 8
        Me.txtColCodSubDest.Name = "txtColCodSubDest"
        Me.txtColCodSubDest.Size = New System.Drawing.Size(62, 20)
        Me.txtColCodSubDest.TabIndex = 135
        Me.txtColNomSubDestino.BackColor = System.Drawing.SystemColors.Window
        Me.txtColNomSubDestino.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtColNomSubDestino.CampoCodigo = "SeqReg"
        Me.txtColNomSubDestino.CampoPesquisa = "NomSubCta"
        Me.txtColNomSubDestino.CampoRet1 = "CodSubCta"
        Me.txtColNomSubDestino.CampoRet2 = Nothing
        Me.txtColNomSubDestino.CampoRet3 = Nothing
        Me.txtColNomSubDestino.CampoRet4 = Nothing
        Me.txtColNomSubDestino.CampoRet5 = Nothing
        Me.txtColNomSubDestino.CampoRet6 = Nothing
        Me.txtColNomSubDestino.CampoRet7 = Nothing
        Me.txtColNomSubDestino.CampoRet8 = Nothing
        Me.txtColNomSubDestino.CampoRet9 = Nothing
        Me.txtColNomSubDestino.ComboWidth = 0
        Me.txtColNomSubDestino.Connect = Nothing
        Me.txtColNomSubDestino.FlaDesprezaHifen = False
        Me.txtColNomSubDestino.FlaNoCursor = False
        Me.txtColNomSubDestino.FlaNoMatch = False
        Me.txtColNomSubDestino.FlaPesqAvancada = False
        Me.txtColNomSubDestino.Location = New System.Drawing.Point(389, 151)
        Me.txtColNomSubDestino.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColNomSubDestino.MaxLeght = 32767
        Me.txtColNomSubDestino.Name = "txtColNomSubDestino"
        Me.txtColNomSubDestino.Size = New System.Drawing.Size(270, 20)
        Me.txtColNomSubDestino.SQL = "SELECT * FROM SysAtividade ORDER BY NomAtv"
        Me.txtColNomSubDestino.TabIndex = 136
        Me.chkContabil.AutoSize = True
        Me.chkContabil.Location = New System.Drawing.Point(6, 152)
        Me.chkContabil.Name = "chkContabil"
        Me.chkContabil.Size = New System.Drawing.Size(64, 18)
        Me.chkContabil.TabIndex = 137
        Me.chkContabil.Text = "Contábil"
        Me.chkContabil.UseVisualStyleBackColor = True
        Me.txtObsCom.Location = New System.Drawing.Point(50, 283)
        Me.txtObsCom.Name = "txtObsCom"
        Me.txtObsCom.Size = New System.Drawing.Size(236, 20)
        Me.txtObsCom.TabIndex = 138
        Me.txtContato.Location = New System.Drawing.Point(377, 283)
        Me.txtContato.Name = "txtContato"
        Me.txtContato.Size = New System.Drawing.Size(236, 20)
        Me.txtContato.TabIndex = 139
        Me.pnlCliente.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.pnlCliente.Controls.Add(Me.txtContato)
        Me.pnlCliente.Controls.Add(Me.txtObsCom)
        Me.pnlCliente.Controls.Add(Me.chkContabil)
        Me.pnlCliente.Controls.Add(Me.txtColNomSubDestino)
        Me.pnlCliente.Controls.Add(Me.txtColCodSubDest)
        Me.pnlCliente.Controls.Add(Me.txtColNomDestino)
        Me.pnlCliente.Controls.Add(Me.txtColCodDest)
        Me.pnlCliente.Controls.Add(Me.lblGen_4)
        Me.pnlCliente.Controls.Add(Me.tabCliente)
        Me.pnlCliente.Location = New System.Drawing.Point(0, 300)
        Me.pnlCliente.Name = "pnlCliente"
        Me.pnlCliente.Size = New System.Drawing.Size(724, 176)
        Me.pnlCliente.TabIndex = 1015
        Me.pnlModo.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlModo.Controls.Add(Me.pnlModo_1)
        Me.pnlModo.Controls.Add(Me.pnlModo_0)
        Me.pnlModo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlModo.Location = New System.Drawing.Point(2, 60)
        Me.pnlModo.Name = "pnlModo"
        Me.pnlModo.Size = New System.Drawing.Size(1020, 23)
        Me.pnlModo.TabIndex = 1016
        Me.Column21.HeaderText = "Recebido"
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.Width = 74
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle20
        Me.DataGridViewTextBoxColumn1.HeaderText = "Dias"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 38
        Me.DataGridViewTextBoxColumn2.HeaderText = "Pagamento"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 74
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle21
        Me.DataGridViewTextBoxColumn3.HeaderText = "Valor"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 72
        Me.DataGridViewTextBoxColumn4.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 68
        Me.DataGridViewTextBoxColumn5.HeaderText = "Chq/Oper"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 71
        Me.DataGridViewTextBoxColumn6.HeaderText = "Prest"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 38
        Me.DataGridViewTextBoxColumn7.HeaderText = "Column7"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn8.HeaderText = "Column8"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Visible = False
        Me.DataGridViewTextBoxColumn9.HeaderText = "Column9"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Visible = False
        Me.DataGridViewTextBoxColumn10.HeaderText = "Column10"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Visible = False
        Me.DataGridViewTextBoxColumn11.HeaderText = "Column11"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Visible = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1077, 799)
        Me.Controls.Add(Me.pnlPrincipal)
        Me.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMATCadPedVenda"
        Me.Text = "Pedido de Venda"
        Me.pnlEmpNome.ResumeLayout(False)
        Me.pnlCodNota.ResumeLayout(False)
        Me.pnlCodNota.PerformLayout()
        Me.pnlDadosGerais.ResumeLayout(False)
        Me.pnlDadosGerais.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.txtVlrComissVend_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtComissVend_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrComissVend_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtComissVend_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrComissVend_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtComissVend_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlClienteNome.ResumeLayout(False)
        Me.pnlClienteNome.PerformLayout()
        CType(Me.txtCotacao, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlModo_0.ResumeLayout(False)
        Me.pnlModo_0.PerformLayout()
        CType(Me.txtPerProp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPrincipal.ResumeLayout(False)
        Me.pnlComando.ResumeLayout(False)
        Me.pnlRodape.ResumeLayout(False)
        Me.pnlPagto.ResumeLayout(False)
        Me.pnlPagto.PerformLayout()
        CType(Me.txtVlrCtaCli, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrDesFin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPerDesFin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrFinAD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrFinTAC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdParc_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTotal.ResumeLayout(False)
        Me.pnlTotal.PerformLayout()
        CType(Me.saySaldo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sayVlrTotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrIPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtICMSSub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrOutros, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrSeguro, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrFrete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdTotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPerDescCorp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlObservacao.ResumeLayout(False)
        Me.pnlObservacao.PerformLayout()
        Me.pnlSpread_main.ResumeLayout(False)
        CType(Me.txtPerDesc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLinha1.ResumeLayout(False)
        Me.pnlLinha1.PerformLayout()
        Me.pnlTitItens.ResumeLayout(False)
        Me.pnlTitItens.PerformLayout()
        Me.pnlSpread.ResumeLayout(False)
        Me.pnlLinha.ResumeLayout(False)
        Me.pnlLinha.PerformLayout()
        Me.pnlLinhaFixo.ResumeLayout(False)
        Me.pnlLinhaScroll.ResumeLayout(False)
        Me.pnlLinhaScroll.PerformLayout()
        CType(Me.txtColQtdDia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColVlrLiq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColQtd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColPerIPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColVlrUnitario, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColPerDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprItens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabHidden.ResumeLayout(False)
        Me.tabExtNFe.ResumeLayout(False)
        Me.pnlFolder_2.ResumeLayout(False)
        CType(Me.txtVlrPago_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMeio_1.ResumeLayout(False)
        Me.pnlLinhaFat_1.ResumeLayout(False)
        Me.pnlLinhaFat_1.PerformLayout()
        CType(Me.txtVlrChq_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdDia_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprFatura_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdParc_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFolder_1.ResumeLayout(False)
        Me.pnlFolder_3.ResumeLayout(False)
        CType(Me.SayCancelado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPagto_1.ResumeLayout(False)
        Me.pnlPagto_1.PerformLayout()
        CType(Me.txtVlrPago, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMeio_0.ResumeLayout(False)
        Me.pnlLinhaFat_0.ResumeLayout(False)
        Me.pnlLinhaFat_0.PerformLayout()
        CType(Me.txtVlrChq_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdDia_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprFatura_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLinhaFatComp.ResumeLayout(False)
        Me.pnlLinhaFatCompModo_1.ResumeLayout(False)
        Me.pnlLinhaFatCompModo_1.PerformLayout()
        Me.pnlLinhaFatCompModo_0.ResumeLayout(False)
        Me.pnlLinhaFatCompModo_0.PerformLayout()
        Me.pnlTransporte_0.ResumeLayout(False)
        Me.pnlTransporte_0.PerformLayout()
        CType(Me.txtFreQtd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExtend.ResumeLayout(False)
        Me.pnlTitDadoAdic.ResumeLayout(False)
        Me.pnlTitDadoAdic.PerformLayout()
        Me.pnlM2.ResumeLayout(False)
        Me.pnlM2.PerformLayout()
        CType(Me.txtDimQtde, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrMoeda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlModo_1.ResumeLayout(False)
        Me.pnlModo_1.PerformLayout()
        Me.tabCliente.ResumeLayout(False)
        Me.Tab_end_cob.ResumeLayout(False)
        Me.Tab_end_cob.PerformLayout()
        Me.Tab_end_ent.ResumeLayout(False)
        Me.Tab_end_ent.PerformLayout()
        Me.Tab_end_fat.ResumeLayout(False)
        Me.Tab_end_fat.PerformLayout()
        Me.pnlCliente.ResumeLayout(False)
        Me.pnlCliente.PerformLayout()
        Me.pnlModo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
