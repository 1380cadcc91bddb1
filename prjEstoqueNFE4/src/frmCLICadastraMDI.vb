' Declares the controls and class-level state of a Windows Forms form marked as designer
' generated. The controls include panels, command buttons, a search input, audit filter pickers
' and a tab control with two address pages, and several inputs use the ixdeZa.LansavanCombo30
' type. Every control field is Friend WithEvents, so handlers elsewhere in the partial class can
' bind to them with Handles clauses. The remaining fields hold edit-mode flags, query fragments,
' extra-field arrays and an Office automation handle, all at class scope and visible to every
' member of the partial class.
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.media.soundplayer
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlPrincipal As System.Windows.Forms.Panel
    Friend WithEvents pnlCursor As System.Windows.Forms.Panel
    Friend WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    ''' <summary>
    ''' The suffixes _0 to _3 stand in for a control array, because each button must be its own
    ''' field; declaring them in the order 0, 2, 1, 3 does not change behaviour.
    ''' </summary>
    Friend WithEvents cmdCursor_0 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_2 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_1 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_3 As System.Windows.Forms.Button
    Friend WithEvents pnlComando As System.Windows.Forms.Panel
    Friend WithEvents cmdImprime As System.Windows.Forms.Button
    Friend WithEvents cmdSaidaMat As System.Windows.Forms.Button
    ''' <summary>
    ''' Declared as a Label despite the pnl prefix, so it can show Text but cannot host child
    ''' controls.
    ''' </summary>
    Friend WithEvents pnlFiltro As System.Windows.Forms.Label
    Friend WithEvents cmdCancProc As System.Windows.Forms.Button
    Friend WithEvents cmdEditaFiltro As System.Windows.Forms.Button
    Friend WithEvents cmdConsulta As System.Windows.Forms.Button
    Friend WithEvents cmdExcluir As System.Windows.Forms.Button
    Friend WithEvents cmdAltera As System.Windows.Forms.Button
    Friend WithEvents cmdAdiciona As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents lblGen_26 As System.Windows.Forms.Label
    ''' <summary>
    ''' Typed as ixdeZa.LansavanCombo30 rather than a standard ComboBox, so its members are whatever
    ''' that type exposes.
    ''' </summary>
    Friend WithEvents txtPesquisa As ixdeZa.LansavanCombo30
    Friend WithEvents pnlInfEdic As System.Windows.Forms.Panel
    ''' <summary>
    ''' Together with the date pickers and user combos below, this pairs a start and an end value
    ''' for creation and for alteration, so each range needs both ends read together.
    ''' </summary>
    Friend WithEvents pnlDataAdt As System.Windows.Forms.Panel
    Friend WithEvents cmdLogOper As System.Windows.Forms.Button
    Friend WithEvents chkFlaRest As System.Windows.Forms.CheckBox
    Friend WithEvents txtDtaAltFim As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtDtaAltIni As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboUsuEdt As System.Windows.Forms.ComboBox
    Friend WithEvents cboUsuAdt As System.Windows.Forms.ComboBox
    Friend WithEvents txtDtaCriFim As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtDtaCriIni As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblCol_29 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlEdicao As System.Windows.Forms.Panel
    ''' <summary>
    ''' Like pnlFiltro, this is a Label, not a Panel.
    ''' </summary>
    Friend WithEvents pnlGenerico_8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodCli As System.Windows.Forms.MaskedTextBox
    ''' <summary>
    ''' Holds two pages, Tab_end_fat and Tab_end_cob.
    ''' </summary>
    Friend WithEvents Tab_Endereco As System.Windows.Forms.TabControl
    Friend WithEvents Tab_end_fat As System.Windows.Forms.TabPage
    Friend WithEvents txtEMail As System.Windows.Forms.TextBox
    Friend WithEvents lblRazSoc As System.Windows.Forms.Label
    Friend WithEvents txtObs As System.Windows.Forms.TextBox
    Friend WithEvents cmdDetObs As System.Windows.Forms.Button
    Friend WithEvents cboTabPreco As System.Windows.Forms.ComboBox
    Friend WithEvents txtCodVend_0 As System.Windows.Forms.TextBox
    Friend WithEvents lblCidade As System.Windows.Forms.Label
    Friend WithEvents txtNomVend_0 As ixdeZa.LansavanCombo30
    Friend WithEvents txtEndCid As ixdeZa.LansavanCombo30
    Friend WithEvents lblEndereco_ent As System.Windows.Forms.Label
    Friend WithEvents Tab_end_cob As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Fields with the _cob suffix repeat the unsuffixed address, contact and document inputs as a
    ''' second set, so a change to one set's masks or lists has to be made again on the other.
    ''' </summary>
    Friend WithEvents txtCodCgcCpf_cob As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtEMail_cob As System.Windows.Forms.TextBox
    Friend WithEvents lblRazSoc_cob As System.Windows.Forms.Label
    Friend WithEvents lblCidade_cob As System.Windows.Forms.Label
    Friend WithEvents txtEndCid_cob As ixdeZa.LansavanCombo30
    Friend WithEvents txtEndBai_cob As ixdeZa.LansavanCombo30
    Friend WithEvents lblBairro_cob As System.Windows.Forms.Label
    Friend WithEvents txtEndNum_cob As System.Windows.Forms.TextBox
    Friend WithEvents lblCGCCPF_cob As System.Windows.Forms.Label
    Friend WithEvents txtCodReg_cob As System.Windows.Forms.TextBox
    Friend WithEvents lblEMail_cob As System.Windows.Forms.Label
    Friend WithEvents lblInscEst_cob As System.Windows.Forms.Label
    Friend WithEvents txtRazSoc_cob As System.Windows.Forms.TextBox
    Friend WithEvents txtEndUF_cob As ixdeZa.LansavanCombo30
    Friend WithEvents lblUF_cob As System.Windows.Forms.Label
    Friend WithEvents txtEndCEP_cob As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtNumTel_cob As System.Windows.Forms.TextBox
    Friend WithEvents lblCep_cob As System.Windows.Forms.Label
    Friend WithEvents lblTelefone_cob As System.Windows.Forms.Label
    Friend WithEvents lblCompl_cob As System.Windows.Forms.Label
    Friend WithEvents lblFax_cob As System.Windows.Forms.Label
    Friend WithEvents txtEndNom_cob As ixdeZa.LansavanCombo30
    Friend WithEvents txtNumFax_cob As System.Windows.Forms.TextBox
    Friend WithEvents txtEndLog_cob As System.Windows.Forms.TextBox
    Friend WithEvents lblEndereco_cob As System.Windows.Forms.Label
    Friend WithEvents txtNomCli As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtDesOri As ixdeZa.LansavanCombo30
    Friend WithEvents txtCodOri As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Also a Label despite the pnl prefix.
    ''' </summary>
    Friend WithEvents pnlGenericoOri As System.Windows.Forms.Label
    Friend WithEvents txtNomAtv As ixdeZa.LansavanCombo30
    Friend WithEvents txtCodAtv As System.Windows.Forms.TextBox
    Friend WithEvents txtHomePage As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtEndCEPFim As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblCepAte As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    ''' <summary>
    ''' Seller slots are numbered 0, 1 and 2; slot 2 declares a name combo and label but no code
    ''' text box, unlike slots 0 and 1.
    ''' </summary>
    Friend WithEvents lblVendedor_0 As System.Windows.Forms.Label
    Friend WithEvents lblVendedor_1 As System.Windows.Forms.Label
    Friend WithEvents txtNomVend_1 As ixdeZa.LansavanCombo30
    Friend WithEvents txtCodVend_1 As System.Windows.Forms.TextBox
    Friend WithEvents lblGenerico_3 As System.Windows.Forms.Label
    Friend WithEvents txtContatoPes As ixdeZa.LansavanCombo30
    Friend WithEvents lblContato As System.Windows.Forms.Label
    Friend WithEvents lblVendedor_2 As System.Windows.Forms.Label
    Friend WithEvents txtNomVend_2 As ixdeZa.LansavanCombo30

    Private ActiveControl_name As String
    ''' <summary>
    ''' Typed Object so it can keep a prior value of any type; value types stored here are boxed.
    ''' </summary>
    Dim mValorOld As Object

    ''' <summary>
    ''' Public, so code outside this form can read and set it before or after the form is shown.
    ''' </summary>
    Public mnChamadoPelaLista As Integer
    Public mnCancel As Integer

    Dim mnAddRec As Integer
    ''' <summary>
    ''' Public Boolean that defaults to False until assigned.
    ''' </summary>
    Public mnModoEdt As Boolean
    Dim mnFlaTabPre As Boolean
    Dim vCodCgcCpfOld As String
    ''' <summary>
    ''' Defaults to 0 until assigned, so 0 cannot be told apart from an unset key by value alone.
    ''' </summary>
    Public mnCodCli As Integer

    Dim mnSeqAtv As Integer

    Dim mnMovPagTemp As tyMovPagamento

    Public mnProcura As Boolean
    Dim vFlaAlt As Boolean
    ''' <summary>
    ''' Public Integer that starts at 0 unless a caller sets it.
    ''' </summary>
    Public mnMaxRegs As Integer

    'Constantes utilizadas para variar o Alter Zzz nas mostras
    Private Const gcAltLinha As Integer = 255

    ''' <summary>
    ''' Both arrays are declared without bounds, so they are Nothing until a ReDim runs; calling
    ''' UBound on them before that throws.
    ''' </summary>
    Private mCampoExt() As tyCampoExt
    Private mCampoExtCon() As tyCampoExt

    Private Const vAltCtrl As Integer = 21  'Altura padrão para edição de controles

    ''' <summary>
    ''' Paired with vNomFiltro as a numeric and a text identifier kept side by side.
    ''' </summary>
    Private vCodFiltro As Integer
    Private vNomFiltro As String

    Private vSqlExt As String

    Private mNumMaxLinha As Integer

    Private Const vView As Integer = 0  'Ajuste do Display
    Private Const vAltEve As Integer = 615   'Ajuste do Display de Eventos

    'Variaveis utilizadas para montagem do SELECT
    Dim mSELECT As String
    ''' <summary>
    ''' String fields start as Nothing, not as an empty string, until they are first assigned.
    ''' </summary>
    Dim mORDER As String
    Dim mnCodPro As Integer
    Dim mnTipPro As String

    ''' <summary>
    ''' A parallel set of query parts with the Orc suffix, kept apart from mSELECT and mORDER so
    ''' that each listing's text can change without touching the other.
    ''' </summary>
    Private mNumMaxLinOrc As Integer
    Dim mSELECTOrc As String
    Dim mORDEROrc As String
    Dim vCondOrca As String
    ''' <summary>
    ''' The descending and ascending order fragments are held separately.
    ''' </summary>
    Dim vOrderDesOrca As String
    Dim vOrderAscOrca As String

    'Variaveis para tratamento do Word
    Dim vFlaWord As Boolean    'Flag que indica se o Word está ou não aberto
    ''' <summary>
    ''' Typed Object, so every call through it binds late at run time and needs no compile-time
    ''' reference to an interop assembly.
    ''' </summary>
    Dim wdApp As Object
    ''' <summary>
    ''' Like mCampoExt, these arrays are Nothing until sized with ReDim.
    ''' </summary>
    Dim vCpoContato() As TyColunas
    Dim vColContato() As TyColunas

End Class
