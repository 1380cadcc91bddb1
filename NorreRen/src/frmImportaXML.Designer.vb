<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportaXML
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstArquivos = New System.Windows.Forms.ListView()
        Me.ColChk = New System.Windows.Forms.ColumnHeader()
        Me.ColSta = New System.Windows.Forms.ColumnHeader()
        Me.ColSer = New System.Windows.Forms.ColumnHeader()
        Me.ColNF = New System.Windows.Forms.ColumnHeader()
        Me.ColEmi = New System.Windows.Forms.ColumnHeader()
        Me.ColCli = New System.Windows.Forms.ColumnHeader()
        Me.ColVlr = New System.Windows.Forms.ColumnHeader()
        Me.ColVln = New System.Windows.Forms.ColumnHeader()
        Me.ColAcao = New System.Windows.Forms.ColumnHeader()
        Me.ColSeqReg = New System.Windows.Forms.ColumnHeader()
        Me.cmdCarregaXML = New System.Windows.Forms.Button()
        Me.lstArquivosInv = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkCheckAll = New System.Windows.Forms.CheckBox()
        Me.cmdImpBase = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstArquivos
        '
        Me.lstArquivos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstArquivos.CheckBoxes = True
        Me.lstArquivos.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColChk, Me.ColSta, Me.ColSer, Me.ColNF, Me.ColEmi, Me.ColCli, Me.ColVlr, Me.ColVln, Me.ColAcao, Me.ColSeqReg})
        Me.lstArquivos.Location = New System.Drawing.Point(12, 49)
        Me.lstArquivos.Name = "lstArquivos"
        Me.lstArquivos.Size = New System.Drawing.Size(693, 240)
        Me.lstArquivos.TabIndex = 0
        Me.lstArquivos.UseCompatibleStateImageBehavior = False
        Me.lstArquivos.View = System.Windows.Forms.View.Details
        '
        'ColChk
        '
        Me.ColChk.Text = " Arquivo"
        Me.ColChk.Width = 350
        '
        'ColSta
        '
        Me.ColSta.Text = "Status"
        Me.ColSta.Width = 120
        '
        'ColSer
        '
        Me.ColSer.Text = "Série"
        Me.ColSer.Width = 45
        '
        'ColNF
        '
        Me.ColNF.Text = "Nota Fiscal"
        Me.ColNF.Width = 75
        '
        'ColEmi
        '
        Me.ColEmi.Text = "Data Emissão"
        Me.ColEmi.Width = 90
        '
        'ColCli
        '
        Me.ColCli.Text = "Cliente"
        Me.ColCli.Width = 240
        '
        'ColVlr
        '
        Me.ColVlr.Text = "Valor Produtos"
        Me.ColVlr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColVlr.Width = 90
        '
        'ColVln
        '
        Me.ColVln.Text = "Valor Nota"
        Me.ColVln.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColVln.Width = 90
        '
        'ColAcao
        '
        Me.ColAcao.Width = 0
        '
        'ColSeqReg
        '
        Me.ColSeqReg.Width = 0
        '
        'cmdCarregaXML
        '
        Me.cmdCarregaXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCarregaXML.Location = New System.Drawing.Point(469, 539)
        Me.cmdCarregaXML.Name = "cmdCarregaXML"
        Me.cmdCarregaXML.Size = New System.Drawing.Size(106, 33)
        Me.cmdCarregaXML.TabIndex = 1
        Me.cmdCarregaXML.Text = "Carrega NFe"
        Me.cmdCarregaXML.UseVisualStyleBackColor = True
        '
        'lstArquivosInv
        '
        Me.lstArquivosInv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstArquivosInv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstArquivosInv.Location = New System.Drawing.Point(11, 308)
        Me.lstArquivosInv.Name = "lstArquivosInv"
        Me.lstArquivosInv.Size = New System.Drawing.Size(693, 225)
        Me.lstArquivosInv.TabIndex = 2
        Me.lstArquivosInv.UseCompatibleStateImageBehavior = False
        Me.lstArquivosInv.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = " Arquivo"
        Me.ColumnHeader1.Width = 400
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Status"
        Me.ColumnHeader2.Width = 1000
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 292)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Erros no Arquivo "
        '
        'chkCheckAll
        '
        Me.chkCheckAll.AutoSize = True
        Me.chkCheckAll.Checked = True
        Me.chkCheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCheckAll.Location = New System.Drawing.Point(12, 26)
        Me.chkCheckAll.Name = "chkCheckAll"
        Me.chkCheckAll.Size = New System.Drawing.Size(88, 17)
        Me.chkCheckAll.TabIndex = 4
        Me.chkCheckAll.Text = "Marcar todas"
        Me.chkCheckAll.UseVisualStyleBackColor = True
        '
        'cmdImpBase
        '
        Me.cmdImpBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImpBase.Location = New System.Drawing.Point(581, 539)
        Me.cmdImpBase.Name = "cmdImpBase"
        Me.cmdImpBase.Size = New System.Drawing.Size(106, 33)
        Me.cmdImpBase.TabIndex = 5
        Me.cmdImpBase.Text = "Importa na Base"
        Me.cmdImpBase.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(500, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Atenção! O Sistema importará somente as NFe protocoladas e com o CNPJ da empresa" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(11, 539)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(106, 33)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Sair"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmImportaXML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(717, 584)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdImpBase)
        Me.Controls.Add(Me.chkCheckAll)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstArquivosInv)
        Me.Controls.Add(Me.cmdCarregaXML)
        Me.Controls.Add(Me.lstArquivos)
        Me.Name = "frmImportaXML"
        Me.Text = "frmImportaXML"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstArquivos As System.Windows.Forms.ListView
    Friend WithEvents ColSer As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColNF As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColEmi As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColCli As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColVlr As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColVln As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColSta As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColChk As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdCarregaXML As System.Windows.Forms.Button
    Friend WithEvents ColAcao As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColSeqReg As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstArquivosInv As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkCheckAll As System.Windows.Forms.CheckBox
    Friend WithEvents cmdImpBase As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
