Imports System.Data.SqlClient

''' <summary>
''' Report filter dialog. modImprime.mSubInterpFiltro builds one input per #FILTRO line inside
''' fraFiltro, each with its filter number (index into gFiltroImp) in Tag, and attaches the
''' handlers below. Each handler keeps gFiltroImp(n).vRet up to date; mSubInterpFiltro stores the
''' vRet values as report variables after OK.
''' </summary>
Public Class frmPRTFiltro

    Public mnCancel As Boolean

    Private Sub frmPRTFiltro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BotOK.Image = My.Resources.btn_ok_16
        BotCancela.Image = My.Resources.btn_cancel_16
    End Sub

    ''' <summary>
    ''' MONEY and NUMERO filters (NumericUpDown): the value is kept as Decimal.
    ''' </summary>
    Public Sub txtCurr_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        gFiltroImp(Val(sender.Tag)).vRet = CType(sender, NumericUpDown).Value
    End Sub

    ''' <summary>
    ''' TEXT filters: the typed text.
    ''' </summary>
    Public Sub TxtGen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        gFiltroImp(Val(sender.Tag)).vRet = sender.Text
    End Sub

    ''' <summary>
    ''' COMBOEXP filters, code box: looks the typed code up with the filter's SQL and shows its
    ''' name in the lookup beside it. An unknown code clears both.
    ''' </summary>
    Public Sub txtCodigo_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer = Val(sender.Tag)
        Dim vNome As Control = fraFiltro.Controls("txtNome_" & Trim(i))
        Dim vSQL As String
        Dim rs As SqlDataReader

        If Trim(sender.Text) = "" Then
            gFiltroImp(i).vRet = Nothing
            vNome.Text = ""
            Exit Sub
        End If

        vSQL = gFiltroImp(i).vSQL
        If gFiltroImp(i).vWHERE = "" Then
            vSQL = vSQL & " WHERE "
        Else
            vSQL = vSQL & " WHERE " & gFiltroImp(i).vWHERE & " AND "
        End If
        vSQL = vSQL & gFiltroImp(i).vCampoCod & " = @Codigo "

        Dim cmd As New SqlCommand(vSQL, gdbsys)
        cmd.Parameters.AddWithValue("@Codigo", Trim(sender.Text))
        Try
            rs = cmd.ExecuteReader()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        If rs.Read Then
            ' The code comes back with the column's own type, so the report gets a number for
            ' a numeric key.
            gFiltroImp(i).vRet = gFunMostra(rs, gFiltroImp(i).vCampoCod, "")
            vNome.Text = gFunMostra(rs, gFiltroImp(i).vCampoPes, "")
        Else
            gFiltroImp(i).vRet = Nothing
            vNome.Text = ""
            sender.Text = ""
        End If
        rs.Close()
    End Sub

    ''' <summary>
    ''' COMBOEXP filters, lookup: the chosen row's code goes to the code box and to the filter.
    ''' </summary>
    Public Sub txtNome_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object)
        Dim i As Integer = Val(sender.Tag)

        If Not Cancel And Not NoMatch Then
            gFiltroImp(i).vRet = Retorno
            fraFiltro.Controls("txtCodigo_" & Trim(i)).Text = Retorno & ""
        End If

        ' The lookup is done, so Enter and Esc press OK and Cancela again.
        AcceptButton = BotOK
        CancelButton = BotCancela
    End Sub

    ''' <summary>
    ''' While a lookup has focus, Enter and Esc belong to it and not to OK and Cancela.
    ''' </summary>
    Public Sub txtNome_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        AcceptButton = Nothing
        CancelButton = Nothing
    End Sub

    ''' <summary>
    ''' COMBO filters: the Codigo of the chosen ListItem.
    ''' </summary>
    Public Sub ComboBox1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        gFiltroImp(Val(sender.Tag)).vRet = sender.SelectedValue
    End Sub

    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click
        ' Inputs the user did not touch still hold the value they were built with (the last value
        ' of the variable, or the control's default), so every filter is read here once more.
        ' Dates have no change handler and are read only here.
        For Each c As Control In fraFiltro.Controls
            If TypeOf c Is DateTimePicker Then
                gFiltroImp(Val(c.Tag)).vRet = CType(c, DateTimePicker).Value.Date
            ElseIf TypeOf c Is NumericUpDown Then
                gFiltroImp(Val(c.Tag)).vRet = CType(c, NumericUpDown).Value
            ElseIf TypeOf c Is ComboBox Then
                gFiltroImp(Val(c.Tag)).vRet = CType(c, ComboBox).SelectedValue
            ElseIf TypeOf c Is TextBox And Not c.Name.StartsWith("txtCodigo_") Then
                gFiltroImp(Val(c.Tag)).vRet = c.Text
            End If
        Next
        mnCancel = False
        Me.Hide()
    End Sub

    Private Sub PnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlComando.Paint
        Dim p As New Drawing.Rectangle(0, 0, CType(sender, Control).Width, CType(sender, Control).Height)
        Using br As Brush = New Drawing.Drawing2D.LinearGradientBrush(p, Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing.Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(br, p)
        End Using
    End Sub
End Class
