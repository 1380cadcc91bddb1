' Opens the application's SQL Server database and serves it through module-wide state.
' gSubAbreDatabase builds a connection string from the server, user, password and database
' globals, opens gDbSys, and loads SysParametro into the sorted gParametro cache. When the user
' sequence is 0 it also seeds base rows and grants the Operador role its permissions. The other
' helpers work on a connection passed to them or on gDbSys: readers are opened with
' gSubOpenDynaset or gSubSnapshot, columns are read with gFunMostra, statements run through
' gSubExecutaSQL or gFunExeSQL, and XML files are copied into and out of text columns. Option
' Compare Text makes every string =, <> and > in this module case-insensitive, and the parameter
' lookup relies on that.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Text
Imports System.IO

Public Module modDB
    ''' <summary>
    ''' Shared connection opened by gSubAbreDatabase. The parameter cache, the permission setup and
    ''' the mSubGravaXML* writers use it directly, and the connection string built here does not
    ''' enable multiple active result sets, so only one reader can be open on it at a time.
    ''' </summary>
    Public gDbSys As SqlConnection            'Ponteiro para a database SYS   
    Public gDbNFe As SqlConnection            'Ponteiro para a database CmNFe
    ''' <summary>
    ''' Kept after opening so the mSubCria* readers can open their own short-lived connection next
    ''' to gDbSys.
    ''' </summary>
    Public gConnectSys As String

    Public gFlaNFe As Boolean

    ''' <summary>
    ''' Set by gSubAbreDatabase: 0 for the SA login, the UserID from sp_helpuser for other logins,
    ''' and -1 when that lookup returns no row. A value of 0 bypasses every check in
    ''' gFunPegaHabilitacao.
    ''' </summary>
    Public gnSeqUsu As Integer
    Public gnNomFunc As String
    Public gnUserID As Integer
    Public gnFlaEveCli As Integer
    Public gnIdeDep As Integer

    ''' <summary>
    ''' Filled from Environment.MachineName when the database is opened.
    ''' </summary>
    Public gMachineName As String 'Nome do micro no qual esta rodando
    Public gnSeqEmp As Integer

    ''' <summary>
    ''' These four values feed the connection string in gSubAbreDatabase. A database name ending in
    ''' MDF is attached as a file rather than selected by name.
    ''' </summary>
    Public gServerName As String       'Nome do servidor
    Public gsUserId As String          'User Id no Login com SQL Server
    Public gsSenhaUsuario As String    'Senha do usuario
    Public gDtabaseName As String      'Nome da Database
    Public gDataCorrente As Date

    ''' <summary>
    ''' gSubExecutaSQL clears this at the start of each call and fills it with the error text on
    ''' failure, so read it right after the call.
    ''' </summary>
    Public gErroSQL As String

    Public gMacAddress As String

	Public gsErro As String

    ''' <summary>
    ''' One name/value pair from SysParametro. Parametro is stored upper-cased so lookups can
    ''' compare it against UCase of the requested key.
    ''' </summary>
    Public Structure tyParametro
        Dim Parametro As String          'Parametro
        Dim Valor As String          'Valor
    End Structure
    ''' <summary>
    ''' Filled by gSubCargaParametro in name order. Valid entries are 0 to UBound-1 and the last
    ''' slot is always empty; for example, three rows give UBound 3, with data in slots 0, 1 and 2.
    ''' </summary>
    Public gParametro() As tyParametro

    ''' <summary>
    ''' Per-item record for an order or note line: product and variation codes, quantities, prices
    ''' and discount, commissions, accounting codes, and tax bases, rates and values. Fields ending
    ''' in Old sit beside their current counterparts.
    ''' </summary>
    Public Structure tyMatItemVda
        Dim CodPrd As String        'Codigo do Producao
        Dim CodInt As String        'Codigo interno
        Dim CodVar As String        'Código da Variação
        Dim CodSeqInc As Integer        'Codigo de uma sequencial de inclusões digitadas iguais.
        Dim CodMovSeq As Integer        'Codigo de uma sequencial de um  movimentação de pedido de compra ou venda
        Dim CodMatSeq As Integer        'Codigo de uma sequencial de consumo de materiais. Produto pai="0" e Componentes=1,2,3
        Dim DesVar As String        'Descrição da Variação
        Dim Descricao As String        'Descrição
        Dim Descr_Det As String        'Descrição detalhada do pedido do cliente
        Dim Un As String        'Unidade de Medida
        Dim QtdDec As Integer        'Unidade de Medida
        Dim QtdePai As Decimal        'Quantidade Pai (digitada)
        Dim QtdeComp As Decimal        'Quantidade componente 
        Dim Qtde As Decimal        'Quantidade em _ Un (Quantidade total de pecas ate o momento)
        Dim QtdeAte As Decimal     'Quantidade total de pecas" no ultimo atendimento
        Dim QtdeAteAnt As Decimal     'Quantidade total de pecas" no ultimo atendimento
        Dim QtdeAnt As Decimal     'Quantidade total de pecas" antes do ultimo atendimento
        Dim QtdeVend As Decimal     'Quantidade do item que foi vendida
        Dim QtdAtual As Decimal     'Edt99
        Dim QtdeAtu As Decimal
        Dim VlrMoeda As Decimal     'Valor da compra pelo custo ou tabela
        Dim VlrMoedaMin As Decimal     'Valor da compra pelo custo ou tabela
        Dim VlrVenda As Double     'Guarda o valor da venda
        Dim VlrCompra As Decimal     'Guarda o valor da Compra ou custo
        Dim VlrTotal As Decimal    'Valor _ Qtde
        Dim PerDesc As Decimal      'Percentual de desconto
        Dim DescDescr As String      'Percentual de desconto
        Dim CodPrdOld As String      'Codigo OK
        Dim QtdeOld As Decimal
        Dim VlrVendaOld As Decimal
        Dim VlrSemDesc As Decimal      'Edt99 (preco sem desconto)
        Dim VlrMinimo As Decimal      'Edt99 (preco sem desconto)
        Dim PerNeg As Decimal      'Edt99 
        Dim DtaValidade As Object
        Dim HelpNeg As String
        Dim CodFam As String      'Codigo OK
        Dim CodTab As Integer        'Codigo da tabela preco
        Dim FatorMult As Decimal        'Fator de multiplicação
        Dim FatorMulPg As Decimal        'Fator de multiplicação
        Dim VlrTabela As Decimal        'Valor tabela

        Dim DtaEntrega As Object
        Dim AliIPI As Decimal
        Dim VlrIPI As Decimal
        Dim ClasFis As String
        Dim SitTrib As String
        Dim CodCfo As String        'Codigo do CFOP
        Dim FlaServ As Integer        'Flag de serviço
        Dim PesoLiq As Decimal        'Peso liq do material
        Dim Local As String        'Local no qual esta sendo guardado o item de estoque
        Dim DimAlt As Decimal        'Altura
        Dim DimLar As Decimal        'Largura
        Dim DimQtde As Decimal        'Quandidade de pecas

        Dim ComissVend As Decimal      'percentual de comissao vend
        Dim ComissVend1 As Decimal      'percentual de comissao vend
        Dim ComissVend2 As Decimal      'percentual de comissao vend
        Dim VlrComissVend As Decimal      'Guarda o valor da comissao
        Dim VlrComissVend1 As Decimal      'Guarda o valor da comissao
        Dim VlrComissVend2 As Decimal      'Guarda o valor da comissao


        Dim SeqCtb As Integer       'Codigo OK
        Dim CodCtb As String      'Codigo OK
        Dim DesCtb As String      'Codigo OK

        Dim SeqSub As Integer       'Codigo OK
        Dim CodSub As String      'Codigo OK
        Dim DesSub As String      'Codigo OK

        Dim SeqBdg As Integer       'Codigo OK
        Dim CodBdg As String      'Codigo OK
        Dim DesBdg As String      'Codigo OK

        Dim SeqHis As Integer       'Codigo OK
        Dim CodHis As String      'Codigo OK
        Dim DesHis As String      'Codigo OK
        Dim Hab As Integer
        Dim FlaNaoMov As Integer       'Flag para que nao considera saldo em estoque
        Dim FlaComPreco As Integer       'Flag para que nao considera saldo em estoque
        Dim FlaDel As Boolean
        Dim FlaComp As Boolean
        Dim FlaCompLock As Boolean
        Dim UserIDdesc As String
        Dim SeqReg As Integer        'Codigo de registro do StMovPedComp
        Dim FlaEdt As Boolean

        Dim SeqRegDev As Integer '(somente para baixar devolucao)

        Dim VlrDesconto As Decimal
        Dim VlrFrete As Decimal
        Dim VlrSeguro As Decimal
        Dim VlrOutro As Decimal
        Dim VlrFreteIPI As Decimal
        Dim VlrII As Decimal
        Dim AliICMS As Decimal
        Dim AliICMSItem As Decimal
        Dim AliICMSST As Decimal
        Dim AliICMSEst As Decimal
        Dim AliICMSOut As Decimal
        Dim AliICMSCreSN As Decimal
        Dim AliPIS As Decimal
        Dim AliCOFINS As Decimal
        Dim AliII As Decimal
        Dim VlrBase As Decimal
        Dim VlrICms As Decimal
        Dim FlaBasAlt As Integer
        Dim FlaNaoTot As Integer
        Dim VlrMVA As Decimal
        Dim FlaMVAPro As Boolean
        Dim VlrBaseSub As Decimal
        Dim VlrIcmsSub As Decimal
        Dim VlrBaseSubCpa As Decimal   'Base de cálculo da substituição da empresa compradora       
        Dim VlrIcmsSubCpa As Decimal   'Valor do ICMS ST que deverá ser pago pela empresa compradora
        Dim VlrIcmsCreSN As Decimal

        Dim vBCUFDest As Decimal
        Dim pFCPUFDest As Decimal
        Dim pICMSUFDest As Decimal
        Dim pICMSInter As Decimal
        Dim pICMSInterPart As Decimal
        Dim vFCPUFDest As Decimal
        Dim vICMSUFDest As Decimal
        Dim vICMSUFRemet As Decimal

        Dim vBCFCP As Decimal
        Dim pFCP As Decimal
        Dim vFCP As Decimal

        Dim vBCFCPST As Decimal
        Dim pFCPST As Decimal
        Dim vFCPST As Decimal

        Dim vBCFCPSTRet As Decimal
        Dim pFCPSTRet As Decimal
        Dim vFCPSTRet As Decimal
        Dim pST As Decimal

        Dim vBCFCPUFDest As Decimal


        Dim ImpNumAdi As String
        Dim ImpNumSeq As String
        Dim ImpDesDI As Decimal
        Dim ImpCodFab As String
        Dim vAFRMM As Decimal

        Dim VlrTotalOld As Decimal
        Dim VlrBaseOld As Decimal
        Dim VlrIcmsOld As Decimal
        Dim VlrBaseSubOld As Decimal
        Dim VlrIcmsSubOld As Decimal
        Dim VlrIPIOld As Decimal
        Dim xPed As String
        Dim nItemPed As String

        Dim IndIBPT_NAC As Decimal
        Dim IndIBPT_IMP As Decimal
        Dim IndIBPT_EST As Decimal

        Dim TotTrib As Decimal
        Dim TotTrib_EST As Decimal

        Dim FlaDesativo As Boolean

    End Structure

    Public Const gCtaLoja = "05"
    Public Const gCtaFornec = "03"


    ''' <summary>
    ''' Opens vQuery on the result of vSQL and returns True. On any exception it returns False, and
    ''' SQL errors are additionally shown through ShowErrors. The caller owns the open reader and
    ''' must Close it before another reader is opened on the same connection.
    ''' </summary>
    Public Function gSubOpenDynaset(ByVal vDbSys As SqlConnection, ByVal vSQL As String, ByRef vQuery As SqlDataReader, Optional ByVal vValores As List(Of Object) = Nothing) As Boolean
        Dim vCommand As SqlCommand = Nothing     'Cria um objeto "Command"

        ' A reader left open from an earlier call is closed first, since the same connection
        ' cannot carry a second open reader.
        If Not vQuery Is Nothing Then
            If Not vQuery.IsClosed Then
                vQuery.Close()
            End If
        End If

        ' Assumed successful; only the catch blocks turn the result False.
        gSubOpenDynaset = True
        Try
            vCommand = New SqlCommand(vSQL, vDbSys)
            ' vValores(i), when given, is the value of @pi in vSQL.
            If vValores IsNot Nothing Then vValores.ForEach(Sub(v) vCommand.Parameters.AddWithValue("@p" & vCommand.Parameters.Count, v))
            vQuery = vCommand.ExecuteReader
        Catch EExc As SqlClient.SqlException
            ShowErrors(EExc)
            gSubOpenDynaset = False
        Catch EExc As Exception
            ' Non-SQL failures, such as a closed connection, return False without any message.
            gSubOpenDynaset = False
        End Try
    End Function
    ''' <summary>
    ''' The adapter only stores vSQL and the connection. The query runs when the caller later fills
    ''' a table from it, so errors in vSQL surface at that point, not here.
    ''' </summary>
    Public Function gSubOpenDataAdapter(ByVal vDbSys As SqlConnection, ByVal vSQL As String, ByRef vQuery As SqlDataAdapter) As Boolean
        Dim vCommand As SqlCommand = Nothing     'Cria um objeto "Command"

        Try
            vQuery = New SqlDataAdapter(vSQL, vDbSys)
        Catch EExc As SqlClient.SqlException
            ShowErrors(EExc)
            gSubOpenDataAdapter = False
            Exit Function
        Catch EExc As Exception
            gSubOpenDataAdapter = False
            Exit Function
        Finally
            gSubOpenDataAdapter = True
        End Try

    End Function
    ''' <summary>
    ''' Same as gSubOpenDynaset but without parameter values: it closes a previous reader, opens a
    ''' new one and reports SQL errors through ShowErrors.
    ''' </summary>
    Public Function gSubSnapshot(ByVal vDbSys As SqlConnection, ByVal vSQL As String, ByRef vQuery As SqlDataReader) As Boolean
        Dim vCommand As SqlCommand = Nothing     'Cria um objeto "Command"

        If Not vQuery Is Nothing Then
            If Not vQuery.IsClosed Then
                vQuery.Close()
            End If
        End If

        gSubSnapshot = True
        Try
            vCommand = New SqlCommand(vSQL, vDbSys)
            vQuery = vCommand.ExecuteReader
        Catch EExc As SqlClient.SqlException
            ShowErrors(EExc)
            gSubSnapshot = False
            Exit Function
        Catch EExc As Exception
            gSubSnapshot = False
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Reports a SqlException to the user. Any inner exception is shown first, then each SqlError
    ''' in its own message box.
    ''' </summary>
    Public Sub ShowErrors(ByVal e As SqlException)
        Dim myError As SqlError
        Dim myErrorCollection As SqlErrorCollection = e.Errors
        Dim messages As StringBuilder = New StringBuilder()
        Dim innerException As Exception

        'Catch a possible System.Exception thrown as InnerException
        'on the SqlException itself
        innerException = e.InnerException

        ' The inner exception is shown in full through ToString, including its stack trace.
        If Not (innerException Is Nothing) Then
            MessageBox.Show("Inner Exception: " + _
            innerException.ToString(), "Northwind")
        End If

        ' A single exception can carry several server errors, for example a batch that fails on
        ' more than one statement, so the loop shows them one at a time.
        For Each myError In myErrorCollection
            messages.Append(ControlChars.Cr & " Message   : " & myError.Message)
            messages.Append(ControlChars.Cr & " Source    : " & myError.Source)

            MessageBox.Show(messages.ToString(), "Northwind")

            ' Clearing the builder makes each box show only the current error instead of
            ' accumulating earlier ones.
            messages.Remove(0, messages.Length)
        Next

    End Sub
    ''' <summary>
    ''' Reads column vCampo of the current row by name. A database NULL yields vDefault, text values
    ''' are right-trimmed, and anything else is returned as stored. For example, a char(10) holding
    ''' "ABC" padded with seven spaces comes back as "ABC". Asking for a column not in the result
    ''' raises IndexOutOfRangeException from GetOrdinal.
    ''' </summary>
    Public Function gFunMostra(ByVal vQuery As SqlDataReader, ByVal vCampo As Object, Optional ByVal vDefault As Object = "") As Object

        If vQuery.IsDBNull(vQuery.GetOrdinal(vCampo)) Then
            gFunMostra = vDefault
            Exit Function
        End If

        If VarType(vQuery.GetValue(vQuery.GetOrdinal(vCampo))) = vbChar Or VarType(vQuery.GetValue(vQuery.GetOrdinal(vCampo))) = vbString Then
            gFunMostra = RTrim(vQuery.GetValue(vQuery.GetOrdinal(vCampo)))
        Else
            gFunMostra = vQuery.GetValue(vQuery.GetOrdinal(vCampo))
        End If

    End Function

    ''' <summary>
    ''' Builds the connection string, opens gDbSys, and returns False if opening fails. On success
    ''' it records the database name and server locally, resolves gnSeqUsu, loads the parameter
    ''' cache and, for sequence 0 only, runs the seeding and grant setup. The parameter cache must
    ''' be loaded here before any gFunPegaParametro call.
    ''' </summary>
    Public Function gSubAbreDatabase() As Boolean
        Dim CmdSql As String
        Dim vRetCod As Integer

        '-----------------------------------------------------------------------
        '    Abertura da Database
        '-----------------------------------------------------------------------
        Dim Dir As String = System.Environment.CurrentDirectory
        Dim vQuery As SqlDataReader = Nothing

        ' A name such as "Base.mdf" (any case) uses AttachDbFilename so the file is attached; any
        ' other name is used as the database name on the server.
        If UCase(Right(gDtabaseName, 3)) = "MDF" Then
            gConnectSys = "Server=" & _
            gServerName & ";User ID=" & _
            gsUserId & ";Password=" & _
            gsSenhaUsuario & ";AttachDbFilename=" & gDtabaseName & ""
        Else
            gConnectSys = "server=" & _
                gServerName & ";User ID=" & _
                gsUserId & ";Password=" & _
                gsSenhaUsuario & ";database=" & gDtabaseName & ""
        End If

        ' Set before connecting so that only the catch blocks can report failure; the steps after
        ' a successful open do not change the result.
        gSubAbreDatabase = True

        Try
            ' Replaces any previous gDbSys object with a new connection.
            gDbSys = New SqlClient.SqlConnection(gConnectSys)
            gDbSys.Open()

        Catch EExc As SqlClient.SqlException
            ShowErrors(EExc)
            gSubAbreDatabase = False
            Exit Function
        Catch EExc As Exception
            MsgBox(EExc.Message.ToString)
            gSubAbreDatabase = False
            Exit Function
        End Try

        ' SaveSetting stores the name in the registry under application PCPMagic, with the current
        ' directory as the section, so each working directory keeps its own database name.
        If gDtabaseName <> "" Then
            SaveSetting("PCPMagic", Dir, "Database", gDtabaseName)
        End If

        ' Writes the server name to PCPMagic.ini in the current directory under section Database,
        ' key Server.
        vRetCod = WritePrivateProfileString("Database", "Server", gServerName, Dir & "\PCPMagic.ini")

        ' Trim and UCase make " sa " and "Sa" match too; such a login gets sequence 0 without
        ' querying the server.
        If Trim(UCase(gsUserId)) = "SA" Then
            gnSeqUsu = 0
        Else
            ' sp_helpuser returns one row per database user; its UserID column becomes gnSeqUsu.
            ' Quotes in the login are doubled by gFunTrataAspa so the literal stays closed.
            CmdSql = "sp_helpuser '" & gFunTrataAspa(gsUserId) & "'"
            ' Remains -1 when the procedure fails or returns no row. Such a user then gets 0
            ' (denied) from gFunPegaHabilitacao for every activity that has no matching
            ' habilitation rows.
            gnSeqUsu = -1
            If gSubOpenDynaset(gDbSys, CmdSql, vQuery) Then
                If vQuery.Read Then
                    gnSeqUsu = vQuery.Item("UserID")
                End If
                vQuery.Close()
            End If
        End If

        gMachineName = System.Environment.MachineName
	
        ' Loads the cache after the connection is open, because gSubCargaParametro reads through
        ' gDbSys.
        Call gSubCargaParametro()


        ' Only sequence 0 runs the default-row seeding and the Operador grants.
        If gnSeqUsu = 0 Then
            Call gSubTrataVersao()
        End If

    End Function

    ''' <summary>
    ''' Inserts a default economic group ('0001') and a default company ('0001', group 1), each only
    ''' when its table is empty, so repeated calls add nothing. It then refreshes the Operador
    ''' role's permissions.
    ''' </summary>
    Public Sub gSubTrataVersao()
        Dim SqlTxt As String
        Dim vInc As String
        vInc = Chr(13) + Chr(10)
        SqlTxt = ""
        SqlTxt = SqlTxt + "IF NOT EXISTS(SELECT * FROM SysGrupoEconomico) " + vInc
        SqlTxt = SqlTxt + "   INSERT INTO SysGrupoEconomico "
        SqlTxt = SqlTxt + "      (CodGrp, NomGrp) "
        SqlTxt = SqlTxt + "   VALUES "
        SqlTxt = SqlTxt + "      ('0001', 'Grupo Economico') "

        gSubExecutaSQL(gDbSys, SqlTxt)

        SqlTxt = ""
        SqlTxt = SqlTxt + "IF NOT EXISTS(SELECT * FROM SysEmpresa) " + vInc
        SqlTxt = SqlTxt + "   INSERT INTO SysEmpresa "
        SqlTxt = SqlTxt + "      (CodEmp, SeqGrp, NomEmp) "
        SqlTxt = SqlTxt + "   VALUES "
        SqlTxt = SqlTxt + "      ('0001', 1, 'Empresa') "

        gSubExecutaSQL(gDbSys, SqlTxt)


        ' Runs after the seed rows so the grant pass covers the tables as they stand at this
        ' point.
        Call mSubVerificaHabilitacao()

    End Sub

    ''' <summary>
    ''' Makes sure the Operador role exists, then builds one GRANT statement per table, view and
    ''' procedure returned by three catalog queries. The statements are collected in SqlTxt2,
    ''' separated by CRLF, and sent as a single batch at the end.
    ''' </summary>
    Public Sub mSubVerificaHabilitacao()
        Dim SqlTxt As String
        Dim SqlTxt2 As String
        Dim vQuery As SqlDataReader = Nothing
        Dim vInc As String
        vInc = Chr(13) + Chr(10)

        SqlTxt2 = ""

        SqlTxt = ""
        SqlTxt = SqlTxt + "SELECT "
        SqlTxt = SqlTxt + "   * "
        SqlTxt = SqlTxt + "FROM  "
        SqlTxt = SqlTxt + "   SysUsers "
        SqlTxt = SqlTxt + "WHERE "
        ' A row here means the role already exists; only when there are no rows is sp_addrole
        ' prepared.
        SqlTxt = SqlTxt + "   issqlrole = 1 AND "
        SqlTxt = SqlTxt + "   name      = 'Operador' "

        If gSubOpenDynaset(gDbSys, SqlTxt, vQuery) Then
            If Not vQuery.HasRows Then
                SqlTxt2 = "sp_addrole @rolename = 'Operador' "
            End If
        End If
        vQuery.Close()

        If SqlTxt2 <> "" Then
            ' vFlaErro False keeps SQL errors from this call out of message boxes and out of
            ' gErroSQL.
            gSubExecutaSQL(gDbSys, SqlTxt2, False)
        End If

        '----------------------------------------------------
        '   TABELAS
        '----------------------------------------------------
        SqlTxt = ""
        ' Lists user tables (xtype 'U') that either have no permission row or have a row with
        ' nonzero actmod, in name order.
        SqlTxt = SqlTxt + "SELECT "
        SqlTxt = SqlTxt + "   SysObjects.name   "
        SqlTxt = SqlTxt + "FROM  "
        SqlTxt = SqlTxt + "   SysObjects  "
        SqlTxt = SqlTxt + "   LEFT JOIN Syspermissions  "
        SqlTxt = SqlTxt + "     ON Syspermissions.id = SysObjects.id  "
        SqlTxt = SqlTxt + "   LEFT JOIN sysusers "
        SqlTxt = SqlTxt + "     ON sysusers.uid = Syspermissions.grantee AND  "
        SqlTxt = SqlTxt + "        sysusers.name = 'Operador'  "
        SqlTxt = SqlTxt + "WHERE  "
        SqlTxt = SqlTxt + "   SysObjects.xtype = 'U' AND "
        SqlTxt = SqlTxt + "   ( "
        SqlTxt = SqlTxt + "      Syspermissions.actmod is null or  "
        SqlTxt = SqlTxt + "      Syspermissions.actmod <> 0  "
        SqlTxt = SqlTxt + "   )     "
        SqlTxt = SqlTxt + "ORDER BY "
        SqlTxt = SqlTxt + "   SysObjects.name "

        If gSubOpenDynaset(gDbSys, SqlTxt, vQuery) Then
            Do While vQuery.Read
                ' Rows with an empty name are skipped so no GRANT is built without an object.
                If gFunMostra(vQuery, "name", "") <> "" Then
                    ' Tables receive full read and write rights.
                    SqlTxt2 = SqlTxt2 + "GRANT SELECT, INSERT, UPDATE, DELETE ON " + gFunMostra(vQuery, "name", "") + " TO Operador " + vInc
                End If
            Loop
        End If
        vQuery.Close()

        '----------------------------------------------------
        '   VIEWS
        '----------------------------------------------------
        SqlTxt = ""
        ' Same query for views (xtype 'V'); these receive SELECT only.
        SqlTxt = SqlTxt + "SELECT "
        SqlTxt = SqlTxt + "   SysObjects.name   "
        SqlTxt = SqlTxt + "FROM  "
        SqlTxt = SqlTxt + "   SysObjects  "
        SqlTxt = SqlTxt + "   LEFT JOIN Syspermissions  "
        SqlTxt = SqlTxt + "     ON Syspermissions.id = SysObjects.id  "
        SqlTxt = SqlTxt + "   LEFT JOIN sysusers "
        SqlTxt = SqlTxt + "     ON sysusers.uid = Syspermissions.grantee AND  "
        SqlTxt = SqlTxt + "        sysusers.name = 'Operador'  "
        SqlTxt = SqlTxt + "WHERE  "
        SqlTxt = SqlTxt + "   SysObjects.xtype = 'V' AND "
        SqlTxt = SqlTxt + "   ( "
        SqlTxt = SqlTxt + "      Syspermissions.actmod is null or  "
        SqlTxt = SqlTxt + "      Syspermissions.actmod <> 0  "
        SqlTxt = SqlTxt + "   )     "
        SqlTxt = SqlTxt + "ORDER BY "
        SqlTxt = SqlTxt + "   SysObjects.name "

        If gSubOpenDynaset(gDbSys, SqlTxt, vQuery) Then
            Do While vQuery.Read
                If gFunMostra(vQuery, "name", "") <> "" Then
                    SqlTxt2 = SqlTxt2 + "GRANT SELECT ON " + gFunMostra(vQuery, "name", "") + " TO Operador " + vInc
                End If
            Loop
        End If

        vQuery.Close()

        '----------------------------------------------------
        '   STORED PROCEDURES
        '----------------------------------------------------
        SqlTxt = ""
        ' Same query for stored procedures (xtype 'P') limited to base_schema_ver = 0; these
        ' receive EXECUTE.
        SqlTxt = SqlTxt + "select "
        SqlTxt = SqlTxt + "   SysObjects.name    "
        SqlTxt = SqlTxt + "from  "
        SqlTxt = SqlTxt + "   SysObjects  "
        SqlTxt = SqlTxt + "   LEFT JOIN Syspermissions  "
        SqlTxt = SqlTxt + "     ON Syspermissions.id = SysObjects.id  "
        SqlTxt = SqlTxt + "   LEFT JOIN sysusers "
        SqlTxt = SqlTxt + "     ON sysusers.uid = Syspermissions.grantee AND  "
        SqlTxt = SqlTxt + "        sysusers.name = 'Operador'  "
        SqlTxt = SqlTxt + "WHERE  "
        SqlTxt = SqlTxt + "   SysObjects.xtype = 'P' AND  "
        SqlTxt = SqlTxt + "   SysObjects.base_schema_ver = 0 AND  "
        SqlTxt = SqlTxt + "   ( "
        SqlTxt = SqlTxt + "      Syspermissions.actmod is null or  "
        SqlTxt = SqlTxt + "      Syspermissions.actmod <> 0  "
        SqlTxt = SqlTxt + "   )     "
        SqlTxt = SqlTxt + "order by  "
        SqlTxt = SqlTxt + "   SysObjects.name     "

        If gSubOpenDynaset(gDbSys, SqlTxt, vQuery) Then
            Do While vQuery.Read
                If gFunMostra(vQuery, "name", "") <> "" Then
                    SqlTxt2 = SqlTxt2 + "GRANT EXECUTE ON " + gFunMostra(vQuery, "name", "") + " TO Operador " + vInc
                End If
            Loop
        End If
        vQuery.Close()

        ' All collected GRANT lines run as one batch with error messages suppressed, so one
        ' failing line is not reported to the user.
        If Trim(SqlTxt2) <> "" Then
            gSubExecutaSQL(gDbSys, SqlTxt2, False)
        End If

    End Sub


    ''' <summary>
    ''' Returns the cached value for vPalavra, or vDefault when it is not cached. When the key is
    ''' missing, it adds the key to SysParametro with vDefault as its value, but the cache is not
    ''' reloaded.
    ''' </summary>
    Public Function gFunPegaParametro(ByVal vPalavra As String, ByVal vDefault As String) As String

        Dim vPosi As Integer
        Dim x As Integer
        Dim vInsert As String

        vPosi = -1
        ' The bound stops before the empty last slot left by gSubCargaParametro.
        For x = 0 To UBound(gParametro) - 1
            If gParametro(x).Parametro = UCase(vPalavra) Then
                vPosi = x
                Exit For
            Else
                ' Because the cache is in name order, the search stops as soon as an entry sorts
                ' after the key. For example, with cache ALIQ, DIR, PORTA and key "Cor": ALIQ <
                ' COR, then DIR > COR, so the search stops and reports not found.
                If gParametro(x).Parametro > UCase(vPalavra) Then
                    vPosi = -1
                    Exit For
                End If
            End If
        Next

        If vPosi >= 0 Then
            ' Exit For leaves x at the matching index, so x equals vPosi here.
            gFunPegaParametro = gParametro(x).Valor
        Else
            ' IF NOT EXISTS keeps repeated lookups of the same missing key from inserting
            ' duplicate rows, since the cache still lacks it on later calls. The third column is
            ' inserted as an empty string.
            vInsert = "IF NOT EXISTS (SELECT * FROM SysParametro WHERE Parametro = '" & _
                gFunTrataAspa(Trim(vPalavra)) & "') " & _
                "INSERT INTO SysParametro " & _
                "VALUES ('" & gFunTrataAspa(Trim(vPalavra)) & "','" & _
                gFunTrataAspa(Trim(vDefault)) & "','')"
            gSubExecutaSQL(gDbSys, vInsert, True)
            gFunPegaParametro = vDefault
        End If

    End Function


    ''' <summary>
    ''' Runs vSQL without returning rows; True on success. On an SQL error the statement is left on
    ''' the clipboard, and only when vFlaErro is True is the message shown and stored in gErroSQL.
    ''' Other exceptions are always shown and stored.
    ''' </summary>
    Public Function gSubExecutaSQL(ByVal vDbSys As SqlConnection, ByVal vSQL As String, Optional ByVal vFlaErro As Boolean = True) As Boolean
        Dim vCommand As SqlCommand = Nothing     'Cria um objeto "Command"

        ' Cleared so a failure from an earlier call cannot be mistaken for one from this call.
        gErroSQL = ""

        gSubExecutaSQL = True

        Try
            vCommand = New SqlClient.SqlCommand(vSQL, vDbSys)
            vCommand.ExecuteNonQuery()
            vCommand.Dispose()
            vCommand = Nothing
        Catch EExc As SqlClient.SqlException
            ' Every failing statement is copied to the clipboard, whether or not vFlaErro asks for
            ' a message.
            Clipboard.SetText(vSQL)
            If vFlaErro = True Then
                gErroSQL = EExc.Message
                MsgBox(EExc.Message)
            End If
            vCommand.Dispose()
            vCommand = Nothing
            gSubExecutaSQL = False
        Catch EExc As Exception
            ' Unlike the SQL-error branch, this branch ignores vFlaErro and always records and
            ' shows the message.
            Clipboard.SetText(vSQL)
            gErroSQL = EExc.Message
            MsgBox(EExc.Message)
            vCommand.Dispose()
            vCommand = Nothing
            gSubExecutaSQL = False
        End Try

    End Function
    ''' <summary>
    ''' Returns -1 (True in Visual Basic) when the current user holds habilitation rows for activity
    ''' code vAtiv, otherwise 0. With vEmp nonzero, rows for that company and rows with SeqEmp 0
    ''' both count; for example, vEmp 3 accepts SeqEmp 3 or 0.
    ''' </summary>
    Public Function gFunPegaHabilitacao(ByVal vAtiv As String, Optional ByVal vEmp As Long = 0) As Integer
        Dim vQuery As SqlDataReader = Nothing
        Dim vSql As String

        ' Any runtime error skips to the next statement instead of raising.
        On Error Resume Next

        ' Sequence 0 is allowed everything without querying.
        If gnSeqUsu = 0 Then
            gFunPegaHabilitacao = -1
            Exit Function
        End If

        ' With no company given, habilitation rows for any company count.
        If vEmp = 0 Then
            vSql = ""
            vSql = vSql & "SELECT Count(*) as Valor "
            vSql = vSql & "FROM SegAtividade "
            vSql = vSql & "     RIGHT JOIN SegHabilitacao"
            vSql = vSql & "       ON SegAtividade.SeqReg = SegHabilitacao.SeqSer AND "
            vSql = vSql & "          SegHabilitacao.SeqUsu = " & Trim(gnSeqUsu) & "  "
            vSql = vSql & "WHERE SegAtividade.CodAtv = '" & gFunTrataAspa(vAtiv) & "' "
        Else
            vSql = ""
            vSql = vSql & "SELECT Count(*) as Valor "
            vSql = vSql & "FROM SegAtividade "
            vSql = vSql & "     RIGHT JOIN SegHabilitacao"
            vSql = vSql & "       ON SegAtividade.SeqReg = SegHabilitacao.SeqSer AND "
            vSql = vSql & "          SegHabilitacao.SeqUsu = " & Trim(gnSeqUsu) & " AND "
            vSql = vSql & "          ( SegHabilitacao.SeqEmp = " & Trim(vEmp) & " OR SegHabilitacao.SeqEmp = 0 ) "
            vSql = vSql & "WHERE SegAtividade.CodAtv = '" & gFunTrataAspa(vAtiv) & "' "
        End If

        If gSubOpenDynaset(gDbSys, vSql, vQuery) Then
            If vQuery.Read Then
                ' A count of 1 or more means at least one matching habilitation row, which grants
                ' access.
                If gFunMostra(vQuery, "Valor", 0) <> 0 Then
                    gFunPegaHabilitacao = -1
                Else
                    gFunPegaHabilitacao = 0
                End If
            Else
                gFunPegaHabilitacao = 0
            End If
            vQuery.Close()
        Else
            gFunPegaHabilitacao = 0
        End If

    End Function
    ''' <summary>
    ''' Rebuilds gParametro from SysParametro in name order. That order is what lets
    ''' gFunPegaParametro stop its search early.
    ''' </summary>
    Public Sub gSubCargaParametro()
        Dim SqlTxt As String
        Dim vQuery As SqlDataReader = Nothing

        ' Starts with one empty slot, which stays at the end as the array grows.
        ReDim gParametro(0)

        SqlTxt = "SELECT * FROM Sysparametro ORDER BY Parametro"

        If gSubOpenDynaset(gDbSys, SqlTxt, vQuery) Then
            Do While vQuery.Read
                ' The array grows by one per row, and the new row is written one below the new
                ' top, so the last slot stays empty. After two rows, UBound is 2 with data in
                ' slots 0 and 1.
                ReDim Preserve gParametro(UBound(gParametro) + 1)

                ' Names are upper-cased to match the UCase key used in lookups.
                gParametro(UBound(gParametro) - 1).Parametro = UCase(gFunMostra(vQuery, "Parametro", ""))
                gParametro(UBound(gParametro) - 1).Valor = gFunMostra(vQuery, "Valor", "")
            Loop
            vQuery.Close()
        End If
    End Sub

    ''' <summary>
    ''' Turns text of the form "A = 1;" &amp; NUL &amp; "B = 'x'" into SQL fragments. With vUpdate 0
    ''' the result is "( A, B ) VALUES ( 1, 'x' ) "; otherwise it is "A = 1 ,B = 'x'". Values are
    ''' copied verbatim, so text values must already carry their quotes.
    ''' </summary>
    Public Function gFunInsertUpdate2(ByVal vsTexto As String, ByVal vUpdate As Integer) As String
        Dim vsAux1 As String
        Dim vsAux As String
        Dim Nome(0) As String
        Dim Content(0) As String
        Dim x As Integer
        Dim vSql As String
        Dim vCmpNome As String
        Dim vCmpContent As String

        vSql = ""

        ' FLAG PARA INDICAR SE EH UPDATE OU INSERT

        vsAux = vsTexto
        'extraindo os Nomes e conteudo da vsTexto
        Do While InStr(vsAux, ";" & vbNullChar) > 0
            ' Slot 0 of both arrays is never filled; pairs start at index 1.
            ReDim Preserve Nome(UBound(Nome) + 1)
            ReDim Preserve Content(UBound(Content) + 1)
            ' Cuts off the text before the next separator, which is a semicolon followed by a NUL
            ' character, and keeps the rest for the next pass.
            vsAux1 = Mid$(vsAux, 1, InStr(vsAux, ";" & vbNullChar) - 1)
            vsAux = Mid$(vsAux, InStr(vsAux, ";" & vbNullChar) + 2)
            ' Splits the pair at its first "=", so a value containing "=" keeps everything after
            ' the first one. Both sides are trimmed.
            Nome(UBound(Nome)) = Trim(Mid$(vsAux1, 1, InStr(vsAux1, "=") - 1))
            Content(UBound(Nome)) = Trim(Mid$(vsAux1, InStr(vsAux1, "=") + 1))
        Loop

        If Trim(vsAux) <> "" Then
            ReDim Preserve Nome(UBound(Nome) + 1)
            ReDim Preserve Content(UBound(Content) + 1)
            ' Text after the last separator is taken as a final pair, and this pair is not
            ' trimmed.
            Nome(UBound(Nome)) = Mid$(vsAux, 1, InStr(vsAux, "=") - 1)
            Content(UBound(Nome)) = Mid$(vsAux, InStr(vsAux, "=") + 1)

        End If
        If vUpdate = 0 Then
            vSql = "( "
            For x = 1 To UBound(Nome)
                vSql = vSql & Nome(x) & ", "
            Next x

            vSql = Mid$(vSql, 1, Len(vSql) - 2) & " ) VALUES ( "

            For x = 1 To UBound(Nome)
                vSql = vSql & Content(x) & ", "
            Next x
            vSql = Mid$(vSql, 1, Len(vSql) - 2) & " ) "

        Else
            For x = 1 To UBound(Nome)
                vSql = vSql & Nome(x) & " = " & Content(x) & " ,"
            Next x
            ' Removes the trailing " ,", so "A = 1 ,B = 2 ," becomes "A = 1 ,B = 2".
            vSql = Mid$(vSql, 1, Len(vSql) - 2)
        End If

        gFunInsertUpdate2 = vSql

    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside an SQL string literal. For example,
    ''' "O'Hara" becomes "O''Hara", and text without quotes is returned unchanged.
    ''' </summary>
    Public Function gFunTrataAspa(ByVal vPalavra As String) As String
        Dim saux As String
        Dim saux_aux As String
        Dim contador As Long

        saux = "" : saux_aux = vPalavra : contador = 1
        While InStr(saux_aux, "'") > 0
            contador = InStr(saux_aux, "'")
            ' Copies everything up to and including the quote, appends a second quote, then
            ' continues after the original quote.
            saux = saux & Mid(saux_aux, 1, contador) & "'"
            saux_aux = Mid(saux_aux, contador + 1)
            contador = contador + 2
        End While
        saux = saux + saux_aux
        gFunTrataAspa = saux
    End Function

    Public Sub mSubGravaLog(ByVal vLog As String)

        Exit Sub

    End Sub
    ''' <summary>
    ''' Returns the first non-empty physical address in the order GetAllNetworkInterfaces lists the
    ''' adapters, as hex digits without separators, such as "00155D01AB02". Interfaces without a
    ''' hardware address, such as loopback, give an empty string and are skipped. Returns "" when
    ''' none is found or on error.
    ''' </summary>
    Public Function gFunGetmacAdress() As String

        Try

            Dim nic As System.Net.NetworkInformation.NetworkInterface = Nothing
            Dim Id As String = ""
            For Each nic In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
                Id = nic.GetPhysicalAddress.ToString
                If Id <> "" Then
                    Return (Id)
                End If
            Next

            gFunGetmacAdress = ""

            nic = Nothing

        Catch ex As Exception
            gFunGetmacAdress = ""
            MsgBox(ex.ToString)
        End Try

    End Function
    ''' <summary>
    ''' Reads the whole file at vNomArq and stores it in ArqNFeAut of StMovNotaVdaNFe for vSeqReg. A
    ''' row is inserted when none exists and updated otherwise. There is no Try, so file or SQL
    ''' errors reach the caller.
    ''' </summary>
    Public Sub mSubGravaXMLAut(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim SqlText As String
        Dim vConteudo As String

        Dim Str As StreamReader = File.OpenText(vNomArq)

        vConteudo = Str.ReadToEnd
        Str.Close()

        Dim SmtGrava As SqlClient.SqlCommand

        SmtGrava = New SqlClient.SqlCommand

        SqlText = ""
        SqlText = SqlText & "IF NOT EXISTS (SELECT * FROM StMovNotaVdaNFe WHERE SeqReg = " & Trim(vSeqReg) & ") "
        SqlText = SqlText & "   INSERT INTO StMovNotaVdaNFe (SeqReg, ArqNFeAut) VALUES (" & Trim(vSeqReg) & ", @arqNfe) "
        SqlText = SqlText & "ELSE "
        SqlText = SqlText & "   UPDATE StMovNotaVdaNFe SET ArqNFeAut = @arqNfe "
        SqlText = SqlText & "   WHERE SeqReg = " & Trim(vSeqReg) & " "


        SmtGrava.CommandText = SqlText

        ' The file content travels as a Text parameter, so quotes in the XML need no doubling and
        ' the content is not built into the SQL text.
        SmtGrava.Parameters.Add("@arqNfe", SqlDbType.Text)
        SmtGrava.Parameters("@arqNfe").Value = vConteudo
        SmtGrava.Connection = gDbSys

        SmtGrava.ExecuteNonQuery()

        SmtGrava = Nothing
        vConteudo = Nothing
        Str = Nothing


    End Sub
    ''' <summary>
    ''' Same as mSubGravaXMLAut but inserts or updates ArqNFCeAut in StMovPedVdaNFCe.
    ''' </summary>
    Public Sub mSubGravaXMLNFCeAut(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim SqlText As String
        Dim vConteudo As String

        Dim Str As StreamReader = File.OpenText(vNomArq)

        vConteudo = Str.ReadToEnd
        Str.Close()

        Dim SmtGrava As SqlClient.SqlCommand

        SmtGrava = New SqlClient.SqlCommand

        SqlText = ""
        SqlText = SqlText & "IF NOT EXISTS (SELECT * FROM StMovPedVdaNFCe WHERE SeqReg = " & Trim(vSeqReg) & ") "
        SqlText = SqlText & "   INSERT INTO StMovPedVdaNFCe (SeqReg, ArqNFCeAut) VALUES (" & Trim(vSeqReg) & ", @arqNfe) "
        SqlText = SqlText & "ELSE "
        SqlText = SqlText & "   UPDATE StMovPedVdaNFCe SET ArqNFCeAut = @arqNfe "
        SqlText = SqlText & "   WHERE SeqReg = " & Trim(vSeqReg) & " "


        SmtGrava.CommandText = SqlText

        SmtGrava.Parameters.Add("@arqNfe", SqlDbType.Text)
        SmtGrava.Parameters("@arqNfe").Value = vConteudo
        SmtGrava.Connection = gDbSys

        SmtGrava.ExecuteNonQuery()

        SmtGrava = Nothing
        vConteudo = Nothing
        Str = Nothing


    End Sub
    ''' <summary>
    ''' Stores the file in ArqXML of the StMovPedVenda_Evento rows for order vSeqReg whose
    ''' descEvento is 'Cancelamento'. Rows are only updated, never inserted, so nothing is stored
    ''' when no event row exists.
    ''' </summary>
    Public Sub mSubGravaXMLCancNFCe(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim SqlText As String
        Dim vConteudo As String

        Dim Str As StreamReader = File.OpenText(vNomArq)

        vConteudo = Str.ReadToEnd
        Str.Close()

        Dim SmtGrava As SqlClient.SqlCommand

        SmtGrava = New SqlClient.SqlCommand

        SqlText = ""
        SqlText = SqlText & "IF EXISTS (SELECT * FROM StMovPedVenda_Evento WHERE SeqRegPed = " & Trim(vSeqReg) & ") "
        SqlText = SqlText & "   UPDATE StMovPedVenda_Evento SET ArqXML = @arqNfe "
        SqlText = SqlText & "   WHERE SeqRegPed = " & Trim(vSeqReg) & " AND descEvento = 'Cancelamento' "


        SmtGrava.CommandText = SqlText

        SmtGrava.Parameters.Add("@arqNfe", SqlDbType.Text)
        SmtGrava.Parameters("@arqNfe").Value = vConteudo
        SmtGrava.Connection = gDbSys

        SmtGrava.ExecuteNonQuery()

        SmtGrava = Nothing
        vConteudo = Nothing
        Str = Nothing


    End Sub
    ''' <summary>
    ''' Updates ArqXML on every StMovNotaVdaEvento row with this SeqReg. No row is inserted when
    ''' none exists.
    ''' </summary>
    Public Sub mSubGravaXMLNFEvento(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim SqlText As String
        Dim vConteudo As String

        Dim Str As StreamReader = File.OpenText(vNomArq)

        vConteudo = Str.ReadToEnd
        Str.Close()

        Dim SmtGrava As SqlClient.SqlCommand

        SmtGrava = New SqlClient.SqlCommand

        SqlText = ""
        SqlText = SqlText & "IF EXISTS (SELECT * FROM StMovNotaVdaEvento WHERE SeqReg = " & Trim(vSeqReg) & ") "
        SqlText = SqlText & "   UPDATE StMovNotaVdaEvento SET ArqXML = @arqNfe "
        SqlText = SqlText & "   WHERE SeqReg = " & Trim(vSeqReg) & " "


        SmtGrava.CommandText = SqlText

        SmtGrava.Parameters.Add("@arqNfe", SqlDbType.Text)
        SmtGrava.Parameters("@arqNfe").Value = vConteudo
        SmtGrava.Connection = gDbSys

        SmtGrava.ExecuteNonQuery()

        SmtGrava = Nothing
        vConteudo = Nothing
        Str = Nothing


    End Sub
    '-----------------------------------
    Public Sub mSubGravaXMLNFEventoCpa(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        ' Same as mSubGravaXMLNFEvento but for the StMovNotaCpaEvento table.
        Dim SqlText As String
        Dim vConteudo As String

        Dim Str As StreamReader = File.OpenText(vNomArq)

        vConteudo = Str.ReadToEnd
        Str.Close()

        Dim SmtGrava As SqlClient.SqlCommand

        SmtGrava = New SqlClient.SqlCommand

        SqlText = ""
        SqlText = SqlText & "IF EXISTS (SELECT * FROM StMovNotaCpaEvento WHERE SeqReg = " & Trim(vSeqReg) & ") "
        SqlText = SqlText & "   UPDATE StMovNotaCpaEvento SET ArqXML = @arqNfe "
        SqlText = SqlText & "   WHERE SeqReg = " & Trim(vSeqReg) & " "


        SmtGrava.CommandText = SqlText

        SmtGrava.Parameters.Add("@arqNfe", SqlDbType.Text)
        SmtGrava.Parameters("@arqNfe").Value = vConteudo
        SmtGrava.Connection = gDbSys

        SmtGrava.ExecuteNonQuery()

        SmtGrava = Nothing
        vConteudo = Nothing
        Str = Nothing


    End Sub
    ''' <summary>
    ''' Stores the file in ArqNFeCan of StMovNotaVdaNFe, inserting the row when it does not exist
    ''' yet.
    ''' </summary>
    Public Sub mSubGravaXMLCan(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim SqlText As String
        Dim vConteudo As String

        Dim Str As StreamReader = File.OpenText(vNomArq)

        vConteudo = Str.ReadToEnd
        Str.Close()

        Dim SmtGrava As SqlClient.SqlCommand

        SmtGrava = New SqlClient.SqlCommand

        SqlText = ""
        SqlText = SqlText & "IF NOT EXISTS (SELECT * FROM StMovNotaVdaNFe WHERE SeqReg = " & Trim(vSeqReg) & ") "
        SqlText = SqlText & "   INSERT INTO StMovNotaVdaNFe (SeqReg, ArqNFeCan) VALUES (" & Trim(vSeqReg) & ", @arqNfe) "
        SqlText = SqlText & "ELSE "
        SqlText = SqlText & "   UPDATE StMovNotaVdaNFe SET ArqNFeCan = @arqNfe "
        SqlText = SqlText & "   WHERE SeqReg = " & Trim(vSeqReg) & " "


        SmtGrava.CommandText = SqlText

        SmtGrava.Parameters.Add("@arqNfe", SqlDbType.Text)
        SmtGrava.Parameters("@arqNfe").Value = vConteudo
        SmtGrava.Connection = gDbSys

        SmtGrava.ExecuteNonQuery()

        SmtGrava = Nothing
        vConteudo = Nothing
        Str = Nothing


    End Sub
    ''' <summary>
    ''' Writes the ArqNFeAut text of note vSeqReg out to vNomArq. An existing file is left
    ''' untouched, and no file is created when there is no row or the column is NULL.
    ''' </summary>
    Public Sub mSubCriaXMLAut(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim vConnect As SqlConnection = New SqlConnection
        Dim SqlText As String

        Dim SmtGrava As SqlClient.SqlCommand
        Dim vBuffer As String
        Dim obj As Object


        ' Dir returns the file name when the file exists, so an existing file is never
        ' overwritten.
        If Dir(vNomArq) <> "" Then
            Exit Sub
        End If


        Try
            ' A separate connection opened from gConnectSys avoids clashing with a reader left
            ' open on gDbSys.
            vConnect = New SqlConnection(gConnectSys)

            vConnect.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        SmtGrava = New SqlClient.SqlCommand

        SqlText = "SELECT ArqNFeAut FROM StMovNotaVdaNFe  "
        SqlText = SqlText & " WHERE SeqReg = " & Trim(vSeqReg) & " "

        SmtGrava.CommandText = SqlText
        SmtGrava.Connection = vConnect

        Try
            ' ExecuteScalar gives the first column of the first row. TryCast turns both a missing
            ' row (Nothing) and a NULL (DBNull) into Nothing, which skips the write.
            obj = SmtGrava.ExecuteScalar
            vBuffer = TryCast(obj, String)

            If Not vBuffer Is Nothing Then
                Dim objWriter As StreamWriter = File.CreateText(vNomArq)
                objWriter.Write(vBuffer)
                objWriter.Close()
            End If
        Finally
            ' The connection is closed even when the query throws; the exception still reaches the
            ' caller.
            vConnect.Close()
        End Try

        SmtGrava = Nothing
        vBuffer = Nothing

    End Sub


    ''' <summary>
    ''' Same as mSubCriaXMLAut but reads ArqNFeAut from StMovPedVendaCFe.
    ''' </summary>
    Public Sub mSubCriaSATXMLAut(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim vConnect As SqlConnection = New SqlConnection
        Dim SqlText As String

        Dim SmtGrava As SqlClient.SqlCommand
        Dim vBuffer As String
        Dim obj As Object


        If Dir(vNomArq) <> "" Then
            Exit Sub
        End If


        Try
            vConnect = New SqlConnection(gConnectSys)

            vConnect.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        SmtGrava = New SqlClient.SqlCommand

        SqlText = "SELECT ArqNFeAut FROM StMovPedVendaCFe  "
        SqlText = SqlText & " WHERE SeqReg = " & Trim(vSeqReg) & " "

        SmtGrava.CommandText = SqlText
        SmtGrava.Connection = vConnect

        Try
            obj = SmtGrava.ExecuteScalar
            vBuffer = TryCast(obj, String)

            If Not vBuffer Is Nothing Then
                Dim objWriter As StreamWriter = File.CreateText(vNomArq)
                objWriter.Write(vBuffer)
                objWriter.Close()
            End If
        Finally
            vConnect.Close()
        End Try

        SmtGrava = Nothing
        vBuffer = Nothing


    End Sub
    ''' <summary>
    ''' Same as mSubCriaXMLAut but reads ArqNFCeAut from StMovPedVdaNFCe.
    ''' </summary>
    Public Sub mSubCriaNFCeXMLAut(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim vConnect As SqlConnection = New SqlConnection
        Dim SqlText As String

        Dim SmtGrava As SqlClient.SqlCommand
        Dim vBuffer As String
        Dim obj As Object


        If Dir(vNomArq) <> "" Then
            Exit Sub
        End If


        Try
            vConnect = New SqlConnection(gConnectSys)

            vConnect.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        SmtGrava = New SqlClient.SqlCommand

        SqlText = "SELECT ArqNFCeAut FROM StMovPedVdaNFCe  "
        SqlText = SqlText & " WHERE SeqReg = " & Trim(vSeqReg) & " "

        SmtGrava.CommandText = SqlText
        SmtGrava.Connection = vConnect

        Try
            obj = SmtGrava.ExecuteScalar
            vBuffer = TryCast(obj, String)

            If Not vBuffer Is Nothing Then
                Dim objWriter As StreamWriter = File.CreateText(vNomArq)
                objWriter.Write(vBuffer)
                objWriter.Close()
            End If
        Finally
            vConnect.Close()
        End Try

        SmtGrava = Nothing
        vBuffer = Nothing


    End Sub
    ''' <summary>
    ''' Same as mSubCriaSATXMLAut but reads the cancellation text in ArqNFeCan.
    ''' </summary>
    Public Sub mSubCriaSATXMLAut_CANC(ByVal vSeqReg As Integer, ByVal vNomArq As String)
        Dim vConnect As SqlConnection = New SqlConnection
        Dim SqlText As String

        Dim SmtGrava As SqlClient.SqlCommand
        Dim vBuffer As String
        Dim obj As Object


        If Dir(vNomArq) <> "" Then
            Exit Sub
        End If


        Try
            vConnect = New SqlConnection(gConnectSys)

            vConnect.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        SmtGrava = New SqlClient.SqlCommand

        SqlText = "SELECT ArqNFeCan FROM StMovPedVendaCFe  "
        SqlText = SqlText & " WHERE SeqReg = " & Trim(vSeqReg) & " "

        SmtGrava.CommandText = SqlText
        SmtGrava.Connection = vConnect

        Try
            obj = SmtGrava.ExecuteScalar
            vBuffer = TryCast(obj, String)

            If Not vBuffer Is Nothing Then
                Dim objWriter As StreamWriter = File.CreateText(vNomArq)
                objWriter.Write(vBuffer)
                objWriter.Close()
            End If
        Finally
            vConnect.Close()
        End Try

        SmtGrava = Nothing
        vBuffer = Nothing

    End Sub
    Public Function gFunExeSQL(ByVal vConnect As SqlConnection, ByVal vSQL As String, Optional ByVal vFlaErro As Boolean = False, Optional ByRef vMsgErro As String = "", Optional ByVal vValores As List(Of Object) = Nothing) As Boolean
        Dim vCommand As SqlCommand = Nothing     'Cria um objeto "Command"

        gFunExeSQL = True
        Try
            vCommand = New SqlCommand(vSQL, vConnect)
            ' 2400 seconds allows a statement to run for up to 40 minutes before it times out.
            vCommand.CommandTimeout = 2400
            ' vValores(i), when given, is the value of @pi in vSQL.
            If vValores IsNot Nothing Then vValores.ForEach(Sub(v) vCommand.Parameters.AddWithValue("@p" & vCommand.Parameters.Count, v))
            vCommand.ExecuteNonQuery()
        Catch EExc As SqlException
            ' The inner Try keeps a failure while reporting the message from escaping the
            ' function, so the caller still gets False.
            Try
                If vFlaErro = True Then
                    vMsgErro = EExc.Message
                Else
                    MsgBox(EExc.Message)
                End If
            Catch ex As Exception

            End Try
            gFunExeSQL = False
        Catch EExc As Exception
            Try
                If vFlaErro = True Then
                    vMsgErro = EExc.Message
                Else
                    MsgBox(EExc.Message)
                End If
            Catch ex As Exception

            End Try

            gFunExeSQL = False
        End Try

    End Function

End Module
