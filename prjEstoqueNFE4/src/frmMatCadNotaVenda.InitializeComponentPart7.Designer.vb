Partial Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'Observação: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMatCadNotaVenda))
        Me.sayImposto_13.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_13.Location = New System.Drawing.Point(177, 3)
        Me.sayImposto_13.Name = "sayImposto_13"
        Me.sayImposto_13.Size = New System.Drawing.Size(336, Me.mColIra)
        Me.sayImposto_13.TabIndex = 89
        Me.sayImposto_13.Text = "Razao Social"
        Me.sayImposto_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.sayImposto_25.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_25.Location = New System.Drawing.Point(513, 3)
        Me.sayImposto_25.Name = "sayImposto_25"
        Me.sayImposto_25.Size = New System.Drawing.Size(109, Me.mColIra)
        Me.sayImposto_25.TabIndex = 90
        Me.sayImposto_25.Text = "CGC/CPF"
        Me.sayImposto_25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.txtFreCGCCPF.Location = New System.Drawing.Point(513, Me.mColPDN)
        Me.txtFreCGCCPF.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreCGCCPF.Mask = "99\.999\.999/9999-99"
        Me.txtFreCGCCPF.Name = "txtFreCGCCPF"
        Me.txtFreCGCCPF.Size = New System.Drawing.Size(108, 20)
        Me.txtFreCGCCPF.TabIndex = 89
        Me.txtFreEndNom.Location = New System.Drawing.Point(5, 60)
        Me.txtFreEndNom.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndNom.MaxLength = 60
        Me.txtFreEndNom.Name = "txtFreEndNom"
        Me.txtFreEndNom.Size = New System.Drawing.Size(183, 20)
        Me.txtFreEndNom.TabIndex = 90
        Me.txtFreEndUf_0.Location = New System.Drawing.Point(375, 60)
        Me.txtFreEndUf_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndUf_0.MaxLength = 2
        Me.txtFreEndUf_0.Name = "txtFreEndUf_0"
        Me.txtFreEndUf_0.Size = New System.Drawing.Size(29, 20)
        Me.txtFreEndUf_0.TabIndex = 92
        Me.txtFreIE.Location = New System.Drawing.Point(405, 60)
        Me.txtFreIE.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreIE.MaxLength = 20
        Me.txtFreIE.Name = "txtFreIE"
        Me.txtFreIE.Size = New System.Drawing.Size(107, 20)
        Me.txtFreIE.TabIndex = 93
        Me.txtFreTel.Location = New System.Drawing.Point(513, 60)
        Me.txtFreTel.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreTel.MaxLength = 30
        Me.txtFreTel.Name = "txtFreTel"
        Me.txtFreTel.Size = New System.Drawing.Size(108, 20)
        Me.txtFreTel.TabIndex = 94
        Me.txtFreUfPlaca.Location = New System.Drawing.Point(77, 99)
        Me.txtFreUfPlaca.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreUfPlaca.MaxLength = 2
        Me.txtFreUfPlaca.Name = "txtFreUfPlaca"
        Me.txtFreUfPlaca.Size = New System.Drawing.Size(40, 20)
        Me.txtFreUfPlaca.TabIndex = 96
        Me.txtFreANTT.Location = New System.Drawing.Point(117, 99)
        Me.txtFreANTT.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreANTT.MaxLength = 20
        Me.txtFreANTT.Name = "txtFreANTT"
        Me.txtFreANTT.Size = New System.Drawing.Size(72, 20)
        Me.txtFreANTT.TabIndex = 97
        Me.txtFreEsp.Location = New System.Drawing.Point(189, 99)
        Me.txtFreEsp.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEsp.MaxLength = 30
        Me.txtFreEsp.Name = "txtFreEsp"
        Me.txtFreEsp.Size = New System.Drawing.Size(72, 20)
        Me.txtFreEsp.TabIndex = 98
        Me.txtFreMarca.Location = New System.Drawing.Point(261, 99)
        Me.txtFreMarca.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreMarca.MaxLength = 30
        Me.txtFreMarca.Name = "txtFreMarca"
        Me.txtFreMarca.Size = New System.Drawing.Size(72, 20)
        Me.txtFreMarca.TabIndex = 99
        Me.txtFreNum.Location = New System.Drawing.Point(333, 99)
        Me.txtFreNum.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreNum.MaxLength = 30
        Me.txtFreNum.Name = "txtFreNum"
        Me.txtFreNum.Size = New System.Drawing.Size(72, 20)
        Me.txtFreNum.TabIndex = 100
        Me.txtPesBru.DecimalPlaces = 2
        Me.txtPesBru.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPesBru.InterceptArrowKeys = False
        Me.txtPesBru.Location = New System.Drawing.Point(477, 99)
        Me.txtPesBru.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPesBru.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtPesBru.Name = "txtPesBru"
        Me.txtPesBru.Size = New System.Drawing.Size(72, 20)
        Me.txtPesBru.TabIndex = 102
        Me.txtPesBru.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPesLiq.DecimalPlaces = 2
        Me.txtPesLiq.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPesLiq.InterceptArrowKeys = False
        Me.txtPesLiq.Location = New System.Drawing.Point(549, 99)
        Me.txtPesLiq.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPesLiq.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtPesLiq.Name = "txtPesLiq"
        Me.txtPesLiq.Size = New System.Drawing.Size(72, 20)
        Me.txtPesLiq.TabIndex = 103
        Me.txtPesLiq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFreEndMun.Location = New System.Drawing.Point(189, 60)
        Me.txtFreEndMun.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndMun.MaxLength = 40
        Me.txtFreEndMun.Name = "txtFreEndMun"
        Me.txtFreEndMun.Size = New System.Drawing.Size(185, 20)
        Me.txtFreEndMun.TabIndex = 91
        Me.txtFrePlaca.Location = New System.Drawing.Point(5, 99)
        Me.txtFrePlaca.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFrePlaca.Mask = "LLL-0000"
        Me.txtFrePlaca.Name = "txtFrePlaca"
        Me.txtFrePlaca.Size = New System.Drawing.Size(72, 20)
        Me.txtFrePlaca.TabIndex = 95
        Me.PrintDialog1.UseEXDialog = True
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.ToolTip_alert.AutoPopDelay = 500
        Me.ToolTip_alert.BackColor = System.Drawing.Color.Khaki
        Me.ToolTip_alert.ForeColor = System.Drawing.Color.MediumBlue
        Me.ToolTip_alert.InitialDelay = 500
        Me.ToolTip_alert.ReshowDelay = 100
        Me.ToolTip_alert.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
        Me.ToolTip_alert.ToolTipTitle = "Atenção!"
        Me.pnlSombraMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pnlSombraMain.Location = New System.Drawing.Point(100, 100)
        Me.pnlSombraMain.Name = "pnlSombraMain"
        Me.pnlSombraMain.Size = New System.Drawing.Size(500, 200)
        Me.pnlSombraMain.TabIndex = 2
        Me.pnlSombraMain.TabStop = False
        Me.pnlSombraMain.Visible = False
        Me.SayCancelado.Location = New System.Drawing.Point(9, 363)
        Me.SayCancelado.Name = "SayCancelado"
        Me.SayCancelado.Size = New System.Drawing.Size(228, 140)
        Me.SayCancelado.TabIndex = 3
        Me.SayCancelado.TabStop = False
        Me.SayCancelado.Visible = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1028, 861)
        Me.Controls.Add(Me.pnlPrincipal)
        Me.Controls.Add(Me.pnlSombraMain)
        Me.Controls.Add(Me.SayCancelado)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMatCadNotaVenda"
        Me.Text = "Emissor de NFe"
        Me.pnlPrincipal.ResumeLayout(False)
        Me.pnlDetalhe.ResumeLayout(False)
        Me.pnlDetalhe_content.ResumeLayout(False)
        CType(Me.sprDetalhe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTitulo.ResumeLayout(False)
        Me.pnlTitulo.PerformLayout()
        Me.pnlObsCorpoNota.ResumeLayout(False)
        Me.pnlObsCorpoNota.PerformLayout()
        Me.pnlDadosAdic.ResumeLayout(False)
        Me.pnlDadosAdic.PerformLayout()
        Me.pnlHeaderMain.ResumeLayout(False)
        Me.pnlHeaderMain.PerformLayout()
        Me.tabCliente.ResumeLayout(False)
        Me.Tab_end_fat.ResumeLayout(False)
        Me.Tab_end_fat.PerformLayout()
        Me.Tab_end_ent.ResumeLayout(False)
        Me.Tab_end_ent.PerformLayout()
        Me.Tab_end_cob.ResumeLayout(False)
        Me.Tab_end_cob.PerformLayout()
        Me.Tab_end_out.ResumeLayout(False)
        Me.Tab_end_out.PerformLayout()
        Me.pnlCodNota.ResumeLayout(False)
        Me.pnlCodNota.PerformLayout()
        Me.pnlCFOP.ResumeLayout(False)
        Me.pnlCFOP.PerformLayout()
        Me.pnlCFOP_txt.ResumeLayout(False)
        Me.pnlCFOP_txt.PerformLayout()
        Me.pnlHeaderExt.ResumeLayout(False)
        Me.tabExtNFe.ResumeLayout(False)
        Me.tab_ext_nferef.ResumeLayout(False)
        Me.tab_ext_nferef.PerformLayout()
        Me.tab_ext_pagto.ResumeLayout(False)
        Me.pnlMeio_0.ResumeLayout(False)
        Me.pnlLinhaFat.ResumeLayout(False)
        Me.pnlLinhaFat.PerformLayout()
        CType(Me.txtVlrChq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdDia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprFatura, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdParc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPerDesFin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrDesFin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrCobrado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTotalFat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_ext_importa.ResumeLayout(False)
        Me.tab_ext_importa.PerformLayout()
        Me.tab_ext_exporta.ResumeLayout(False)
        Me.tab_ext_exporta.PerformLayout()
        Me.pnlEmpNome.ResumeLayout(False)
        Me.pnlObsCom.ResumeLayout(False)
        Me.pnlObsCom.PerformLayout()
        Me.pnlComando.ResumeLayout(False)
        Me.pnlNFe.ResumeLayout(False)
        Me.pnlImposto.ResumeLayout(False)
        Me.pnlImposto.PerformLayout()
        CType(Me.txtFCPUFDest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtvICMSUFOrig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnt_total10.ResumeLayout(False)
        Me.pnt_total12.ResumeLayout(False)
        Me.pnt_total11.ResumeLayout(False)
        CType(Me.txtVlrBaseICM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sayVlrBruto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrICMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sayVlrServico, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQtdTotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtvICMSUFDest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrICMSSub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrBaseICMSSub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnt_total09.ResumeLayout(False)
        Me.pnt_total08.ResumeLayout(False)
        Me.pnt_total07.ResumeLayout(False)
        Me.pnt_total06.ResumeLayout(False)
        Me.pnt_total05.ResumeLayout(False)
        Me.pnt_total04.ResumeLayout(False)
        Me.pnt_total03.ResumeLayout(False)
        Me.pnt_total02.ResumeLayout(False)
        Me.pnt_total01.ResumeLayout(False)
        Me.pnlTransporte_1.ResumeLayout(False)
        Me.pnlTransporte_1.PerformLayout()
        CType(Me.txtTotTrib, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrII, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrFrete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrSeguro, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrOutros, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrIPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrISS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sayVlrTotal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSpread_main.ResumeLayout(False)
        Me.pnlTitItens.ResumeLayout(False)
        Me.pnlTitItens.PerformLayout()
        Me.pnlSpread.ResumeLayout(False)
        Me.pnlSpread.PerformLayout()
        Me.pnlLinha.ResumeLayout(False)
        Me.pnlLinha.PerformLayout()
        Me.pnlLinhaFixo.ResumeLayout(False)
        Me.pnlLinhaScroll.ResumeLayout(False)
        Me.pnlLinhaScroll.PerformLayout()
        CType(Me.txtColBaseST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColVlrICMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColICMSDeson, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColFCP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColICMSEst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColICMSOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColIVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColBASIcms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColQtd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColPerIPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColVlrUnitario, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColPerICMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColPerDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColVlrST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprItens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabHidden.ResumeLayout(False)
        CType(Me.pnlSombra, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCombo.ResumeLayout(False)
        Me.pnlTransporte_0.ResumeLayout(False)
        Me.pnlTransporte_0.PerformLayout()
        CType(Me.txtFreQtd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPesBru, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPesLiq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlSombraMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SayCancelado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
