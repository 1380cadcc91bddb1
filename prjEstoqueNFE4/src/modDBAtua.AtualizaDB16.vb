Partial Module modDBAtua

    ''' <summary>
    ''' Texto SQL que cria a coluna vCampo (tipo vTipo, ex. "money NULL") em vTabela quando ela ainda
    ''' não existe. Os chamadores juntam vários destes textos num só comando, por isso termina em
    ''' quebra de linha.
    ''' </summary>
    Function gFunSQLCriaCampo(ByVal vTabela As String, ByVal vCampo As String, ByVal vTipo As String) As String

        Dim vSql As String

        vSql = ""
        vSql &= "IF NOT EXISTS (SELECT * FROM syscolumns WHERE id = OBJECT_ID('" & vTabela & "') AND name = '" & vCampo & "') "
        vSql &= "ALTER TABLE " & vTabela & " ADD " & vCampo & " " & vTipo & " " & vbCrLf

        gFunSQLCriaCampo = vSql

    End Function

    ''' <summary>
    ''' Cria a coluna vCampo em vTabela pela conexão vConnect quando ela ainda não existe. vTipo: 4 =
    ''' int, 40 = money (os dois tipos que os chamadores pedem); vTamanho não se aplica a eles.
    ''' </summary>
    Function gFunAddCampo(ByVal vConnect As SqlClient.SqlConnection, ByVal vTabela As String, ByVal vCampo As String, ByVal vTipo As Integer, ByVal vTamanho As Integer) As Boolean

        Dim vSql As String
        Dim vCmd As SqlClient.SqlCommand

        vSql = ""
        vSql &= "IF NOT EXISTS (SELECT * FROM syscolumns WHERE id = OBJECT_ID(@Tabela) AND name = @Campo) "
        vSql &= "ALTER TABLE " & vTabela & " ADD " & vCampo & " " & IIf(vTipo = 4, "int", "money") & " NULL "

        vCmd = New SqlClient.SqlCommand(vSql, vConnect)
        vCmd.Parameters.AddWithValue("@Tabela", vTabela)
        vCmd.Parameters.AddWithValue("@Campo", vCampo)
        vCmd.ExecuteNonQuery()

        gFunAddCampo = True

    End Function

    ''' <summary>
    ''' Etapa seguinte a mSubAtualizaDB15 (100824). StMovNotaVdaEvento, criada na etapa 100737, não
    ''' tem a coluna ArqXML em que o XML do evento é gravado e lido (NorreRen modDB e modEnvia.2).
    ''' 100826: StCadPro.SeqFor, pela qual a importação da NF-e de compra conta os produtos do
    ''' fornecedor (NorreRen modImpXML).
    ''' </summary>
    Public Sub mSubAtualizaDB16()
        Dim xSql, xVer As String

        On Error GoTo 0
        On Error Resume Next

        xSql = ""
        xVer = "100825"
        If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
            xSql = gFunSQLCriaCampo("StMovNotaVdaEvento", "ArqXML", "text NULL")
            Call ExecutaSQL(xSql)

            xSql = "UPDATE SysParametro SET Valor = @Valor WHERE Parametro = 'gVersaoDB' "
            Dim vCmd As New SqlClient.SqlCommand(xSql, gdbsys)
            vCmd.Parameters.AddWithValue("@Valor", xVer)
            If Not gFlaErroAtualiza Then vCmd.ExecuteNonQuery()
        End If

        xVer = "100826"
        If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
            xSql = gFunSQLCriaCampo("StCadPro", "SeqFor", "int NULL")
            Call ExecutaSQL(xSql)

            xSql = "UPDATE SysParametro SET Valor = @Valor WHERE Parametro = 'gVersaoDB' "
            Dim vCmd As New SqlClient.SqlCommand(xSql, gdbsys)
            vCmd.Parameters.AddWithValue("@Valor", xVer)
            If Not gFlaErroAtualiza Then vCmd.ExecuteNonQuery()
        End If

    End Sub

End Module
