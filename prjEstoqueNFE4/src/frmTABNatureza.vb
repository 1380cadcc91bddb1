' Declares the controls, private state and disposal logic for a Windows Forms dialog. The
' constructor runs InitializeComponent before anything else, because every control field is
' Nothing until it is assigned. Dispose releases the components container and then the base form.
' The controls are declared WithEvents, so any method of the class can attach to their events with
' a Handles clause. The trailing fields hold per-instance state, and the Public ones can also be
' read and set by other classes that hold a reference to the form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTABNatureza
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must finish before any code reads a control field, since an unassigned
    ''' WithEvents field is still Nothing and would throw NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the container throws, so
        ' the form's own window handle and resources are released either way.
        Try
            ' disposing is True only for an explicit Dispose call, not for the finalizer path
            ' where managed objects must not be touched. components can also be Nothing when no
            ' container was created, hence the second check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend exposes these controls to other code in the same assembly. With WithEvents, assigning
    ''' a new instance detaches Handles-bound handlers from the old control and attaches them to the
    ''' new one.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCodHis As System.Windows.Forms.MaskedTextBox
    Friend WithEvents chkPadrao As System.Windows.Forms.CheckBox
    Friend WithEvents txtDesHis As System.Windows.Forms.TextBox
    Friend WithEvents lblCompl As System.Windows.Forms.Label
    Friend WithEvents txtComNat As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CboRegTrib As System.Windows.Forms.ComboBox
    Friend WithEvents cboModoVenda As System.Windows.Forms.ComboBox
    Friend WithEvents cboTipoOpe As System.Windows.Forms.ComboBox
    Friend WithEvents txtTextoObs As System.Windows.Forms.TextBox
    Friend WithEvents chkFlaNaoTot As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaNaoFat As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaIncIPI As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaFreteIPI As System.Windows.Forms.CheckBox
    Friend WithEvents chkNaoICMS As System.Windows.Forms.CheckBox
    Friend WithEvents chkICMSSub As System.Windows.Forms.CheckBox
    Friend WithEvents chkDifAliq As System.Windows.Forms.CheckBox
    Friend WithEvents chkICMSUFDest As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaCtb As System.Windows.Forms.CheckBox
    Friend WithEvents cboComponente As System.Windows.Forms.ComboBox
    Friend WithEvents lblRedICMS As System.Windows.Forms.Label
    Friend WithEvents lblRedICMSST As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown holds a Decimal Value kept between its Minimum and Maximum, so out-of-range
    ''' entries are clamped rather than stored.
    ''' </summary>
    Friend WithEvents txtRedICMS As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtRedICMSST As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblAliICMSCreSN As System.Windows.Forms.Label
    Friend WithEvents txtAliICMSCreSN As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtAliCofins As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtAliPIS As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboTipoIPI As System.Windows.Forms.ComboBox
    Friend WithEvents cboTipoCOFINS As System.Windows.Forms.ComboBox
    Friend WithEvents cboTipoPIS As System.Windows.Forms.ComboBox
    Friend WithEvents txtObsNota As System.Windows.Forms.TextBox
    Friend WithEvents txtObsCorp As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblEnqIPI As System.Windows.Forms.Label
    Friend WithEvents pnlTitItens_0 As System.Windows.Forms.Panel
    Friend WithEvents lblDadAdic As System.Windows.Forms.Label
    Friend WithEvents pnlTitItens_1 As System.Windows.Forms.Panel
    Friend WithEvents lblCorpNF As System.Windows.Forms.Label
    ''' <summary>
    ''' Its columns are the Column fields declared below. Column5 is an image column, so its cells
    ''' hold images rather than text.
    ''' </summary>
    Friend WithEvents sprCFO As System.Windows.Forms.DataGridView
    Friend WithEvents cmdInsField_0 As System.Windows.Forms.Button
    Friend WithEvents cmdInsField_1 As System.Windows.Forms.Button
    Friend WithEvents cboEnqIPI As System.Windows.Forms.ComboBox
    Friend WithEvents ChkFlaECF As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaMovEst As System.Windows.Forms.CheckBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents chkICMS52 As System.Windows.Forms.CheckBox
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtpDIf As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblpDif As System.Windows.Forms.Label
    Friend WithEvents chkFlaDifDup As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Dim at class level makes these fields Private to the form. They start at their defaults:
    ''' Integer 0, String Nothing and Boolean False.
    ''' </summary>
    Dim mnAddRec As Integer
    Dim mnEdtRec As Integer
    Dim mnCodCfo As String
    ''' <summary>
    ''' Unlike the Dim fields, these Public fields can be read and written by any class that holds a
    ''' reference to this form instance.
    ''' </summary>
    Public mnFormLista As frmTALGenerico
    Public mnCancel As Integer
    Public mnChamadoPelaLista As Integer

    Dim mnFlaOutraUF As Boolean

    ''' <summary>
    ''' Typed Object so it can hold a value of any type. Value types stored here are boxed.
    ''' </summary>
    Dim mValorOld As Object
    ''' <summary>
    ''' This is a plain String field, separate from the inherited ActiveControl property, so it
    ''' keeps whatever name was last stored in it rather than following focus.
    ''' </summary>
    Dim ActiveControl_name As String

End Class
