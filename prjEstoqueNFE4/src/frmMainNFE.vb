' Designer-side half of the partial main form class: it declares the menu items, separators, file
' dialogs, tooltip and timer as WithEvents fields, plus a few private working fields. The
' constructor calls InitializeComponent first, so these control fields are only usable after it
' returns. Dispose tears down the designer's component container and then always hands off to the
' base Form.
Imports prjEstoqueNFE4.ModInicio
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.ServiceProcess
Imports NorreRen
Imports System.Globalization                'Biblioteca para uso com FORMAT
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMainNFE
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, and assigning a new object to one
    ''' moves those handlers onto it. Friend opens each control to any code in the assembly.
    ''' </summary>
    Friend WithEvents ArrangeIconsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CascadeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileVerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileHorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MnuEstoque As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents tmrEspera As System.Windows.Forms.Timer
    Friend WithEvents mnuMovNotVenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMovInuNFe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLista As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabUsu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSegAltSenha As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAdmExpSint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabEmpresa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdmParNFe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabClaFis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabImpIBPT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabNatOpr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCadProduto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTabCliente As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTabTransp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdmBackup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAdmImp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents AjudaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SobreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LicençaDeUsoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutoupdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuFimSim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFimLogout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents munMovGeraArqLote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdmResCertificado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMovLimNFe As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A VB array bound of 7 gives eight slots, indices 0 through 7. Class-level Dim fields are
    ''' Private, and mBtnServicoIndex starts at 0.
    ''' </summary>
    Dim vsbotao(7) As String : Dim mBtnServicoIndex As Integer
    ''' <summary>
    ''' Declared with no size, so it is Nothing until ReDim or an assignment; indexing it earlier
    ''' throws NullReferenceException.
    ''' </summary>
    Dim mnCodLoj_array() As Integer

    ''' <summary>
    ''' Public and Nothing until something assigns it, so readers must allow for a null string.
    ''' </summary>
    Public CommandLine As String

    ''' <summary>
    ''' The explicit 0 matches the Integer default.
    ''' </summary>
    Dim mnProcess As Integer = 0
    Dim vCMD As String
    Dim msPATH As String
    ''' <summary>
    ''' Starts at 0, like the other numeric fields.
    ''' </summary>
    Dim m_ChildFormNumber As Integer

    ''' <summary>
    ''' InitializeComponent must run before any code reads the WithEvents fields above.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base Dispose runs even if releasing the components throws.
        Try
            ' When disposing is False the call comes from finalization, so managed objects are
            ' left alone. components may also be Nothing, hence the null check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Always called, whatever the disposing flag, so the base Form does its own cleanup.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
