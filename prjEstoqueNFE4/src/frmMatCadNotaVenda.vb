' Holds the field half of the sales-invoice form: control references, per-note working state and
' fixed grid column indexes. The control fields are Friend WithEvents, so handler methods with
' Handles clauses bind to whichever control object a field currently refers to. Assigning a new
' object to one of these fields moves the handlers to it. The private fields share state across
' the form's methods: emitter and document codes, flags for the chosen fiscal operation code,
' running Decimal totals, and arrays of modVenda item records. The integer constants name fixed
' column positions in the item grid and the installment grid, so grid cells can be reached by name
' and not by literal index.
Imports NorreRen
Imports BarcodeLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> 
Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from any code in the same assembly, not only from this
    ''' form, so other forms may read or change these controls directly.
    ''' </summary>
    Friend WithEvents cmdFechaDet As System.Windows.Forms.Button
    Friend WithEvents cmdImpDet As System.Windows.Forms.Button
    Friend WithEvents pnlDetalhe_content As System.Windows.Forms.Panel
    Friend WithEvents sprDetalhe As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' These twenty-one numbered text columns are separate objects from col_1 to col_21 and the
    ''' ColumnNN fields below. A change to one set does not affect the others.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlObsCom As System.Windows.Forms.Panel
    Friend WithEvents cmdFechaObsCom As System.Windows.Forms.Button
    Friend WithEvents txtObsCom As System.Windows.Forms.TextBox
    Friend WithEvents pnlCFOP_txt As System.Windows.Forms.Panel
    Friend WithEvents txtNatOperacao As System.Windows.Forms.TextBox
    Friend WithEvents pnlCFOP As System.Windows.Forms.Panel
    Friend WithEvents cboNatOper As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A MaskedTextBox limits what can be typed, and depending on its TextMaskFormat its Text may
    ''' or may not include the mask's literal characters, so code that parses the value must match
    ''' that setting.
    ''' </summary>
    Friend WithEvents txtCfoOpr As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lbl_tipoNota As System.Windows.Forms.Label
    Friend WithEvents cboTipNot As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_operacao As System.Windows.Forms.Label
    Friend WithEvents lbl_CodPed As System.Windows.Forms.Label
    Friend WithEvents txtCodNot As System.Windows.Forms.TextBox
    Friend WithEvents txtCodPed As System.Windows.Forms.TextBox
    Friend WithEvents lbl_serie As System.Windows.Forms.Label
    Friend WithEvents txtCodSerie As System.Windows.Forms.TextBox
    Friend WithEvents lbl_TipEmi As System.Windows.Forms.Label
    Friend WithEvents cboTipoEmissao As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_DtaEmi As System.Windows.Forms.Label
    Friend WithEvents lbl_DtaSai As System.Windows.Forms.Label
    ''' <summary>
    ''' Each DateTimePicker.Value is a full DateTime even when the control shows only a date or only
    ''' a time. Date and time are held in separate pickers, so reading one picker alone still
    ''' carries an unrelated time or date part.
    ''' </summary>
    Friend WithEvents txtDtaEnt As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtDtaSai As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtHraEnt As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtHraSai As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboindPres As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_presencial As System.Windows.Forms.Label
    Friend WithEvents txtCodPedCli As System.Windows.Forms.TextBox
    Friend WithEvents lblNumPed As System.Windows.Forms.Label
    Friend WithEvents cmdAddPed As System.Windows.Forms.Button
    Friend WithEvents cboModoVenda As System.Windows.Forms.ComboBox
    Friend WithEvents txtEMail As System.Windows.Forms.TextBox
    Friend WithEvents lblEMail As System.Windows.Forms.Label
    Friend WithEvents lblVenda As System.Windows.Forms.Label
    Friend WithEvents txtObs As System.Windows.Forms.TextBox
    Friend WithEvents lblRegTrib As System.Windows.Forms.Label
    Friend WithEvents cboRegTrib As System.Windows.Forms.ComboBox
    Friend WithEvents lblObs As System.Windows.Forms.Label
    Friend WithEvents txtDDD As System.Windows.Forms.TextBox
    Friend WithEvents cmdGerPag As System.Windows.Forms.Button
    Friend WithEvents cmdDetItem As System.Windows.Forms.Button
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, which matches the Decimal total fields. Setting it outside
    ''' Minimum or Maximum raises an exception instead of clamping.
    ''' </summary>
    Friend WithEvents txtColFCP As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdConsProd As System.Windows.Forms.Button
    Friend WithEvents cmdAddCopy As System.Windows.Forms.Button
    Friend WithEvents txtColICMSDeson As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtColFlaICMSAlt As System.Windows.Forms.CheckBox
    Friend WithEvents txtColVlrICMS As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtColFlaBasSTAlt As System.Windows.Forms.CheckBox
    Friend WithEvents txtColVlrST As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtColBaseST As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' The order in which columns are declared here does not set their display order. Grid position
    ''' comes from how the columns are added to the grid.
    ''' </summary>
    Friend WithEvents col_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_12 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The ColumnNN fields are declared out of numeric order (12, 20, 19, 13…). The number in a
    ''' name says nothing about its position.
    ''' </summary>
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' col_13 is the only image column among the col_ fields. Its cells expect Image values, so
    ''' text written to it, as to the other columns, will not display as text.
    ''' </summary>
    Friend WithEvents col_13 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents col_14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtColFlaICMSSTAlt As System.Windows.Forms.CheckBox
    Friend WithEvents txtColFlaAliICMSEstAlt As System.Windows.Forms.CheckBox
    Friend WithEvents txtColFlaAliICMSOutAlt As System.Windows.Forms.CheckBox
    Friend WithEvents Tab_end_out As System.Windows.Forms.TabPage
    Friend WithEvents txtNomFan_Interm As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtCNPJ_interm As System.Windows.Forms.MaskedTextBox

    ''' <summary>
    ''' This is an Integer, not a Boolean. It starts at 0 and any caller may set it, because it is
    ''' Public.
    ''' </summary>
    Public mChamadoPelaLista As Integer

    ''' <summary>
    ''' Like every String field here, this starts as Nothing, so code must not call string methods
    ''' on it before it is assigned.
    ''' </summary>
    Private ActiveControl_name As String
    'dados do emitente
    Private mnSeqEmp As Integer
    ''' <summary>
    ''' Public, unlike the other emitter fields next to it, so a caller can set the store code
    ''' before the form uses it.
    ''' </summary>
    Public mnCodLoj As Integer
    Private mnSeqReg As Integer
    Private mnCodDoc As Integer 'serie
    'dados de preferencias
    Private mnFlaSN As Boolean
    Private mnFlaML As Boolean

    Private msCodNotOld As String

    Private mnFlaIsentoICMS_PisCofins As Boolean

    ''' <summary>
    ''' Decimal keeps rates and money values exact in base ten, so sums of item values do not drift
    ''' the way Single or Double sums can.
    ''' </summary>
    Private mnAliPIS As Decimal
    Private mnAliCOFINS As Decimal

    Private mFlaFec As Boolean
    Private mnFlaCtbFec As Boolean
    Private mFlaPed As Boolean

    Private mFlaCanc As Boolean
    Private mObsNatOper As String
    Private mObsNatCorp As String
    '30/04/2017
    Private vFlaAlt As Boolean
    Private vCodCfoOld As String
    ''' <summary>
    ''' Declared As Object so it can hold the previous value of any control or cell type. It starts
    ''' as Nothing, so comparing it to a new value must handle that case first.
    ''' </summary>
    Private mValorOld As Object
    Public mHabEdi As Boolean

    'xxxxxxxxxx Variáveis "Integer" de Item NF xxxxxx
    Private mAddRec As Integer
    Private mRecItem As Integer

    ''' <summary>
    ''' Declared with no bounds, this array is Nothing until ReDim or an assignment gives it
    ''' storage. Indexing it earlier throws a NullReferenceException.
    ''' </summary>
    Private msCodCFOP() As modVenda.tyCFOP
    ''' <summary>
    ''' These Boolean flags start as False and are set only by assignment. Nothing in this
    ''' declaration ties them to the contents of msCodCFOP.
    ''' </summary>
    Private mnCFOFlaSrv As Boolean
    Private mnCFOFlaImp As Boolean
    Private mnCFOFlaOut As Boolean
    Private mnCFOFlaExp As Boolean
    Private mnCFOFlaRem As Boolean
    Private mnCFOFlaCtb As Boolean
    Private mnCFOProRur As Boolean
    Private mnCFOFlaComb As Boolean
    Private mnCFOFlaEst As Boolean

    'dados de NFRef
    Private mnSeqRegNFRef As Integer

    Private mnNotFlaCpl As Boolean
    Private mnNotFlaAju As Boolean
    Private mnNotFlaDev As Boolean
    Private mnNotFlaECf As Boolean
    Private mnNotFlaAjuICMS As Boolean

    ''' <summary>
    ''' mnFlaNaoCalcula and vFlaNaoCalc further down are independent fields. Setting one leaves the
    ''' other unchanged, so code must check the one it means.
    ''' </summary>
    Private mnFlaNaoCalcula As Boolean
    Private mnFlaVlrTotAlt As Boolean

    ''' <summary>
    ''' All totals are Decimal and start at 0. Each accumulator must be set back to 0 before
    ''' recomputing, or the old sum carries into the new one.
    ''' </summary>
    Private mnVlrTotal As Decimal
    Private mnVlrTotalNFe As Decimal 'representa o VlrTot descontado NF-e referenciado
    Private mnVlrProduto As Decimal
    Private mnVlrServico As Decimal
    Private mnVlrDescServ As Decimal
    Private mnVlrBaseICMSSub As Decimal
    Private mnVlrICMSSub As Decimal
    Private mnVlrBaseICMSSubCpa As Decimal
    Private mnVlrICMSSubCpa As Decimal
    Private mnVlrBaseICM As Decimal

    Private mnVlrICMSDeson As Decimal
    Private mnVlrICMS As Decimal
    Private mnVlrIcmsCreSN As Decimal
    Private mnVlrII As Decimal
    Private mnVlrFCP As Decimal
    Private mnVlrFCPST As Decimal
    Private mnVlrFCPSTRet As Decimal
    Private mnVlrIPIDevol As Decimal
    Private mnVlrFatura As Decimal
    Private mnVlrFaturaItem As Decimal
    Private mnVlrMenor As Decimal
    Private mnVlrIPIItem As Decimal

    Private mnAliISS As Decimal

    Private msUF As String
    Private msRazSocEmissor As String
    Private mnPesoLiq As Decimal
    Private mnDescTotal As Decimal
    Private mnTotTrib As Decimal
    Private mnTotTrib_EST As Decimal
    Private msIndIBPT_CHV As String
    Private msIndIBPT_VER As String

    Private mnFCPUFDest As Decimal 'Aliquota interna relativa ao Fundo de Combate à Pobreza (FCP) da UF de destino
    Private mnICMSUFDest As Decimal 'Aliquota interna da UF de destino
    Private mnICMSUFRemet As Decimal 'Aliquota interna da UF do remetente

    Private mnCodVend As Integer
    ''' <summary>
    ''' Typed String despite the numeric-style prefix, so the receipt number keeps any leading zeros
    ''' and is compared as text.
    ''' </summary>
    Public mnCodRec As String 'Núm Recibo
    Private mnCodCli As Integer
    Private mnSeqAtv As Integer

    Private mnCodMovOrc As Integer
    ''' <summary>
    ''' Same rule as the other bound-less arrays: Nothing until sized, so check for Nothing or size
    ''' it before use.
    ''' </summary>
    Private mnCodMovOrcArr() As Integer
    Private mnSeqEmpOrc As Integer
    Private mnCodLojOrc As Integer
    Private mnModoVendaOrc As Integer
    Private mnNaoVerModoVenda As Integer

    ''' <summary>
    ''' The font sizes are Single because System.Drawing.Font.Size is Single. The heights are
    ''' Integer and the widths Single, so arithmetic mixing them converts types.
    ''' </summary>
    Private vFontObsName As String
    Private vFontObsSize As Single
    Private vAltObs As Integer
    Private vLarObs As Single
    Private vFontObs2Name As String
    Private vFontObs2Size As Single
    Private vAltObs2 As Integer
    Private vLarObs2 As Single

    ''' <summary>
    ''' The three item arrays start as Nothing and are sized independently. A matching length
    ''' between mNotaItem and mNotaItem_Exp holds only where code sets them to the same bounds.
    ''' </summary>
    Private mNotaItem() As modVenda.tyMatItemVda
    Private mNotaItem_Exp() As modVenda.tyMatItemVda_Exp
    Private mNotaItemComp() As modVenda.tyMatItemVda

    ''' <summary>
    ''' A Const is fixed at compile time and copied into every expression that uses it, so it cannot
    ''' be changed at run time.
    ''' </summary>
    Private Const gcTopoSpread As Integer = 35
    Private Const gcAltLinha As Integer = 22

    ''' <summary>
    ''' The item grid indexes run without gaps from 0 (mColCod) to 23 (mColDET), which is 24
    ''' positions. A grid with fewer than 24 columns makes any of the higher indexes throw
    ''' ArgumentOutOfRangeException when used.
    ''' </summary>
    Private Const mColCod As Integer = 0
    Private Const mColDes As Integer = 1
    Private Const mColCLA As Integer = 2
    Private Const mColST As Integer = 3
    Private Const mColCFO As Integer = 4
    Private Const mColUN As Integer = 5
    Private Const mColQtd As Integer = 6
    Private Const mColVlr As Integer = 7
    Private Const mColDsc As Integer = 8
    Private Const mColLiq As Integer = 9
    ''' <summary>
    ''' Indexes 10 to 20 keep the tax columns together. For example, mColBAS is 12 and mColVlrICMS
    ''' is 13, so the base and its computed value sit side by side.
    ''' </summary>
    Private Const mColICM As Integer = 10
    Private Const mColIPI As Integer = 11
    Private Const mColBAS As Integer = 12
    Private Const mColVlrICMS As Integer = 13
    Private Const mColIDS As Integer = 14
    Private Const mColIVA As Integer = 15
    Private Const mColIer As Integer = 16
    Private Const mColIra As Integer = 17
    Private Const mColBasST As Integer = 18
    Private Const mColICMST As Integer = 19
    Private Const mColFCP As Integer = 20
    Private Const mColPDN As Integer = 21
    Private Const mColPDQ As Integer = 22
    Private Const mColDET As Integer = 23

    'parcelas
    Private Const gcTopoSpreadFat As Integer = 22
    Private Const gcAltLinhaFat As Integer = 20

    ''' <summary>
    ''' The installment grid indexes run from 0 to 8, which is nine positions. The Lit, Num and Tip
    ''' groups come in pairs, so a value held in two columns must be kept in step in both.
    ''' </summary>
    Private Const mColFatQtdDia As Integer = 0
    Private Const mColFatDtaLit As Integer = 1
    Private Const mColFatVlrLit As Integer = 2
    Private Const mColFatTipLit As Integer = 3
    Private Const mColFatVlrNum As Integer = 4
    Private Const mColFatDtaNum As Integer = 5
    Private Const mColFatTipNum As Integer = 6
    Private Const mColFatCodMov As Integer = 7
    Private Const mColFatLocked As Integer = 8

    Private vFlaNaoCalc As Boolean

    ''' <summary>
    ''' These String fields start as Nothing like the other strings, so concatenating them gives an
    ''' empty result but calling a method on them throws.
    ''' </summary>
    Private vStrDevo As String
    Private vStrComb As String
    Private vStrRef As String

    ''' <summary>
    ''' vStrCST and vStrCSOSN are separate fields. Which one applies is decided where they are read,
    ''' not by this declaration.
    ''' </summary>
    Private vStrCST As String
    Private vStrCSOSN As String

End Class
