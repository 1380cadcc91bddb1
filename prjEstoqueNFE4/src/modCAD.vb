''' <summary>
''' Opens a generic list window (frmTALGenerico) inside the main MDI form, filled from a SQL query
''' and laid out by a ';'-separated column spec. ShowListaForm first brings forward a list already
''' open for the same editing form. Otherwise it opens a connection, builds the grid columns from
''' the spec, takes the key column's name and type from the query schema, and copies each result row
''' into the grid. The query's first field feeds a hidden key column, and the following fields must
''' come in the spec's column order.
''' </summary>
Module modCAD

    Public Sub ShowListaForm(ByVal vTitulo As String, ByVal vCom As Integer, ByVal vAlt As Integer, ByVal vSQL As String, ByVal vTabela As String, _
     ByVal vDefCampo As String, ByVal vFormCad As Object)

        Dim readerF As SqlClient.SqlDataReader

        Dim vFieldColDefault As String
        Dim ncol As Integer
        Dim vArrayType() As String
        Dim vType As String
        Dim frm As frmTALGenerico
        Dim sqlcnn As SqlClient.SqlConnection
        Dim vNomeCol As String
        Dim vForm As Form

        ' Only one list per editing form: the new form's AccessibleName is set to the editing
        ' form's name below, so a second call just focuses the existing window.
        For Each vForm In My.Application.OpenForms
            If vForm.AccessibleName = vFormCad.name Then
                vForm.Focus()
                Exit Sub
            End If
        Next

        readerF = Nothing
        frm = New frmTALGenerico
        sqlcnn = New SqlClient.SqlConnection

        ' If the open fails, the error is shown and the new form is never displayed.
        Try
            sqlcnn = New SqlClient.SqlConnection(modDBNew.gConnectSys)
            sqlcnn.Open()
        Catch objException As Exception
            MsgBox(objException.Message)
            Exit Sub
        End Try

        vFieldColDefault = vDefCampo

        frm.vTabela = vTabela

        frm.Text = vTitulo
        frm.vForm = vFormCad
        frm.AccessibleName = vFormCad.name

        frm.pnlPrincipal.Width = vCom
        frm.pnlPrincipal.Height = vAlt

        ' The list for this editing form gets no add or delete buttons.
        If vFormCad.Name = "frmTabHORACadastra" Then
            frm.cmdAdic.Visible = False
            frm.cmdApaga.Visible = False
        Else
            frm.cmdAdic.Visible = True
            frm.cmdApaga.Visible = True
        End If

        frm.Grid1.Rows.Clear()
        frm.Grid1.Columns.Clear()

        frm.Grid1.Columns.Add("col_0", "SeqReg")
        frm.Grid1.Columns.Item(0).Visible = False

        ncol = 1

        ReDim vArrayType(0)


        ' Each pass consumes three items from the spec: header, type code and width. For example,
        ' "Cod;N;60;Nome;A;200" builds grid columns 1 and 2, with Cod right-aligned.
        Do While Trim(vFieldColDefault) <> ""

            vNomeCol = modGLNew.gFunPegaPalDelimitado(vFieldColDefault, ";")

            ' The array grows one slot ahead of use, so after k columns UBound is k and slot k
            ' stays empty; that is why the row loop stops at UBound - 1.
            ReDim Preserve vArrayType(UBound(vArrayType) + 1)

            frm.Grid1.Columns.Add("col_" & Trim(CStr(ncol)), vNomeCol)

            vType = modGLNew.gFunPegaPalDelimitado(vFieldColDefault, ";")
            If vType = "N" Then
                vArrayType(ncol - 1) = "N"
                frm.Grid1.Columns.Item(ncol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ElseIf vType = "A" Then
                vArrayType(ncol - 1) = "A"
            Else
                vArrayType(ncol - 1) = vType
            End If

            ' A width under MinimumWidth (e.g. "Cod;A;2") is raised to it, as .NET does; Mono throws.
            frm.Grid1.Columns.Item(ncol).Width = Math.Max(frm.Grid1.Columns.Item(ncol).MinimumWidth, Val(modGLNew.gFunPegaPalDelimitado(vFieldColDefault, ";")))

            ncol = ncol + 1

        Loop

        Try
        If modDBNew.gSubOpenDynaset(sqlcnn, vSQL, readerF, 0) Then
            Dim schemaTable As DataTable = readerF.GetSchemaTable()
            ' Row 0 of the schema describes the query's first field, which becomes the form's key:
            ' its name is stored, with 8 as the type for a string and 3 otherwise.
            Dim row As DataRow = schemaTable.Rows(0)
            '
            ' For each Column in the schema table
            '
            For Each column In schemaTable.Columns
                If column.ColumnName = "ColumnName" Then
                    frm.vCampKey = row.Item(column)
                ElseIf column.ColumnName = "DataType" Then
                    If row.Item(column).FullName = "System.String" Then
                        frm.vTypeKey = 8
                    Else
                        frm.vTypeKey = 3
                    End If
                End If
            Next

            Dim I As Integer
            I = 0
            Do While readerF.Read = True
                frm.Grid1.Rows.Add()
                frm.Grid1.Item(0, I).Value = modDBNew.gFunMostra(readerF, readerF.GetName(0), VariantType.Empty)

                ' Grid column n takes query field n. Type 'N' is shown as #,##0.00, 'A' or an
                ' empty type as text, and any other type code is used as the format string.
                For ncol = 0 To UBound(vArrayType) - 1

                    Dim nColGrid As Integer
                    nColGrid = ncol + 1

                    If vArrayType(ncol) = "A" Or vArrayType(ncol) = "" Then
                        frm.Grid1.Item(nColGrid, I).Value = modDBNew.gFunMostra(readerF, readerF.GetName(ncol + 1), "")
                    ElseIf vArrayType(ncol) = "N" Then
                        frm.Grid1.Item(nColGrid, I).Value = Format(modDBNew.gFunMostra(readerF, readerF.GetName(ncol + 1), 0), "#,##0.00")
                    Else
                        frm.Grid1.Item(nColGrid, I).Value = Format(modDBNew.gFunMostra(readerF, readerF.GetName(ncol + 1), 0), vArrayType(ncol))
                    End If

                Next

                I = I + 1

            Loop

            readerF.Close()
        End If

        ' Centers the panel in the current client area; for example, a width of 1000 and a panel
        ' of 600 give a Left of 200. This is computed before the window is maximized.
        frm.pnlPrincipal.Left = (frm.ClientSize.Width - frm.pnlPrincipal.Width) / 2
        frm.pnlPrincipal.Top = (frm.ClientSize.Height - frm.pnlPrincipal.Height) / 2

        modGLNew.gSubResizeSpread(frm.Grid1, vCom - 24)

        frm.MdiParent = frmMainNFE
        frm.Show()
        frm.WindowState = FormWindowState.Maximized

        sqlcnn.Close()
        Finally
            If readerF IsNot Nothing Then readerF.Close()
            sqlcnn.Close()
        End Try

    End Sub

    Public Sub gSubtxtCodAtv_LostFocus(ByVal vForm As Form, ByVal mnSeqAtv As Integer)

    End Sub

End Module
