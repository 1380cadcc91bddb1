' Shows a dialog where the user picks one database field, or types a SQL text, together with a
' display format, a title and a display option. On load the grid is filled with every column of up
' to seven queries, one row per column: a source label, the column name, a sample value and a
' one-letter type code. That type code is worked out by mFunTipoCampo. Clicking a row fills the
' format list for that row's type. OK or a double-click copies the choice into the public fields
' and hides the form, and Cancel only sets mnCancel and hides.
Imports System.Drawing.Drawing2D

Public Class frmGenSelCampo
    ''' <summary>
    ''' Set to True by Cancel and to False by the OK path, so it tells which button hid the form.
    ''' </summary>
    Public mnCancel As Boolean
    ''' <summary>
    ''' Holds the grid's source label (column 0), or "SQL" when the SQL tab was used.
    ''' </summary>
    Public msTabela As String
    Public msCampo As String
    ''' <summary>
    ''' One of "I", "C", "D", "$" from grid column 3, or empty for the SQL tab; CellClick also
    ''' overwrites it before OK does.
    ''' </summary>
    Public msTipo As String
    Public msLabel As String
    Public msFormato As String
    ''' <summary>
    ''' Holds cboMostra.SelectedIndex as text, for example "1" for the default set on load.
    ''' </summary>
    Public msMostra As String
    ''' <summary>
    ''' Grid columns are 0 source label, 1 column name, 2 sample value, 3 type code. Each query
    ''' block appends rows in this fixed order, so row positions follow the query order.
    ''' </summary>
    Public Sub mSubMostraTela()
        Dim lsSQL As String
        Dim rdo As SqlClient.SqlDataReader = Nothing
        Dim llQtd As Long
        Dim llCampo As Long
        Dim lnReg As Integer

        sprCampos.Rows.Clear()

        ' Starts at -1 so the first Rows.Add followed by the increment points at row 0; lnReg
        ' always equals the index of the last added row.
        lnReg = -1
        lsSQL = ""
        lsSQL = lsSQL & "SELECT "
        lsSQL = lsSQL & "   TOP 1 * "
        lsSQL = lsSQL & "FROM "
        lsSQL = lsSQL & "   StMovNotaVda "
        lsSQL = lsSQL & "ORDER BY "
        lsSQL = lsSQL & "   SeqReg DESC "
        ' Each block only fills the grid when gSubOpenDynaset returns True, and it closes rdo
        ' inside that same branch before rdo is reused for the next query.
        If gSubOpenDynaset(gdbsys, lsSQL, rdo, 0) Then
            If rdo.Read Then
                ' These two extra rows exist only when StMovNotaVda returns a row, and they get
                ' only a name, so their label and type cells stay empty.
                sprCampos.Rows.Add()
                lnReg = lnReg + 1
                sprCampos.Item(1, lnReg).Value = "EndEntrega"

                sprCampos.Rows.Add()
                lnReg = lnReg + 1
                sprCampos.Item(1, lnReg).Value = "EndCobranca"

                For llCampo = 0 To rdo.FieldCount - 1
                    sprCampos.Rows.Add()
                    lnReg = lnReg + 1
                    sprCampos.Item(0, lnReg).Value = "StMovNotaVda"
                    sprCampos.Item(1, lnReg).Value = rdo.GetName(llCampo)
                    ' A database null gives VarType vbNull, so such a column shows a single space
                    ' instead of a value.
                    If VarType(rdo(rdo.GetName(llCampo))) <> vbNull Then
                        sprCampos.Item(2, lnReg).Value = rdo(rdo.GetName(llCampo))
                    Else
                        sprCampos.Item(2, lnReg).Value = " "
                    End If
                    ' The type comes from this one row's value, not from the column definition: a
                    ' null value falls into Case Else and is typed "C" even in a numeric or date
                    ' column.
                    sprCampos.Item(3, lnReg).Value = mFunTipoCampo(rdo(rdo.GetName(llCampo)))
                Next
                llQtd = gFunMostra(rdo, "SeqReg", 0)
            End If
            rdo.Close()
        End If

        ' With no ORDER BY, the sample row is whichever row the server returns first.
        lsSQL = ""
        lsSQL = lsSQL & "SELECT "
        lsSQL = lsSQL & "   TOP 1 * "
        lsSQL = lsSQL & "FROM "
        lsSQL = lsSQL & "   SysFuncionario "
        If gSubOpenDynaset(gdbsys, lsSQL, rdo, 0) Then
            If rdo.Read Then
                For llCampo = 0 To rdo.FieldCount - 1
                    sprCampos.Rows.Add()
                    lnReg = lnReg + 1
                    sprCampos.Item(0, lnReg).Value = "SysFuncionario"
                    sprCampos.Item(1, lnReg).Value = rdo.GetName(llCampo)
                    If VarType(rdo(rdo.GetName(llCampo))) <> vbNull Then
                        sprCampos.Item(2, lnReg).Value = rdo(rdo.GetName(llCampo))
                    Else
                        sprCampos.Item(2, lnReg).Value = " "
                    End If
                    sprCampos.Item(3, lnReg).Value = mFunTipoCampo(rdo(rdo.GetName(llCampo)))
                Next
            End If
            rdo.Close()
        End If

        lsSQL = ""
        lsSQL = lsSQL & "SELECT "
        lsSQL = lsSQL & "   TOP 1 * "
        lsSQL = lsSQL & "FROM "
        lsSQL = lsSQL & "   StCliente "
        If gSubOpenDynaset(gdbsys, lsSQL, rdo, 0) Then
            If rdo.Read Then
                For llCampo = 0 To rdo.FieldCount - 1
                    sprCampos.Rows.Add()
                    lnReg = lnReg + 1
                    sprCampos.Item(0, lnReg).Value = "StCliente"
                    sprCampos.Item(1, lnReg).Value = rdo.GetName(llCampo)
                    If VarType(rdo(rdo.GetName(llCampo))) <> vbNull Then
                        sprCampos.Item(2, lnReg).Value = rdo(rdo.GetName(llCampo))
                    Else
                        sprCampos.Item(2, lnReg).Value = " "
                    End If
                    sprCampos.Item(3, lnReg).Value = mFunTipoCampo(rdo(rdo.GetName(llCampo)))
                Next
            End If
            rdo.Close()
        End If

        lsSQL = ""
        lsSQL = lsSQL & "SELECT "
        lsSQL = lsSQL & "   TOP 1 * "
        lsSQL = lsSQL & "FROM "
        lsSQL = lsSQL & "   SysNatOperacao "
        If gSubOpenDynaset(gdbsys, lsSQL, rdo, 0) Then
            If rdo.Read Then
                For llCampo = 0 To rdo.FieldCount - 1
                    sprCampos.Rows.Add()
                    lnReg = lnReg + 1
                    sprCampos.Item(0, lnReg).Value = "SysNatOperacao"
                    sprCampos.Item(1, lnReg).Value = rdo.GetName(llCampo)
                    If VarType(rdo(rdo.GetName(llCampo))) <> vbNull Then
                        sprCampos.Item(2, lnReg).Value = rdo(rdo.GetName(llCampo))
                    Else
                        sprCampos.Item(2, lnReg).Value = " "
                    End If
                    sprCampos.Item(3, lnReg).Value = mFunTipoCampo(rdo(rdo.GetName(llCampo)))
                Next
            End If
            rdo.Close()
        End If

        lsSQL = ""
        lsSQL = lsSQL & "SELECT TOP 1 "
        lsSQL = lsSQL & "   * "
        lsSQL = lsSQL & "FROM "
        lsSQL = lsSQL & "   StMovPedVenda "
        If gSubOpenDynaset(gdbsys, lsSQL, rdo, 0) Then
            If rdo.Read Then
                For llCampo = 0 To rdo.FieldCount - 1
                    sprCampos.Rows.Add()
                    lnReg = lnReg + 1
                    sprCampos.Item(0, lnReg).Value = "StMovPedVenda"
                    sprCampos.Item(1, lnReg).Value = rdo.GetName(llCampo)
                    If VarType(rdo(rdo.GetName(llCampo))) <> vbNull Then
                        sprCampos.Item(2, lnReg).Value = rdo(rdo.GetName(llCampo))
                    Else
                        sprCampos.Item(2, lnReg).Value = " "
                    End If
                    sprCampos.Item(3, lnReg).Value = mFunTipoCampo(rdo(rdo.GetName(llCampo)))
                Next
            End If
            rdo.Close()
        End If

        ' Both address queries read StClienteEnd, and only the TipEnd filter differs ('CB' here,
        ' 'EN' below). The distinct labels StEndCob and StEndEnt keep their identical column names
        ' apart in column 0.
        lsSQL = ""
        lsSQL = lsSQL & "SELECT "
        lsSQL = lsSQL & "   TOP 1 * "
        lsSQL = lsSQL & "FROM "
        lsSQL = lsSQL & "   StClienteEnd "
        lsSQL = lsSQL & "WHERE "
        lsSQL = lsSQL & "    StClienteEnd.TipEnd = 'CB' "
        If gSubOpenDynaset(gdbsys, lsSQL, rdo, 0) Then
            If rdo.Read Then
                For llCampo = 0 To rdo.FieldCount - 1
                    sprCampos.Rows.Add()
                    lnReg = lnReg + 1
                    sprCampos.Item(0, lnReg).Value = "StEndCob"
                    sprCampos.Item(1, lnReg).Value = rdo.GetName(llCampo)
                    If VarType(rdo(rdo.GetName(llCampo))) <> vbNull Then
                        sprCampos.Item(2, lnReg).Value = rdo(rdo.GetName(llCampo))
                    Else
                        sprCampos.Item(2, lnReg).Value = " "
                    End If
                    sprCampos.Item(3, lnReg).Value = mFunTipoCampo(rdo(rdo.GetName(llCampo)))
                Next
            End If
            rdo.Close()
        End If

        lsSQL = ""
        lsSQL = lsSQL & "SELECT TOP 1 "
        lsSQL = lsSQL & "   * "
        lsSQL = lsSQL & "FROM "
        lsSQL = lsSQL & "   StClienteEnd "
        lsSQL = lsSQL & "WHERE "
        lsSQL = lsSQL & "   StClienteEnd.TipEnd = 'EN' "
        If gSubOpenDynaset(gdbsys, lsSQL, rdo, 0) Then
            If rdo.Read Then
                For llCampo = 0 To rdo.FieldCount - 1
                    sprCampos.Rows.Add()
                    lnReg = lnReg + 1
                    sprCampos.Item(0, lnReg).Value = "StEndEnt"
                    sprCampos.Item(1, lnReg).Value = rdo.GetName(llCampo)
                    If VarType(rdo(rdo.GetName(llCampo))) <> vbNull Then
                        sprCampos.Item(2, lnReg).Value = rdo(rdo.GetName(llCampo))
                    Else
                        sprCampos.Item(2, lnReg).Value = " "
                    End If
                    sprCampos.Item(3, lnReg).Value = mFunTipoCampo(rdo(rdo.GetName(llCampo)))
                Next
            End If
            rdo.Close()
        End If
    End Sub
    ''' <summary>
    ''' Maps a value's runtime type to a code. Integer or Long gives "I", String gives "C", Date
    ''' gives "D" and Decimal gives "$". Anything else, such as Double, Short, Boolean or a null,
    ''' also gives "C".
    ''' </summary>
    Public Function mFunTipoCampo(ByVal vCampo As Object) As String
        On Error Resume Next
        Dim lsTipo As String
        Select Case VarType(vCampo)
            Case vbInteger, vbLong
                lsTipo = "I"
            Case vbString
                lsTipo = "C"
            Case vbDate
                lsTipo = "D"
            Case vbDecimal
                lsTipo = "$"
            Case Else
                lsTipo = "C"
        End Select
        ' An error under Resume Next is only printed to the debug output, and lsTipo is still
        ' returned.
        If Err.Number <> 0 Then
            Debug.Print(Err.Description)
        End If
        mFunTipoCampo = lsTipo
    End Function
    ''' <summary>
    ''' Hides instead of closing, so the form and its public fields stay available after the dialog
    ''' ends.
    ''' </summary>
    Private Sub cmdCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        BotOK_Click()
    End Sub

    ''' <summary>
    ''' Used by both the OK button and a grid double-click.
    ''' </summary>
    Private Sub BotOK_Click()
        Dim lnReg As Integer

        mnCancel = False

        ' On the SQL tab the typed text becomes msCampo and no grid row is read.
        If SSTab1.SelectedTab Is TabPage2 Then
            msTabela = "SQL"
            msCampo = txtSQL.Text
            msTipo = ""
        Else
            ' The row comes from the grid's current cell, which is the one last clicked or moved
            ' to, not necessarily the row of a double-click.
            lnReg = sprCampos.CurrentCell.RowIndex
            msTabela = sprCampos.Item(0, lnReg).Value
            msCampo = sprCampos.Item(1, lnReg).Value
            msTipo = sprCampos.Item(3, lnReg).Value
        End If
        ' Format, title and display option are read the same way on either tab.
        msFormato = cboFormato.Text
        msLabel = txtTitulo.Text
        msMostra = Trim(cboMostra.SelectedIndex)
        Me.Hide()
    End Sub
    Private Sub frmGenSelCampo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdCancela.Image = My.Resources.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.Resources.btn_ok_16

        ' Set before the grid is filled, so index 1 is the default display option.
        cboMostra.SelectedIndex = 1

        mSubMostraTela()

    End Sub
    Private Sub sprCampos_DblClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles sprCampos.CellDoubleClick
        BotOK_Click()
    End Sub
    Private Sub sprCampos_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
       Handles sprCampos.CellClick
        ' Header clicks report row -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub
        msTipo = sprCampos.Item(3, e.RowIndex).Value
        ' Only "I", "$" and "D" rebuild the list. A "C" row leaves whatever items were there from
        ' the previous click.
        If msTipo = "I" Then
            cboFormato.Items.Clear()
            ' The integer list sets no default text, unlike the "$" and "D" branches.
            cboFormato.Items.Add("0")
            cboFormato.Items.Add("0%")
            cboFormato.Items.Add("R$0")
        ElseIf msTipo = "$" Then
            cboFormato.Items.Clear()
            cboFormato.Items.Add("#,##0.00")
            cboFormato.Items.Add("R$#,##0.00")
            cboFormato.Items.Add("#,##0.00%")
            cboFormato.Items.Add("0.00")
            cboFormato.Items.Add("R$0.00")
            cboFormato.Items.Add("0.00%")
            ' For example, clicking a Decimal column preselects "R$#,##0.00" out of six options.
            cboFormato.Text = "R$#,##0.00"
        ElseIf msTipo = "D" Then
            cboFormato.Items.Clear()
            cboFormato.Items.Add("dd/MM/yyyy")
            cboFormato.Items.Add("dd/MM")
            cboFormato.Items.Add("MM/yyyy")
            cboFormato.Items.Add("dd/MM/yyyy hh:mm.ss")
            cboFormato.Text = "dd/MM/yyyy"
        End If
    End Sub

    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim lpFrm As Control
        Dim lpRct As Rectangle
        Dim lpBrh As Brush
        ' Draws a vertical gradient over the whole panel, light gray at the top to darker gray at
        ' the bottom, sized from the sender's current dimensions.
        lpFrm = sender
        lpRct = New Rectangle(0, 0, lpFrm.Width, lpFrm.Height)
        lpBrh = New LinearGradientBrush(lpRct, Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(lpBrh, lpRct)
        ' The brush is created on every paint, so it is disposed right after the fill.
        lpBrh.Dispose()
    End Sub
End Class
