Imports System.Data.SqlClient

''' <summary>
''' Shows the rows of vSQL in a read-only grid (modImprime.gSubMostraQuery sets the four fields and
''' opens it modal or not). vHeader describes the columns in query order, four ";"-terminated
''' fields each: caption, width in characters, alignment (L, R or C; a trailing * makes the column
''' take the spare width) and a .NET format. Example: "Data/Hora;7;L;dd/MM/yy HH:mm;". Without
''' vHeader the field names are shown.
''' </summary>
Public Class frmCarregaSpread

    Public vTitulo As String = ""
    Public vModal As Boolean
    Public vSQL As String = ""
    Public vHeader As String = ""

    Private Sub frmCarregaSpread_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The default instance may be shown again with another query, so the grid is loaded on
        ' every opening rather than once in Load.
        If Me.Visible Then mSubCarregaQuery()
    End Sub

    Private Sub mSubCarregaQuery()
        Dim cn As SqlConnection
        Dim tbl As New DataTable
        Dim vSpec As String
        Dim vCol As Integer
        Dim vAlinha As String
        Dim vTamCar As Integer

        Me.Text = vTitulo
        sprQuery.DataSource = Nothing

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
            Dim da As New SqlDataAdapter(vSQL, cn)
            da.Fill(tbl)
            cn.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        sprQuery.DataSource = tbl

        ' Width of one character of the grid font, used for the widths in vHeader.
        vTamCar = TextRenderer.MeasureText("X", sprQuery.Font).Width

        vSpec = vHeader
        vCol = 0
        Do While Trim(vSpec) <> "" And vCol < sprQuery.Columns.Count
            With sprQuery.Columns(vCol)
                .HeaderText = gFunPegaPalDelimitado(vSpec, ";")
                .Width = Val(gFunPegaPalDelimitado(vSpec, ";")) * vTamCar + 8
                vAlinha = UCase(gFunPegaPalDelimitado(vSpec, ";"))
                If InStr(vAlinha, "R") > 0 Then
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ElseIf InStr(vAlinha, "C") > 0 Then
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Else
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End If
                If InStr(vAlinha, "*") > 0 Then .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .DefaultCellStyle.Format = gFunPegaPalDelimitado(vSpec, ";")
            End With
            vCol = vCol + 1
        Loop
    End Sub

End Class
