' Adds a routine that declares a data reader and turns on resume-next error handling.
Partial Module modDBAtua

    Public Sub mSubAtualizaDB17()
        Dim dr0 As SqlClient.SqlDataReader = Nothing
        ' Clears any active handler before resume-next takes over below.
        On Error GoTo 0
        On Error Resume Next

    End Sub

End Module
