Option Explicit On

Imports System.Data.SqlClient
''' <summary>
''' Module-level state shared by the whole program: the open connections (gdbsys for the main
''' catalog, gDBCep for the CEP catalog), the logged-in user's identity, the parameter cache
''' gParametro and the locale separators. gFunAbreFechaBase fills most of it at login and the
''' helpers below read it, so they assume the login has already run.
''' </summary>
Module modDBNew

   ''' <summary>
   ''' One cached SysParametro row. gSubCargaParametro stores the name upper-cased so
   ''' gFunPegaParametro can compare it with UCase of the requested name. The value is kept exactly
   ''' as it was read.
   ''' </summary>
   Structure tyParametro
      Dim Parametro As String
      Dim Valor     As String
   End Structure

   Public gODBCName             As String
   Public gsChaveProd           As String
   Public gsCNPJEmp             As String
   Public gsVersion             As String
   Public gnUserID              As Integer
   Public gsNomFunComp          As String
   Public gsNomEMailFun         As String
   Public gsNumTelFun           As String
   ''' <summary>
   ''' Set at login: 0 for the sa login, -1 when sp_helpuser returns no row for the login, otherwise
   ''' the UserID of that row. Zero makes gFunPegaHabilitacao return True without querying, and it
   ''' is the condition for running the database upgrade steps.
   ''' </summary>
   Public gnSeqUsu              As Integer
   Public gnIdeDep              As Integer
   Public gnSeqEmp              As Integer
   Public gnCodLoj              As Integer
   Public gnFlaEveCli           As Integer
   Public gsUserId              As String
   Public gsSenhaUsuario        As String
   Public mCod                  As String
   Public mEmp                  As Integer
   Public mnCodCtaDefault       As Integer
   Public gMachineName          As String
   ''' <summary>
   ''' Name of the sp_HelpUser result column that holds the role, either GroupName or RoleName. It
   ''' is chosen at login by probing the first row, and mSubVerificaHabilitacao reads the role
   ''' through it, so it must be set before that runs.
   ''' </summary>
   Public gsCampoGroup          As String
   Public gConnectSys           As String
   Public gConnectAlt           As String
   Public gConnectCep           As String
   ''' <summary>
   ''' Main connection, opened by gFunAbreFechaBase(True) and closed by gFunAbreFechaBase(False).
   ''' gFunExecutaSQL, ExecutaSQL, the parameter functions and the XML writers all run on it, and it
   ''' can hold only one open data reader at a time.
   ''' </summary>
   Public gdbsys                As SqlConnection
   ''' <summary>
   ''' Cleared by gSUB_TrataVersao just before the mSubAtualizaDB steps and set by ExecutaSQL, so it
   ''' reflects only failures from the current upgrade run.
   ''' </summary>
   Public gFlaErroAtualiza      As Boolean
   Public gDBCep                As SqlConnection
   Public gDBAlt                As SqlConnection
   ''' <summary>
   ''' True only while gDBCep is open. The permission pass, gFunAbrevEnd and the close path all test
   ''' it before they touch the CEP connection.
   ''' </summary>
   Public gFlaCep               As Boolean
   Public gFlaAlt               As Boolean
   ''' <summary>
   ''' When set, the main connection string points at the catalog named gDtabaseName followed by
   ''' Alt, and gConnectAlt is not built.
   ''' </summary>
   Public gFlaUseAlt            As Boolean
   Public gDtabaseAlt           As String
   Public gDtabaseName          As String
   Public gDbFileName           As String
   Public gServerName           As String
   Public gIsWin9x              As Boolean
   Public gFlaDbAttach          As Boolean
   Public gFlaTemSQLExp         As Boolean
   Public gMacAddress           As String
   Public gCNPJ                 As String
   ''' <summary>
   ''' Filled by gSubCargaParametro in name order, with one spare slot at the end, so valid entries
   ''' run from 0 to UBound - 1.
   ''' </summary>
   Public gParametro()          As tyParametro
   ''' <summary>
   ''' Group and decimal separators of the current locale, worked out at login from a formatted
   ''' sample number. mFunValFormat strips and converts them, so it needs gFunAbreFechaBase to have
   ''' run first.
   ''' </summary>
   Public gCharSep              As String
   Public gCharDec              As String
   Public Const gcPalavraChave2 As String = "<PALAVRA_CHAVE_2>"
   Public Const gcPalavraChave  As String = "<PALAVRA_CHAVE>"
   Public gnLicVencida          As Boolean = False
   ''' <summary>
   ''' Key passed to Decrypt by gFunGetTrataSerial. gWordCrypt_Estoque plays the same role for
   ''' gFunGetTrataSerial_Estoque.
   ''' </summary>
   Public gWordCrypt As String = "<CHAVE_CRIPTOGRAFIA>"
   Public gWordCrypt_Estoque As String = "<CHAVE_CRIPTOGRAFIA_ESTOQUE>"
   ''' <summary>
   ''' Last error text. In this module only gSubOpenDynaset and ShowErrors write it; gFunExecutaSQL
   ''' reports its errors through its own arguments and leaves it unchanged.
   ''' </summary>
   Public gsErro As String

   ''' <summary>
   ''' Makes sure the database role Operador exists and holds rights on the objects, then does the
   ''' same in the CEP catalog. Each object query joins Syspermissions only to rows granted to
   ''' Operador and keeps the objects whose grantor is null, meaning objects with no permission row
   ''' for Operador yet. A repeated run therefore grants only on objects created since the last run.
   ''' It is called from gSUB_TrataVersao after the upgrade steps have created their objects.
   ''' </summary>
   Sub mSubVerificaHabilitacao()

      Dim vSQL     As String
      Dim vQuery  As SqlDataReader = Nothing
      Dim nl       As String = vbNewLine
      Dim vSQLUpd  As String = ""

      '-----------------------------------
      '-----------------------------------
      vSQL = ""
      ' issqlrole = 1 limits the lookup to roles, so a database user named Operador does not count
      ' as the role.
      vSQL = vSQL & "SELECT "
      vSQL = vSQL & "   * "
      vSQL = vSQL & "FROM  "
      vSQL = vSQL & "   SysUsers "
      vSQL = vSQL & "WHERE "
      vSQL = vSQL & "   issqlrole = 1 AND "
      vSQL = vSQL & "   name      = 'Operador' "
      '-----------------------------------
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         vSQLUpd = ""
         '---------------------------------------
         If Not vQuery.Read() Then
            ' The role is created only when the lookup returned no row. If the lookup itself
            ' failed, nothing is attempted.
            vSQLUpd = vSQLUpd & "sp_addrole @rolename = 'Operador' "
         End If
         '---------------------------------------
         vQuery.Close()
         '---------------------------------------
         If vSQLUpd <> "" Then
            gFunExecutaSQL(vSQLUpd)
         End If
      End If

      '-----------------------------------
      '-----------------------------------
      vSQLUpd = ""
      ' Tables get full read and write rights. Example: if table A is already granted to Operador
      ' and table B is new, A has a permission row and the grantor test filters it out, so only a
      ' GRANT for B is added.
      vSQL = ""
      vSQL = vSQL & "SELECT "
      vSQL = vSQL & "   SysObjects.name   "
      vSQL = vSQL & "FROM  "
      vSQL = vSQL & "   SysObjects  "
      vSQL = vSQL & "   LEFT JOIN Syspermissions  "
      vSQL = vSQL & "     ON Syspermissions.id = SysObjects.id AND Syspermissions.grantee IN (SELECT uid FROM sysusers WHERE name = 'Operador') "
      vSQL = vSQL & "   LEFT JOIN sysusers "
      vSQL = vSQL & "     ON sysusers.uid = Syspermissions.grantee AND  "
      vSQL = vSQL & "        sysusers.name = 'Operador'  "
      vSQL = vSQL & "WHERE  "
      vSQL = vSQL & "   SysObjects.xtype = 'U' AND "
      vSQL = vSQL & "   ( "
      vSQL = vSQL & "      Syspermissions.grantor is null "
      vSQL = vSQL & "   )     "
      vSQL = vSQL & "ORDER BY "
      vSQL = vSQL & "   SysObjects.name "
      '-----------------------------------
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         '---------------------------------------
         Do While vQuery.Read()
            If gFunMostra(vQuery, "name", "") <> "" Then
               ' The brackets let names containing spaces or reserved words through. The
               ' statements pile up in vSQLUpd across the table, view and procedure queries and
               ' run as one batch.
               vSQLUpd = vSQLUpd & "GRANT SELECT, INSERT, UPDATE, DELETE ON [" & gFunMostra(vQuery, "name", "") & "] TO Operador " & nl
            End If
         Loop
         vQuery.Close()
      End If
      '---------------------------------------
      vSQL = ""
      vSQL = vSQL & "SELECT "
      vSQL = vSQL & "   SysObjects.name   "
      vSQL = vSQL & "FROM  "
      vSQL = vSQL & "   SysObjects  "
      vSQL = vSQL & "   LEFT JOIN Syspermissions  "
      vSQL = vSQL & "     ON Syspermissions.id = SysObjects.id AND Syspermissions.grantee IN (SELECT uid FROM sysusers WHERE name = 'Operador') "
      vSQL = vSQL & "   LEFT JOIN sysusers "
      vSQL = vSQL & "     ON sysusers.uid = Syspermissions.grantee AND  "
      vSQL = vSQL & "        sysusers.name = 'Operador'  "
      vSQL = vSQL & "WHERE  "
      ' Views receive only SELECT.
      vSQL = vSQL & "   SysObjects.xtype = 'V' AND "
      vSQL = vSQL & "   ( "
      vSQL = vSQL & "      Syspermissions.grantor is null  "
      vSQL = vSQL & "   )     "
      vSQL = vSQL & "ORDER BY "
      vSQL = vSQL & "   SysObjects.name "
      '-----------------------------------
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         Do While vQuery.Read()
            '---------------------------------------
            If gFunMostra(vQuery, "name", "") <> "" Then
               vSQLUpd = vSQLUpd & "GRANT SELECT ON [" & gFunMostra(vQuery, "name", "") & "] TO Operador " & nl
            End If
         Loop
         vQuery.Close()
      End If
      '---------------------------------------
      vSQL = ""
      vSQL = vSQL & "select "
      vSQL = vSQL & "   SysObjects.name    "
      vSQL = vSQL & "from  "
      vSQL = vSQL & "   SysObjects  "
      vSQL = vSQL & "   LEFT JOIN Syspermissions  "
      vSQL = vSQL & "     ON Syspermissions.id = SysObjects.id AND Syspermissions.grantee IN (SELECT uid FROM sysusers WHERE name = 'Operador') "
      vSQL = vSQL & "   LEFT JOIN sysusers "
      vSQL = vSQL & "     ON sysusers.uid = Syspermissions.grantee AND  "
      vSQL = vSQL & "        sysusers.name = 'Operador'  "
      vSQL = vSQL & "WHERE  "
      ' Stored procedures receive EXECUTE, limited to those whose base_schema_ver is 0.
      vSQL = vSQL & "   SysObjects.xtype = 'P' AND  "
      vSQL = vSQL & "   SysObjects.base_schema_ver = 0 AND  "
      vSQL = vSQL & "   ( "
      vSQL = vSQL & "      Syspermissions.grantor is null  "
      vSQL = vSQL & "   )     "
      vSQL = vSQL & "order by  "
      vSQL = vSQL & "   SysObjects.name     "
      '------------------------------------------
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         '---------------------------------------
         Do While vQuery.Read()
            If gFunMostra(vQuery, "name", "") <> "" Then
               vSQLUpd = vSQLUpd & "GRANT EXECUTE ON [" & gFunMostra(vQuery, "name", "") & "] TO Operador " & nl
            End If
         Loop
         '---------------------------------------
         vQuery.Close()
      End If
      '---------------------------------------
      If Trim(vSQLUpd) <> "" Then
         '---------------------------------------
         gFunExecutaSQL(vSQLUpd)
      End If
      '---------------------------------------
      vSQL = ""
      ' vSQLUpd is not cleared after the batch above runs. The function batch below therefore
      ' starts with the same table, view and procedure GRANT lines and sends them again before the
      ' function grants; repeating a GRANT leaves the rights as they were.
      vSQL = vSQL & "select "
      vSQL = vSQL & "   SysObjects.name    "
      vSQL = vSQL & "from  "
      vSQL = vSQL & "   SysObjects  "
      vSQL = vSQL & "   LEFT JOIN Syspermissions  "
      vSQL = vSQL & "     ON Syspermissions.id = SysObjects.id AND Syspermissions.grantee IN (SELECT uid FROM sysusers WHERE name = 'Operador') "
      vSQL = vSQL & "   LEFT JOIN sysusers "
      vSQL = vSQL & "     ON sysusers.uid = Syspermissions.grantee AND  "
      vSQL = vSQL & "        sysusers.name = 'Operador'  "
      vSQL = vSQL & "WHERE  "
      ' FN selects scalar user functions, which take EXECUTE the same way procedures do.
      vSQL = vSQL & "   SysObjects.xtype = 'FN' AND  "
      vSQL = vSQL & "   SysObjects.base_schema_ver = 0 AND  "
      vSQL = vSQL & "   ( "
      vSQL = vSQL & "      Syspermissions.grantor is null  "
      vSQL = vSQL & "   )     "
      vSQL = vSQL & "order by  "
      vSQL = vSQL & "   SysObjects.name     "
      '------------------------------------------
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         '---------------------------------------
         Do While vQuery.Read()
            If gFunMostra(vQuery, "name", "") <> "" Then
               vSQLUpd = vSQLUpd & "GRANT EXECUTE ON [" & gFunMostra(vQuery, "name", "") & "] TO Operador " & nl
            End If
         Loop
         '---------------------------------------
         vQuery.Close()
      End If
      '---------------------------------------
      If Trim(vSQLUpd) <> "" Then
         gFunExecutaSQL(vSQLUpd)
      End If
      '---------------------------------------
      '---------------------------------------

      If gFlaCep Then

         vSQLUpd = ""
         ' From here on, any runtime error in the CEP steps is skipped and the next statement
         ' runs, so errors raised in this part do not reach the caller.
         On Error Resume Next
         '-----------------------------------
         '-----------------------------------
         vSQL = ""
         vSQL = vSQL & "SELECT "
         vSQL = vSQL & "   * "
         vSQL = vSQL & "FROM  "
         vSQL = vSQL & "   SysUsers "
         vSQL = vSQL & "WHERE "
         vSQL = vSQL & "   issqlrole = 1 AND "
         vSQL = vSQL & "   name      = 'Operador' "
         '-----------------------------------
         vSQLUpd = ""
         ' Same role check as above, run against the CEP connection. It uses its own command
         ' because gFunExecutaSQL always targets gdbsys.
         If gSubOpenDynaset(gDBCep, vSQL, vQuery) Then
            '---------------------------------------
            If Not vQuery.Read() Then
               vSQLUpd = vSQLUpd & "sp_addrole @rolename = 'Operador' "
            End If
            '---------------------------------------
            vQuery.Close()
            '---------------------------------------
            If vSQLUpd <> "" Then
               Dim CmdUpd As SqlCommand = Nothing
               CmdUpd = New SqlCommand(vSQLUpd, gDBCep)
               CmdUpd.ExecuteNonQuery()
            End If
         End If

         '-----------------------------------
         '-----------------------------------
         vSQL = ""
         ' The same selection as for the main catalog, written with NOT EXISTS: a table qualifies
         ' when no Syspermissions row ties it to a user named Operador. Names are not bracketed in
         ' this branch.
         vSQL = vSQL & "SELECT "
         vSQL = vSQL & "   SysObjects.name   "
         vSQL = vSQL & "FROM  "
         vSQL = vSQL & "   SysObjects  "
         vSQL = vSQL & "WHERE  "
         vSQL = vSQL & "   ( "
         vSQL = vSQL & "      SysObjects.xtype = 'U' "
         vSQL = vSQL & "   ) AND "
         vSQL = vSQL & "   NOT EXISTS "
         vSQL = vSQL & "   ( "
         vSQL = vSQL & "       SELECT "
         vSQL = vSQL & "          * "
         vSQL = vSQL & "       FROM "
         vSQL = vSQL & "          Syspermissions "
         vSQL = vSQL & "          LEFT JOIN sysusers "
         vSQL = vSQL & "              ON sysusers.uid = Syspermissions.grantee "
         vSQL = vSQL & "       Where "
         vSQL = vSQL & "          Syspermissions.id = SysObjects.id AND "
         vSQL = vSQL & "          sysusers.name = 'Operador' "
         vSQL = vSQL & "   ) "
         vSQL = vSQL & "ORDER BY "
         vSQL = vSQL & "   SysObjects.name "
         '-----------------------------------
         vSQLUpd = ""
         If gSubOpenDynaset(gDBCep, vSQL, vQuery) Then
            '---------------------------------------
            Do While vQuery.Read()
               If gFunMostra(vQuery, "name", "") <> "" Then
                  vSQLUpd = vSQLUpd & "GRANT SELECT, INSERT, UPDATE, DELETE ON " & gFunMostra(vQuery, "name", "") & " TO Operador " & nl
               End If
            Loop
            '---------------------------------------
            vQuery.Close()
         End If
         '---------------------------------------
         If Trim(vSQLUpd) <> "" Then
            Dim CmdUpd As SqlCommand = Nothing
            '-----------------------------------
            CmdUpd = New SqlCommand(vSQLUpd, gDBCep)
            CmdUpd.ExecuteNonQuery()
         End If
         '-----------------------------------
         '-----------------------------------

         vSQL = "sp_HelpUser"
         '------------------------------------------
         If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
            '---------------------------------------
            Do While vQuery.Read()
               ' sp_HelpUser ran on the main connection, so this loop walks the main catalog's
               ' users. Each user whose role column reads OPERADOR, in any letter case, and who
               ' has a login name is added to the CEP catalog under that same name with role
               ' Operador.
               If UCase(vQuery.Item(gsCampoGroup)) = "OPERADOR" And gFunMostra(vQuery, "LoginName", "") <> "" Then
                  vSQL = ""
                  ' The existence test counts only sysusers rows with uid below 16382. sp_adduser
                  ' runs only when no such row matches, so a user already present in the CEP
                  ' catalog is left alone.
                  vSQL = vSQL & "if not exists (select * from dbo.sysusers where name = '" & gFunMostra(vQuery, "LoginName", "") & "' and uid < 16382) "
                  vSQL = vSQL & "   EXEC sp_adduser '" & gFunMostra(vQuery, "LoginName", "") & "', '" & gFunMostra(vQuery, "LoginName", "") & "', 'Operador'"
                  Dim CmdUpd As SqlCommand = Nothing
                  '-----------------------------------
                  CmdUpd = New SqlCommand(vSQL, gDBCep)
                  CmdUpd.ExecuteNonQuery()
               End If
            Loop
            '---------------------------------------
            vQuery.Close()
            '---------------------------------------
         End If
         '---------------------------------------
         '---------------------------------------
      End If
      '-----------------------------------------------------

   End Sub

   ''' <summary>
   ''' Closes the given connection and reopens it with gConnectSys, whatever string it held before,
   ''' so the connection always ends up on the main catalog.
   ''' </summary>
   Sub mSubQueryTimeOut(vConnet As SqlConnection, vTempo As Integer)

      vConnet.Close()
      vConnet.ConnectionString = gConnectSys
      vConnet.Open()

   End Sub

   ''' <summary>
   ''' Runs a statement that returns no result set on gdbsys, allowing up to 2400 seconds. It
   ''' returns True unless an exception is raised. On failure the message goes into vMsgErro when
   ''' vFlaErro is True and into a message box otherwise. Any exception thrown while reporting is
   ''' swallowed, so False is still returned.
   ''' </summary>
   Function gFunExecutaSQL(vSQL As String, Optional vFlaErro As Boolean = False, Optional ByRef vMsgErro As String = "") As Boolean

      Dim CmmSql As SqlCommand = Nothing

      gFunExecutaSQL = True

      Try
         CmmSql = New SqlCommand(vSQL, gdbsys)
         CmmSql.CommandTimeout = 2400
         CmmSql.ExecuteNonQuery()

      Catch err As SqlException
         Try
            If vFlaErro Then
               vMsgErro = err.Message
            Else
               MsgBox(err.Message)
            End If
         Catch ex As Exception
         End Try

        gFunExecutaSQL = False
      Catch ex As Exception

         Try
            If vFlaErro Then
               vMsgErro = ex.Message
            Else
               MsgBox(ex.Message)
            End If
         Catch exx As Exception
         End Try

        gFunExecutaSQL = False
      End Try

   End Function

   ''' <summary>
   ''' Same as gFunExecutaSQL but on a connection the caller chooses. gSubCarregaArquivoPRT uses it
   ''' to write on its own connection instead of gdbsys.
   ''' </summary>
   Function gFunExeSQL(vConnect As SqlConnection, vSQL As String, Optional vFlaErro As Boolean = False, Optional ByRef vMsgErro As String = "") As Boolean

      Dim CmmSql As SqlCommand = Nothing

      gFunExeSQL = True

      Try
         CmmSql = New SqlCommand(vSQL, vConnect)
         CmmSql.CommandTimeout = 2400
         CmmSql.ExecuteNonQuery()

      Catch err As SqlException
         Try
            If vFlaErro Then
               vMsgErro = err.Message
            Else
               MsgBox(err.Message)
            End If
         Catch ex As Exception
         End Try

        gFunExeSQL = False
      Catch ex As Exception

         Try
            If vFlaErro Then
               vMsgErro = ex.Message
            Else
               MsgBox(ex.Message)
            End If
         Catch exx As Exception
         End Try

        gFunExeSQL = False
      End Try

   End Function

   ''' <summary>
   ''' Runs a statement on gdbsys with no return value and no message to the user. The unstructured
   ''' handler lets each following line run even when ExecuteNonQuery fails, and the error is then
   ''' read through Err.
   ''' </summary>
   Sub ExecutaSQL(ByVal vSQL As String)
      On Error Resume Next
      Dim CmmSql As SqlCommand = Nothing
      CmmSql = New SqlCommand(vSQL, gdbsys)
      CmmSql.CommandTimeout = 2400
      CmmSql.ExecuteNonQuery()
      If Err.Number <> 0 Then
         ' Debug.Print writes only in builds with DEBUG defined. In a release build the text is
         ' lost, and gFlaErroAtualiza is the only record of the failure.
         Debug.Print(Err.Description)
         ' A DROP of a missing object (3701) or a CREATE of an existing one (2714) is passed over, so a step can run again;
         ' any other failure keeps the upgrade steps from writing their version (gVersaoDB): the next sa login runs them again.
         If Not (TypeOf Err.GetException() Is SqlException AndAlso {3701, 2714}.Contains(CType(Err.GetException(), SqlException).Number)) Then gFlaErroAtualiza = True
      End If
   End Sub

   Function gSubCargaParametro()

      Dim vSQL As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing

      ' Starts with a single empty slot. Each row read grows the array by one and fills the slot
      ' before the new last one. Example: with two rows, the first ReDim to 1 fills index 0 and
      ' the second ReDim to 2 fills index 1, leaving UBound 2. If the query fails, the array keeps
      ' its one empty slot and every lookup misses.
      ReDim gParametro(0)
      vSQL = "SELECT * FROM Sysparametro ORDER BY Parametro"
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         Do While vQuery.Read()
            ReDim Preserve gParametro(UBound(gParametro) + 1)
            ' The ORDER BY and the upper-casing together let gFunPegaParametro stop its scan at
            ' the first name greater than the one it is looking for.
            gParametro(UBound(gParametro) - 1).Parametro = UCase(gFunMostra(vQuery, "Parametro", ""))
            gParametro(UBound(gParametro) - 1).Valor = gFunMostra(vQuery, "Valor", "")
         Loop
         vQuery.Close()
      End If

   End Function

   ''' <summary>
   ''' Returns a parameter value from the cache loaded by gSubCargaParametro, so that load must have
   ''' run first. A miss stores vDefault in SysParametro and returns it. The cache is not updated,
   ''' so a later call for the same name misses again and repeats the guarded insert.
   ''' </summary>
   Function gFunPegaParametro(vPalavra As String, vDefault As String) As String

      Dim vInd As Integer
      Dim vPos As Integer

      vPos = -1
      For vInd = 0 To UBound(gParametro) - 1
         If gParametro(vInd).Parametro = UCase(vPalavra) Then
            vPos = vInd
            Exit For
         End If
         ' The early exit relies on the cache being sorted. Example: with cache A, C and a request
         ' for B, A is smaller so the scan goes on, then C is greater so the scan stops with vPos
         ' -1 without reading further entries.
         If gParametro(vInd).Parametro > UCase(vPalavra) Then
            vPos = -1
            Exit For
         End If
      Next vInd

      If vPos >= 0 Then
         ' vInd equals vPos here because a match leaves the loop through Exit For.
         gFunPegaParametro = gParametro(vInd).Valor
      Else
         Dim vSQL As String = ""
         ' The NOT EXISTS guard covers a row that is in the table but not in the cache, such as
         ' one added after the cache was loaded. The name is trimmed for storage, although the
         ' cache lookup used it untrimmed.
         vSQL = vSQL & "IF NOT EXISTS (SELECT * FROM SysParametro WHERE Parametro = '" & Trim(vPalavra) & "') "
         vSQL = vSQL & "   INSERT INTO SysParametro (Parametro, Valor, Descricao) VALUES ('" & Trim(vPalavra) & "','" & Trim(vDefault) & "','')"
         gFunExecutaSQL(vSQL)
         gFunPegaParametro = vDefault
      End If

   End Function

   ''' <summary>
   ''' Reads one parameter straight from SysParametro and ignores the cache, so it sees values
   ''' written after login. A missing row is inserted with vDefault, and vDefault is returned. If
   ''' the SELECT itself fails, no value is assigned and the function returns Nothing.
   ''' </summary>
   Function gFunPegaParametroSQL(vPalavra As String, vDefault As String) As String

      Dim vSQL As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing

      vSQL = ""
      vSQL = vSQL & "SELECT "
      vSQL = vSQL & "   Valor "
      vSQL = vSQL & "FROM "
      vSQL = vSQL & "   SysParametro "
      vSQL = vSQL & "WHERE "
      vSQL = vSQL & "   Parametro = '" & vPalavra & "' "
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         If vQuery.Read Then
            gFunPegaParametroSQL = gFunMostra(vQuery, "Valor", "")
            vQuery.Close()
         Else
            vQuery.Close()
            ' The insert has no existence guard because the SELECT just found no row with this
            ' name.
            gFunExecutaSQL("INSERT INTO SysParametro (Parametro, Valor, Descricao) VALUES ('" & Trim(vPalavra) & "','" & Trim(vDefault) & "','')")
            gFunPegaParametroSQL = vDefault
         End If
      End If


   End Function

   ''' <summary>
   ''' Upserts one parameter row and assigns no return value. The cache is not touched, so
   ''' gFunPegaParametro keeps returning the old value until gSubCargaParametro reloads it, while
   ''' gFunPegaParametroSQL sees the new value at once.
   ''' </summary>
   Function gSubGravaParametro(vParametro As String, vValor As String) As String

      Dim vSQL As String

      vSQL = ""
      vSQL = vSQL & "IF EXISTS ("
      vSQL = vSQL & "             SELECT "
      vSQL = vSQL & "                * "
      vSQL = vSQL & "             FROM "
      vSQL = vSQL & "                SysParametro "
      vSQL = vSQL & "             WHERE  "
      vSQL = vSQL & "                Parametro = '" & vParametro & "' "
      vSQL = vSQL & "           ) "
      vSQL = vSQL & "    UPDATE "
      vSQL = vSQL & "       SysParametro "
      vSQL = vSQL & "    SET "
      vSQL = vSQL & "       VALOR = '" & vValor & "' "
      vSQL = vSQL & "    WHERE  "
      vSQL = vSQL & "        Parametro = '" & vParametro & "' "
      vSQL = vSQL & "ELSE "
      vSQL = vSQL & "    INSERT INTO SysParametro "
      vSQL = vSQL & "    ("
      vSQL = vSQL & "       Parametro, "
      vSQL = vSQL & "       Valor"
      vSQL = vSQL & "    ) "
      vSQL = vSQL & "       VALUES "
      vSQL = vSQL & "    ("
      vSQL = vSQL & "       '" & vParametro & "',"
      vSQL = vSQL & "       '" & vValor & "'"
      vSQL = vSQL & "    )"

      gFunExecutaSQL(vSQL)

   End Function

   ''' <summary>
   ''' Tells whether the current user may use activity vAtiv, checked on a separate connection built
   ''' from gConnectSys. The sa login (gnSeqUsu 0) always passes. Other users pass when at least one
   ''' SegHabilitacao row links them to an activity with that code.
   ''' </summary>
   Function gFunPegaHabilitacao(vAtiv As String, Optional vEmp As Integer = Nothing) As Boolean

      Dim vSQL    As String
      Dim vQuery  As SqlClient.SqlDataReader = Nothing
      Dim vSQLCon As SqlClient.SqlConnection = New SqlConnection

      Try
         vSQLCon = New SqlConnection(gConnectSys)
         vSQLCon.Open()
      Catch ex As Exception
         ' If the connection cannot open and the user is not sa, the query below fails inside
         ' gSubOpenDynaset and the result becomes False, replacing this True.
         gFunPegaHabilitacao = True
      End Try

      If gnSeqUsu = 0 Then
         gFunPegaHabilitacao = True
         vSQLCon.Close()
         Exit Function
      End If

      ' For an Integer, Nothing is 0, so passing company 0 is the same as leaving it out and
      ' checks the activity with no company filter.
      If vEmp = Nothing Then

         vSQL = ""
         vSQL = vSQL & "SELECT "
         vSQL = vSQL & "   * "
         vSQL = vSQL & "FROM "
         vSQL = vSQL & "   SegAtividade, "
         vSQL = vSQL & "   SegHabilitacao "
         vSQL = vSQL & "WHERE "
         vSQL = vSQL & "   SegAtividade.SeqReg = SegHabilitacao.SeqSer AND "
         vSQL = vSQL & "   SegAtividade.CodAtv = '" & vAtiv & "' AND "
         vSQL = vSQL & "   SegHabilitacao.SeqUsu = " & Trim(gnSeqUsu) & "  "

      Else

         vSQL = ""
         vSQL = vSQL & "SELECT "
         vSQL = vSQL & "   * "
         vSQL = vSQL & "FROM "
         vSQL = vSQL & "    SegAtividade, "
         vSQL = vSQL & "    SegHabilitacao "
         vSQL = vSQL & "WHERE "
         vSQL = vSQL & "    SegAtividade.CodAtv = '" & vAtiv & "' AND "
         ' A SeqEmp of 0 on a habilitation row grants the activity for every company. Example:
         ' vEmp 3 matches rows with SeqEmp 3 or 0, but not rows with SeqEmp 2.
         vSQL = vSQL & "   ( SegHabilitacao.SeqEmp = " & Trim(vEmp) & " OR SegHabilitacao.SeqEmp = 0 ) AND "
         vSQL = vSQL & "    SegAtividade.SeqReg = SegHabilitacao.SeqSer AND "
         vSQL = vSQL & "    SegHabilitacao.SeqUsu = " & Trim(gnSeqUsu) & " "
         vSQL = vSQL & ""

      End If
      If gSubOpenDynaset(vSQLCon, vSQL, vQuery) Then
         If vQuery.Read Then
            gFunPegaHabilitacao = True
         Else
            gFunPegaHabilitacao = False
         End If
         vQuery.Close()
      Else
         gFunPegaHabilitacao = False
      End If

      vSQLCon.Close()

   End Function

   ''' <summary>
   ''' Asks the same question as gFunPegaHabilitacao for a given user id, runs on gdbsys, and
   ''' answers from a count. vSeqUsu 0 passes at once. Because of the unstructured handler, any
   ''' runtime error is skipped, and a path that never assigns the result returns False.
   ''' </summary>
   Function gFunPegaHabilitacaoID(vSeqUsu As Integer, vAtiv As String, Optional vEmp As Integer = Nothing) As Boolean

      Dim vSQL    As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing

      On Error Resume Next

      If vSeqUsu = 0 Then
         gFunPegaHabilitacaoID = True
         Exit Function
      End If

      If vEmp = Nothing Then

         vSQL = ""
         vSQL = vSQL & "SELECT Count(*) as Valor "
         vSQL = vSQL & "FROM SegAtividade "
         ' The user and company tests sit in the ON clause, but the WHERE on SegAtividade.CodAtv
         ' drops every SegHabilitacao row left without a matching activity. The count therefore
         ' includes only this user's rows joined to an activity with this code, as an inner join
         ' would.
         vSQL = vSQL & "     RIGHT JOIN SegHabilitacao"
         vSQL = vSQL & "       ON SegAtividade.SeqReg = SegHabilitacao.SeqSer AND "
         vSQL = vSQL & "          SegHabilitacao.SeqUsu = " & Trim(vSeqUsu) & "  "
         vSQL = vSQL & "WHERE SegAtividade.CodAtv = '" & vAtiv & "' "

      Else

         vSQL = ""
         vSQL = vSQL & "SELECT Count(*) as Valor "
         vSQL = vSQL & "FROM SegAtividade "
         vSQL = vSQL & "     RIGHT JOIN SegHabilitacao"
         vSQL = vSQL & "       ON SegAtividade.SeqReg = SegHabilitacao.SeqSer AND "
         vSQL = vSQL & "          SegHabilitacao.SeqUsu = " & Trim(vSeqUsu) & " AND "
         vSQL = vSQL & "          ( SegHabilitacao.SeqEmp = " & Trim(vEmp) & " OR SegHabilitacao.SeqEmp = 0 ) "
         vSQL = vSQL & "WHERE SegAtividade.CodAtv = '" & vAtiv & "' "

      End If
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         If vQuery.Read Then
            If gFunMostra(vQuery, "Valor", 0) <> 0 Then
               gFunPegaHabilitacaoID = True
            Else
               gFunPegaHabilitacaoID = False
            End If
            vQuery.Close()
         Else
            vQuery.Close()
            gFunPegaHabilitacaoID = False
         End If
      Else
         gFunPegaHabilitacaoID = False
      End If

   End Function

   ''' <summary>
   ''' Opens the session when vnFlag is True and closes it when False. Opening builds the connection
   ''' strings, opens gdbsys and optionally gDBCep, records choices in the ini file and registry,
   ''' identifies the user, loads parameters, runs the upgrade steps for sa, loads print layouts and
   ''' stamps SysLogAcesso. Closing stamps the exit time and closes the connections. Several open
   ''' failures end the process. It returns False only when the main connection fails and vRet is
   ''' True.
   ''' </summary>
   Function gFunAbreFechaBase(ByVal vnFlag As Boolean, Optional vRet As Boolean = False) As Boolean

      Dim vQuery As SqlClient.SqlDataReader = Nothing
      Dim vQuery2 As SqlClient.SqlDataReader = Nothing
      Dim iRes As Integer
      Dim lStr As String
      Dim lRes As Integer
      Dim vFonteAut As Object
      Dim vSQL As String
      Dim vNomArq As String
      Dim vDirArq As String = ""
      Dim nl As String = vbNewLine

      Dim vCodUsuario As Integer = 0

      ' The month names, the VDA table and the separators are set on both the open path and the
      ' close path.
      gMesExt(1) = "Janeiro"
      gMesExt(2) = "Fevereiro"
      gMesExt(3) = "Marco"
      gMesExt(4) = "Abril"
      gMesExt(5) = "Maio"
      gMesExt(6) = "Junho"
      gMesExt(7) = "Julho"
      gMesExt(8) = "Agosto"
      gMesExt(9) = "Setembro"
      gMesExt(10) = "Outubro"
      gMesExt(11) = "Novembro"
      gMesExt(12) = "Dezembro"

      gSubCarregaTabelaVDA()

      ' Formatting 1000 as #,##0.00 gives 1.000,00 under a Brazilian locale and 1,000.00 under a
      ' US one. Character 2 is therefore the group separator and character 6 the decimal one: dot
      ' and comma in the first case, comma and dot in the second.
      gCharSep = Mid(Format(1000, "#,##0.00"), 2, 1)
      gCharDec = Mid(Format(1000, "#,##0.00"), 6, 1)

      gFunAbreFechaBase = True
      If vnFlag Then

         If gFlaUseAlt Then
            ' Alt mode points the main connection at the catalog named gDtabaseName plus Alt and
            ' leaves gConnectAlt as it was.
            gConnectSys = "server=" & gServerName & ";User ID=" & gsUserId & ";Password=" & gsSenhaUsuario & ";Initial Catalog=" & gDtabaseName & "Alt"
         Else
            gConnectSys = "server=" & gServerName & ";User ID=" & gsUserId & ";Password=" & gsSenhaUsuario & ";Initial Catalog=" & gDtabaseName & ""
            gConnectAlt = "server=" & gServerName & ";User ID=" & gsUserId & ";Password=" & gsSenhaUsuario & ";Initial Catalog=" & gDtabaseAlt & ""
         End If
         '-------------------
         gConnectCep = "server=" & gServerName & ";User ID=" & gsUserId & ";Password=" & gsSenhaUsuario & ";database=CEP"
         '-------------------

         frmEntra.lblStatus.Text = "Abrindo o Banco de dados"
         frmEntra.lblStatus.Refresh()
         Try

            gdbsys = New SqlConnection(gConnectSys)
            ' Every later step assumes this connection is open. If it fails, the process either
            ' ends or the function returns False.
            gdbsys.Open()

         Catch ex As SqlException
            ' The server counts as local when its name starts with the machine name, for example
            ' machine PC1 and server PC1\SQLEXPRESS. When no SQL Express is flagged on a local
            ' server, the user is offered the help page and the program then ends, whatever the
            ' answer.
            If Not gFlaTemSQLExp And gMachineName = Mid(gServerName, 1, Len(gMachineName)) Then
               If MsgBox("Não foi instalado o SQL Express nesta maquina, para maiores informações acesse: " & vbCrLf & _
                     "http:\\ajuda.example\HelpNFe\frmFaq001.pdf" & vbCrLf & _
                     "Deseja ser redirecionado para a pagina que contem esta solução ?", vbYesNo) = vbYes Then

                  gWebGravaLog("open frmFaq001.pdf")
                  System.Diagnostics.Process.Start("http:\\ajuda.example\HelpNFe\frmFaq001.pdf")

               End If
               End
            Else
               Dim vMessage As String
               vMessage = ex.Message
               gWebGravaLog("gdbsys.Open " & vMessage)
               MsgBox(vMessage)
               '-----------------------------------
               If vRet = False Then
                  End
               Else
                  ' With vRet True the caller gets False back and can recover instead of the
                  ' program ending.
                  gFunAbreFechaBase = False
                  Exit Function
               End If
               '-----------------------------------
            End If
         End Try

         If gDtabaseName <> "" Then
            ' The last database is kept per install folder, because the registry section comes
            ' from gFunGetPath applied to the application directory.
            SaveSetting(My.Application.Info.Title, gFunGetPath(My.Application.Info.DirectoryPath), "Database", gDtabaseName)
         End If

         '-----

         lRes = WritePrivateProfileString("DataBase", "Server", gServerName, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

         ' The machine name is needed below as part of the access-log key.
         If gMachineName = "" Then
            gMachineName = gFunGetCurrentMachineName()
         End If

         '------------- DATABASE

         Dim vLstDB As String = ""
         ' The ini lists are read through a 255-character buffer. The API returns how many
         ' characters it copied, and Mid keeps just those.
         Dim vInBuff As String = Space(255)

         lRes = GetPrivateProfileString("DataBase", "DataBases", "", vInBuff, Len(vInBuff), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
         If lRes > 0 Then
            vLstDB = Mid(vInBuff, 1, lRes)
         End If
         ' Case-insensitive membership test on a list of semicolon-terminated names. The name is
         ' appended with its own semicolon only when it is absent. Example: with the list
         ' BASE1;BASE2; and database base2, BASE2; is found and nothing is written.
         If InStr(UCase(vLstDB), UCase(Trim(gDtabaseName)) & ";") = 0 Then
            vLstDB = vLstDB & Trim(gDtabaseName) & ";"
            lRes = WritePrivateProfileString("DataBase", "DataBases", vLstDB, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
         End If

         '------------- SERVERS

         Dim vLstServer As String = ""
         vInBuff = Space(255)

         lRes = GetPrivateProfileString("DataBase", "Servers", "", vInBuff, Len(vInBuff), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
         If lRes > 0 Then
            vLstServer = Mid(vInBuff, 1, lRes)
         End If
         ' The server list here and the user list below follow the same read, test and append
         ' steps as the database list.
         If InStr(UCase(vLstServer), UCase(Trim(gServerName)) & ";") = 0 Then
            vLstServer = vLstServer & Trim(gServerName) & ";"
            lRes = WritePrivateProfileString("DataBase", "Servers", vLstServer, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
         End If

         '------------- USERS

         Dim vLstUser As String = ""
         vInBuff = Space(255)

         lRes = GetPrivateProfileString("DataBase", "Users", "", vInBuff, Len(vInBuff), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
         If lRes > 0 Then
            vLstUser = Mid(vInBuff, 1, lRes)
         End If
         If InStr(UCase(vLstUser), UCase(Trim(gsUserId)) & ";") = 0 Then
            vLstUser = vLstUser & Trim(gsUserId) & ";"
            lRes = WritePrivateProfileString("DataBase", "Users", vLstUser, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
         End If

         '------------- CEP

         frmEntra.lblStatus.Text = "Abrindo o Banco de dados CEP"
         frmEntra.lblStatus.Refresh()
         'Testa se tem Cep
         lRes = GetPrivateProfileString("DataBase", "TemCEP", "1", vInBuff, Len(vInBuff), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
         ' TemCEP defaults to 1 when the key is missing, so a fresh installation tries the CEP
         ' catalog. Val turns the stored text into the flag.
         If lRes > 0 Then iRes = Val(Mid(vInBuff, 1, lRes))

         If iRes = 1 Then
            gFlaCep = True
            Try
               gDBCep = New SqlConnection(gConnectCep)
               gDBCep.Open()
            Catch ErrCep As Exception
               gFlaCep = False
               ' A failed CEP open writes TemCEP=0, so later logins skip the CEP catalog until
               ' that ini key changes.
               lRes = WritePrivateProfileString("DataBase", "TemCEP", "0", My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
            End Try
         Else
            gFlaCep = False
         End If

         'Começo

         vSQL = "sp_HelpUser"
         '---------------------------------------------------
         If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
            '--------------------------------------
            If vQuery.Read() Then
               gsCampoGroup = "GroupName"
               Try
                  ' gFunMostra calls GetOrdinal, which throws when the column does not exist, and
                  ' that throw is what selects RoleName. The probe therefore needs at least one
                  ' row; when sp_HelpUser returns none, gsCampoGroup keeps its previous value.
                  Dim lTest As String = gFunMostra(vQuery, "GroupName", "")
               Catch ex As Exception
                  gsCampoGroup = "RoleName"
               End Try
            End If
            '------------------------------------------------------------
            vQuery.Close()
         End If
         '---------------------------------------------------


         If Trim(UCase(gsUserId)) = "SA" Then
            ' sa is marked 0. Any other login starts at -1 and takes the UserID of the first row
            ' sp_helpuser returns for it.
            gnSeqUsu = 0
         Else
            gnSeqUsu = -1
            vSQL = "EXEC sp_helpuser '" & gFunTrataAspa(gsUserId) & "'"
            '---------------------------------------------------
            If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
               '--------------------------------------
               If vQuery.Read() Then
                  gnSeqUsu = vQuery.Item("UserID")
               End If
               '------------------------------------------------------------
               vQuery.Close()
               '------------------------------------------------------------

            End If
            '---------------------------------------------------
         End If

         'Termina

         frmEntra.lblStatus.Text = "Lendo os dados do usuário"
         frmEntra.lblStatus.Refresh()

         ' sa skips the SysFuncionario lookup, so its name, e-mail, phone and department fields
         ' keep whatever they held before.
         If gnSeqUsu <> 0 Then
            vSQL = ""
            vSQL = vSQL & "SELECT "
            vSQL = vSQL & "   SeqReg, "
            vSQL = vSQL & "   NomeComp, "
            vSQL = vSQL & "   EMailCom, "
            vSQL = vSQL & "   NumTelCom, "
            vSQL = vSQL & "   FlaEveCli, "
            vSQL = vSQL & "   IdeDep,  "
            vSQL = vSQL & "   SeqContaCont "
            vSQL = vSQL & "FROM "
            vSQL = vSQL & "   SysFuncionario "
            vSQL = vSQL & "WHERE "
            ' USERID is matched against the database user id taken from sp_helpuser. Str puts a
            ' leading space before positive numbers, which SQL ignores.
            vSQL = vSQL & "   USERID = " & Str(gnSeqUsu) & " "
            '---------------------------------------------------
            If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
               '--------------------------------------
               If vQuery.Read() Then
                  gnUserID = gFunMostra(vQuery, "SeqReg", -1)
                  gsNomFunComp = gFunMostra(vQuery, "NomeComp", "")
                  gsNomEMailFun = gFunMostra(vQuery, "EMailCom", "")
                  gsNumTelFun = gFunMostra(vQuery, "NumTelCom", "")
                  ' SeqContaCont is kept only in vCodUsuario, for the store check that runs after
                  ' the parameters load.
                  vCodUsuario = gFunMostra(vQuery, "SeqContaCont", -1)
                  gnFlaEveCli = gFunMostra(vQuery, "FlaEveCli", 0)
                  gnIdeDep = gFunMostra(vQuery, "IdeDep", 0)
               Else
                  ' A login with no SysFuncionario row gets gnUserID -1.
                  gnUserID = -1
               End If
               '------------------------------------------------------------
               vQuery.Close()
               '------------------------------------------------------------

            End If
            '---------------------------------------------------
         End If

        ' The query has no filter and no ORDER BY, so gCNPJ takes DocCGC from whichever SysEmpresa
        ' row the server returns first.
        vSQL = ""
        vSQL = vSQL & "SELECT "
        vSQL = vSQL & "   DocCGC "
        vSQL = vSQL & "FROM "
        vSQL = vSQL & "   SysEmpresa "
        '---------------------------------------------------
        If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
           '--------------------------------------
           If vQuery.Read() Then
              gCNPJ = gFunMostra(vQuery, "DocCGC", "")
           End If
           '------------------------------------------------------------
           vQuery.Close()
           '------------------------------------------------------------
        End If
        '---------------------------------------------------

        gWebGravaLog("Abriu OK:" & Err.Description)

         vSQL = "select getdate() as DtaNow"
         If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
            If vQuery.Read() Then
               ' The server's time, not the workstation clock, becomes the current date. A NULL
               ' falls back to Now.
               gDataCorrente = gFunMostra(vQuery, "DtaNow", Now)
            End If
            vQuery.Close()
         End If

         frmEntra.lblStatus.Text = "Carrega Parâmetros do Sistema"
         frmEntra.lblStatus.Refresh()

         ' This must run before the check below, which reads gParFilialCentral and
         ' gCodLojaCorrente from the loaded parameters.
         gSUB_PegaParametro()

         If gParFilialCentral = 2 Then
            ' In filial mode 2, a non-sa user may work only in the database whose current store
            ' code equals the user's SeqContaCont. Example: store 1 with SeqContaCont 3 shows the
            ' message and ends the program. A user with no SysFuncionario row has 0 and is blocked
            ' unless the store code is 0.
            If gCodLojaCorrente <> vCodUsuario And gnSeqUsu <> 0 Then
               MsgBox("Você não está autorizado a trabalhar neste Banco de Dados(" & Trim(gCodLojaCorrente) & ", " & Trim(vCodUsuario) & ")")
               End
            End If
         End If

         ' Only sa runs the upgrade steps, whose role and GRANT statements need administrative
         ' rights, and the city and country imports.
         If gnSeqUsu = 0 Then
            frmEntra.lblStatus.Text = "Atualizando o Banco de Dados"
            frmEntra.lblStatus.Refresh()
            gSUB_TrataVersao()
            gSubCarregaArqCidade()
            gSubCarregaArqPais()
         End If

         frmEntra.lblStatus.Text = "Carregando arquivos de impressão"
         frmEntra.lblStatus.Refresh()
         ' Print layouts are loaded on every login, not only for sa.
         gSubCarregaArqImpressao()

         frmEntra.lblStatus.Text = "Gravando Log de acesso"
         frmEntra.lblStatus.Refresh()

         vSQL = ""
         ' SysLogAcesso holds one row per program and machine, keyed by the assembly name and
         ' machine name joined by a backslash. An existing row is overwritten with the new user,
         ' entry time, cleared exit time, path and version. A new row gets only the key, user and
         ' times, so path and version appear from the second login on.
         vSQL = vSQL & "IF EXISTS (SELECT * FROM SysLogAcesso WHERE MachineName = '" & My.Application.Info.AssemblyName & "\" & gMachineName & "') "
         vSQL = vSQL & "   UPDATE "
         vSQL = vSQL & "      SysLogAcesso "
         vSQL = vSQL & "   SET "
         vSQL = vSQL & "      UserID     = '" & gFunTrataAspa(gsUserId) & "',  "
         vSQL = vSQL & "      DtaEnt     = getdate(),  "
         vSQL = vSQL & "      DtaSai     = NULL, "
         vSQL = vSQL & "      PathName   = '" & gFunTrataAspa(Mid(My.Application.Info.DirectoryPath, 1, 255)) & "', "
         vSQL = vSQL & "      versao     = '" & gsVersionExt & "' "
         vSQL = vSQL & "   WHERE "
         vSQL = vSQL & "      MachineName = '" & My.Application.Info.AssemblyName & "\" & gMachineName & "' "
         vSQL = vSQL & "ELSE "
         vSQL = vSQL & "   INSERT INTO SysLogAcesso "
         vSQL = vSQL & "   ( "
         vSQL = vSQL & "      MachineName ,  "
         vSQL = vSQL & "      UserID ,  "
         vSQL = vSQL & "      DtaEnt ,  "
         vSQL = vSQL & "      DtaSai  "
         vSQL = vSQL & "   ) VALUES  "
         vSQL = vSQL & "   ( "
         vSQL = vSQL & "      '" & My.Application.Info.AssemblyName & "\" & gMachineName & "' ,  "
         vSQL = vSQL & "      '" & gFunTrataAspa(gsUserId) & "' ,  "
         vSQL = vSQL & "      getdate() ,  "
         vSQL = vSQL & "      NULL  "
         vSQL = vSQL & "   )  "

         If gFunExecutaSQL(vSQL) = False Then
            ' A failed log write only shows the hint, and the login continues.
            MsgBox("Deve-se entrar com a senha do usuário sa para evitar esta mensagem")
         End If

      Else

         ' Close path: stamps the exit time on the same machine row, then closes gdbsys and, when
         ' it is open, gDBCep.
         vSQL = ""
         vSQL = vSQL & "IF EXISTS (SELECT * FROM SysLogAcesso WHERE MachineName = '" & My.Application.Info.AssemblyName & "\" & gMachineName & "') "
         vSQL = vSQL & "   UPDATE "
         vSQL = vSQL & "      SysLogAcesso "
         vSQL = vSQL & "   SET "
         vSQL = vSQL & "      DtaSai = getdate() "
         vSQL = vSQL & "   WHERE "
         vSQL = vSQL & "      MachineName = '" & My.Application.Info.AssemblyName & "\" & gMachineName & "' "
         gFunExecutaSQL(vSQL)

         gdbsys.Close()
         If gFlaCep Then
            gDBCep.Close()
         End If

      End If

   End Function

   ''' <summary>
   ''' Schema upgrade for the sa login. It seeds one group and one company when those tables are
   ''' empty, runs the numbered upgrade steps in order, and then grants the Operador role rights on
   ''' whatever those steps created.
   ''' </summary>
   Sub gSUB_TrataVersao()

      Dim sSql As String = ""

      sSql = sSql & "IF NOT EXISTS(SELECT * FROM SysGrupoEconomico) " & vbNewLine
      sSql = sSql & "   INSERT INTO SysGrupoEconomico "
      sSql = sSql & "      (CodGrp, NomGrp) "
      sSql = sSql & "   VALUES "
      sSql = sSql & "      ('0001', 'Grupo Economico') "
      gFunExecutaSQL(sSql)

      sSql = ""
      sSql = sSql & "IF NOT EXISTS(SELECT * FROM SysEmpresa) " & vbNewLine
      sSql = sSql & "   INSERT INTO SysEmpresa "
      sSql = sSql & "      (CodEmp, SeqGrp, NomEmp) "
      sSql = sSql & "   VALUES "
      sSql = sSql & "      ('0001', 1, 'Empresa') "
      gFunExecutaSQL(sSql)

      ' The flag is cleared here so it reports only failures of the steps that follow.
      gFlaErroAtualiza = False
      ' The upgrade steps run in ascending order, and all of them run before the permission pass.
      mSubAtualizaDB14()

      mSubAtualizaDB15()

      mSubAtualizaDB16()

      '---------------------------------------------------------
      '---------------------------------------------------------
      '---------------------------------------------------------
      frmEntra.lblStatus.Text = "Verificando habilitação"
      frmEntra.lblStatus.Refresh()
      '---------------------------------------------------------
      mSubVerificaHabilitacao()

   End Sub

   ''' <summary>
   ''' Loads the parameter cache, then reads each setting into its global through gFunPegaParametro,
   ''' which inserts any missing name with the given default, so a new database gets its
   ''' SysParametro rows on its first login. Val turns numeric settings into numbers and gives 0 for
   ''' text that does not start with a number.
   ''' </summary>
   Sub gSUB_PegaParametro()

      '---------------------------------------------------------
      '---------------------------------------------------------
      '---------------------------------------------------------
      frmEntra.lblStatus.Text = "Carregando Parametros"
      frmEntra.lblStatus.Refresh()
      '---------------------------------------------------------
      gSubCargaParametro()
      '---------------------------------------------------------
      '---------------------------------------------------------
      '---------------------------------------------------------
      gParConciliaAuto = Val(gFunPegaParametro("gParConciliaAuto", "-1"))
      gParModoExtrato = Val(gFunPegaParametro("gParModoExtrato", "0"))
      gParPreencheValorAuto = Val(gFunPegaParametro("gParPreencheValorAuto", "1"))
      ' Val always reads a dot as the decimal point, whatever the locale, so decimal settings such
      ' as 0.38 must be stored with a dot.
      gParAliCPMF = Val(gFunPegaParametro("gParAliCPMF", "0.38"))
      gParTipoFavorPF = Val(gFunPegaParametro("gParTipoFavorPF", "0"))
      gParGravaEventoSys = Val(gFunPegaParametro("gParGravaEventoSys", "0"))
      gParLockClienteVend = Val(gFunPegaParametro("gParLockClienteVend", "0"))
      gParClientePedVdaAll = Val(gFunPegaParametro("gParClientePedVdaAll", "0"))
      gParFilialCentral = Val(gFunPegaParametro("gParFilialCentral", "0"))
      gParDominio = (gFunPegaParametro("gParDominio", ""))
      gParSyncTotal = Val(gFunPegaParametro("gParSyncTotal", "0"))
      gsDirDOC = gFunPegaParametro("gsDirDOC", "")
      '-----------------
      gsDirPV = gFunPegaParametro("gsDirPV", "")
      '-----------------
      gsDirBibImag = gFunPegaParametro("gsDirBibImag", "")
      ' A non-empty folder gets a closing separator that matches its style, since any forward
      ' slash selects /. Example: C:\Img becomes C:\Img\, while //srv/img becomes //srv/img/.
      If Right(gsDirBibImag, 1) <> "\" And Right(gsDirBibImag, 1) <> "/" And Trim(gsDirBibImag) <> "" Then
         If InStr(gsDirBibImag, "/") > 0 Then
            gsDirBibImag = gsDirBibImag & "/"
         Else
            gsDirBibImag = gsDirBibImag & "\"
         End If
      End If
      '-----------------
      gsFormatoCodExt = gFunPegaParametro("gsFormatoCodExt", "9.9.9.9.9999")
      gCodRedFree = gFunPegaParametro("gCodRedFree", "0")
      gModoDCInv = gFunPegaParametro("gModoDCInv", "1")

      ' Val also accepts &H hexadecimal text, so colour settings can be stored in that form.
      gCorFundoLbl = (Val(gFunPegaParametro("gCorFundoLbl", "&H0&")))
      gCorLetraLbl = (Val(gFunPegaParametro("gCorLetraLbl", "&HFFFFFF")))
      gCorLetraInc = (Val(gFunPegaParametro("gCorLetraInc", "255")))
      gCorCxaBack = (Val(gFunPegaParametro("gCorCxaBack", "255")))
      gCorCxaLista1 = (Val(gFunPegaParametro("gCorCxaLista1", "&H00FFFFFF&")))
      gCorCxaLista2 = (Val(gFunPegaParametro("gCorCxaLista2", "&H00ECFFEC&")))
      gParGrupo = (Val(gFunPegaParametro("gParGrupo", "0")))
      gModoContaContabil = Val(gFunPegaParametro("gModoContaContabil", "0"))
      gCtbExportaArq = Val(gFunPegaParametro("gCtbExportaArq", "0"))
      gExpArqSADIC = Val(gFunPegaParametro("gExpArqSADIC", "0"))
      If gModoContaContabil Then
         ' In accounting mode, gModoContabDiar records whether SysMovItem has a SeqAlt column;
         ' gFunVerificaCampo returns 1 when it does.
         If gFunVerificaCampo("T", gdbsys, "SysMovItem", "SeqAlt") = 1 Then
            gModoContabDiar = 1
         Else
            gModoContabDiar = 0
         End If
      End If

      gParCompraContabil = Val(gFunPegaParametro("gParCompraContabil", "0"))
      gParSepMaterial = Val(gFunPegaParametro("gParSepMaterial", "0"))
      gDigVerCodRed = Val(gFunPegaParametro("gDigVerCodRed", "0"))
      'Estoque-----------------------
      gCodLojaCorrente = Val(gFunPegaParametro("gCodLojaCorrente", "1"))
      gMultiEmpresa = Val(gFunPegaParametro("gMultiEmpresa", "0"))
      gUnificaEstoque = Val(gFunPegaParametro("gUnificaEstoque", "0"))
      gParMultMoeda = Val(gFunPegaParametro("gParMultMoeda", "0"))
      gQtdDiaEfetiv = Val(gFunPegaParametro("gQtdDiaEfetiv", "30"))
      gParFatDtaEmi = Val(gFunPegaParametro("gParFatDtaEmi", "0"))
      '------------------------------
      gParNomeCustomizado = Val(gFunPegaParametro("gParNomeCustomizado", "0"))
      ' The custom labels are read, and created with their defaults, only when the flag is 1.
      ' Otherwise fixed labels are used and those parameter rows are not created.
      If gParNomeCustomizado = 1 Then
         gParNomeConta = gFunPegaParametro("gParNomeConta", "Conta")
         gParNomeSubConta = gFunPegaParametro("gParNomeSubConta", "Sub-Conta")
         gParNomeClasse = gFunPegaParametro("gParNomeClasse", "Classe")
         gParNomeSubClasse = gFunPegaParametro("gParNomeSubClasse", "Sub-Classe")
         '-----------------------------------------------
         gParNomeContaAbrev = gFunPegaParametro("gParNomeContaAbrev", "Conta")
         gParNomeSubContaAbrev = gFunPegaParametro("gParNomeSubContaAbrev", "Sub-Conta")
         gParNomeClasseAbrev = gFunPegaParametro("gParNomeClasseAbrev", "Classe")
         gParNomeSubClasseAbrev = gFunPegaParametro("gParNomeSubClasseAbrev", "Sub-Classe")
      Else
         gParNomeConta = "Conta"
         gParNomeSubConta = "Sub-Conta"
         gParNomeClasse = "Classe"
         gParNomeSubClasse = "Sub-Classe"
         '------------------
         gParNomeContaAbrev = "Conta"
         gParNomeSubContaAbrev = "Sub"
         gParNomeClasseAbrev = "Classe"
         gParNomeSubClasseAbrev = "Sub-Classe"
      End If

      gParCheckPV = Val(gFunPegaParametro("gParCheckPV", "0"))
      gParCodigoDocEntObrig = Val(gFunPegaParametro("gParCodigoDocEntObrig", "-1"))
      gParProcDinMatEnt = Val(gFunPegaParametro("gParProcDinMatEnt", "2"))
      gParPedCompraSimples = Val(gFunPegaParametro("gParPedCompraSimples", "0"))
      gParBaixaNF = Val(gFunPegaParametro("gParBaixaNF", "0"))
      '-----------------------
      ' '-------Saida
      '-----------------------
      gParProcDinMatSai = Val(gFunPegaParametro("gParProcDinMatSai", "2"))
      gParAutoIncMatSai = Val(gFunPegaParametro("gParAutoIncMatSai", "-1"))
      gParVerificaQtde = Val(gFunPegaParametro("gParVerificaQtde", "2"))
      gParVerificaQtdePed = Val(gFunPegaParametro("gParVerificaQtdePed", "0"))
      gParCodSubCtaLigCta = Val(gFunPegaParametro("gParCodSubCtaLigCta", "-1"))
      gParGeraNF = Val(gFunPegaParametro("gParGeraNF", "0"))
      gParBaixaVenda = Val(gFunPegaParametro("gParBaixaVenda", "0"))
      gParBaixaAutoPV = Val(gFunPegaParametro("gParBaixaAutoPV", "0"))
      gParBaixaAutoNF = Val(gFunPegaParametro("gParBaixaAutoNF", "0"))
      gParBaixaAutoNFCe = Val(gFunPegaParametro("gParBaixaAutoNFCe", "0"))
      gParFatorNota = Val(gFunPegaParametro("gParFatorNota", "0"))
      gParShowObsCom = Val(gFunPegaParametro("gParShowObsCom", "0"))
      gParMulEmpresaNFe = Val(gFunPegaParametro("gParMulEmpresaNFe", "0"))
      gParFuncNota = Val(gFunPegaParametro("gParFuncNota", "0"))
      gParVlrUniLockDev = Val(gFunPegaParametro("gParVlrUniLockDev", "1"))
      gParCoefErroSaida = Val(gFunPegaParametro("gParCoefErroSaida", "0"))
      gParEstoqueTmp = Val(gFunPegaParametro("gParEstoqueTmp", "0"))
      gParProdFrac = Val(gFunPegaParametro("gParProdFrac", "0"))
      'Parâmetros de estoque para contabilidade-----------------------
      gParCPCodSubcObr = Val(gFunPegaParametro("gParCPCodSubcObr", "0"))
      gParCPCodContObr = Val(gFunPegaParametro("gParCPCodContObr", "0"))
      gParCPCodHistObr = Val(gFunPegaParametro("gParCPCodHistObr", "0"))
      gParCPCodBudgObr = Val(gFunPegaParametro("gParCPCodBudgObr", "0"))
      gParCPCodFornObr = Val(gFunPegaParametro("gParCPCodFornObr", "0"))
      gParCodAtvObr = Val(gFunPegaParametro("gParCodAtvObr", "0"))
      '------------------------------------
      gParCPDigBudgObr = Val(gFunPegaParametro("gParCPDigBudgObr", "0"))
      gParCPDigHisgObr = Val(gFunPegaParametro("gParCPDigHisgObr", "0"))
      gParCPDigCtagObr = Val(gFunPegaParametro("gParCPDigCtagObr", "0"))
      '-----------------------------------
      If gFunPegaHabilitacao("TABLOG") Then
         ' Each Cad setting is read only when the user holds the matching activity. Without it,
         ' the setting is forced to 0 and its row is neither read nor created. sa passes every one
         ' of these checks, because gFunPegaHabilitacao returns True for it.
         gParCPCodContCad = Val(gFunPegaParametro("gParCPCodContCad", "-1"))
      Else
         gParCPCodContCad = 0
      End If
      '-----------------------------------
      If gFunPegaHabilitacao("TABSUB") Then
         gParCPCodSubcCad = Val(gFunPegaParametro("gParCPCodSubcCad", "-1"))
      Else
         gParCPCodSubcCad = 0
      End If
      '-----------------------------------
      If gFunPegaHabilitacao("TABHIS") Then
         gParCPCodHistCad = Val(gFunPegaParametro("gParCPCodHistCad", "-1"))
      Else
         gParCPCodHistCad = 0
      End If
      '-----------------------------------
      If gFunPegaHabilitacao("TABBDG") Then
         gParCPCodBudgCad = Val(gFunPegaParametro("gParCPCodBudgCad", "-1"))
      Else
         gParCPCodBudgCad = 0
      End If
      '-----------------------------------
      If gFunPegaHabilitacao("TABATV") Then
         gParCodAtvCad = Val(gFunPegaParametro("gParCodAtvCad", "0"))
      Else
         gParCodAtvCad = 0
      End If
      '-----------------------------------
      gParCPCodFornCad = Val(gFunPegaParametro("gParCPCodFornCad", "-1"))
      '-----
      gParCPContProcura = Val(gFunPegaParametro("gParCPContProcura", "-1"))
      gParCPSubcProcura = Val(gFunPegaParametro("gParCPSubcProcura", "-1"))
      gParCPDescProcura = Val(gFunPegaParametro("gParCPDescProcura", "-1"))
      gParCPHistProcura = Val(gFunPegaParametro("gParCPHistProcura", "-1"))
      gParCPBudgProcura = Val(gFunPegaParametro("gParCPBudgProcura", "-1"))
      gParCPFornProcura = Val(gFunPegaParametro("gParCPFornProcura", "-1"))
      gParCPFornObriga = Val(gFunPegaParametro("gParCPFornObriga", "0"))
      gParAtvProcura = Val(gFunPegaParametro("gParAtvProcura", "-1"))
      'Parâmetros de estoque para contabilidade-----------------------
      gParCodigoClienteCGC = Val(gFunPegaParametro("gParCodigoClienteCGC", "-1"))
      gParCodigoCGCDuplicado = Val(gFunPegaParametro("gParCodigoCGCDuplicado", "0"))
      gParNomeFantDuplicado = Val(gFunPegaParametro("gParNomeFantDuplicado", "0"))
      gParCodigoClienteFormato = gFunPegaParametro("gParCodigoClienteFormato", "9999999/9999-99")
      gParCodigoClienteAutoInc = gFunPegaParametro("gParCodigoClienteAutoInc", "0")
      gParCodigoFornecedorObrig = Val(gFunPegaParametro("gParCodigoFornecedorObrig", "0"))
      gParCodigoFornecedorCGC = Val(gFunPegaParametro("gParCodigoFornecedorCGC", "-1"))
      gParCodigoFornecedorFormato = gFunPegaParametro("gParCodigoFornecedorFormato", "9999999/9999-99")
      gParMoedaVenda = gFunPegaParametro("gParMoedaVenda", "")
      gParVendaMoeda = gFunPegaParametro("gParVendaMoeda", "0")
      gParEntraCotacao = gFunPegaParametro("gParEntraCotacao", "0")
      gParCodigoFreteFormato = gFunPegaParametro("gParCodigoFreteFormato", "")
      'Parametros do Estoque
      gParCodigoMaterialFormato = gFunPegaParametro("gParCodigoMaterialFormato", "999999")
      gParCodigoSubMatFormato = gFunPegaParametro("gParCodigoSubMatFormato", "99")
      gParPrecoM2 = gFunPegaParametro("gParPrecoM2", "0")
      gParPrecoCX = gFunPegaParametro("gParPrecoCX", "0")
      gParCodigoMaterialNovo = gFunPegaParametro("gParCodigoMaterialNovo", "9999")
      gParDigVerCodMaterial = Val(gFunPegaParametro("gParDigVerCodMaterial", "-1"))
      gParCodMatCodFam = Val(gFunPegaParametro("gParCodMatCodFam", "0"))
      gParCodMatInt = Val(gFunPegaParametro("gParCodMatInt", "0"))
      gParSubProduto = Val(gFunPegaParametro("gParSubProduto", "0"))
      gParSubProdutoInc = Val(gFunPegaParametro("gParSubProdutoInc", "0"))
      gParSubProdutoLote = Val(gFunPegaParametro("gParSubProdutoLote", "0"))
      gParLoteAuto = Val(gFunPegaParametro("gParLoteAuto", "0"))
      gParPrecoSubProd = Val(gFunPegaParametro("gParPrecoSubProd", "0"))
      gParMostraEstqMin = Val(gFunPegaParametro("gParMostraEstqMin", "0"))
      gParMostraEstFis = Val(gFunPegaParametro("gParMostraEstFis", "0"))
      gParOrcaVenda = Val(gFunPegaParametro("gParOrcaVenda", "-1"))
      gParEmpPedDef = Val(gFunPegaParametro("gParEmpPedDef", "0"))
      gParConsMovNF = Val(gFunPegaParametro("gParConsMovNF", "0"))
      gParConsMovNFData = gFunPegaParametro("gParConsMovNFData", "20100101")
      gParDescEspecial = gFunPegaParametro("gParDescEspecial", "0")
      gParDescMax = Val(gFunPegaParametro("gParDescMax", "30"))
      gParValorFixoOutros = gFunPegaParametro("gParValorFixoOutros", "0")
      gParDescMax = Val(gFunPegaParametro("gParDescMax", "30"))
      gParCodigoMaterialAuto = gFunPegaParametro("gParCodigoMaterialAuto", "0")
      gParCompProduto = gFunPegaParametro("gParCompProduto", "0")
      gParCompProdutoAdv = gFunPegaParametro("gParCompProdutoAdv", "0")
      gParQtdLinNF = gFunPegaParametro("gParQtdLinNF", "24")
      gParCalFamilia = gFunPegaParametro("gParCalFamilia", "0")
      gParAutoCalcVlrMed = gFunPegaParametro("gParAutoCalcVlrMed", "0")
      gParCalcImposto = gFunPegaParametro("gParCalcImposto", "0")
      gParFatBanco = gFunPegaParametro("gParFatBanco", "0")
      gParCodigoHistorico = gFunPegaParametro("gParCodigoHistorico", "9999")
      gParCodigoCentroCusto = gFunPegaParametro("gParCodigoCentroCusto", "9999")
      gParCodigoSubCentroCusto = gFunPegaParametro("gParCodigoSubCentroCusto", "9999")
      gParSubConta = Val(gFunPegaParametro("gParSubConta", "-1"))
      '-----------------------------
      gParCodigoFamilia = gFunPegaParametro("gParCodigoFamilia", "99")
      gParCodigoFamiliaAuto = Val(gFunPegaParametro("gParCodigoFamiliaAuto", "0"))
      '------------------------
      gParChequePreConc = Val(gFunPegaParametro("gParChequePreConc", "-1"))
      gParMatCasaDecVend = Val(gFunPegaParametro("gParMatCasaDecVend", "2"))
      gParMatCasaDecComp = Val(gFunPegaParametro("gParMatCasaDecComp", "2"))
      gParMatCasaDecCompUS = Val(gFunPegaParametro("gParMatCasaDecCompUS", "2"))
      gParMatCasaDecFunc = Val(gFunPegaParametro("gParMatCasaDecFunc", "2"))
      ' The cache compares upper-cased names, so this key still finds its row despite its
      ' different letter case. A new row would be stored with the case written here.
      gParMatMinZero = Val(gFunPegaParametro("gParmatMinZero", "0"))
      gParVenCasaDec = Val(gFunPegaParametro("gParVenCasaDec", "2"))
      gParQtdCasaDec = Val(gFunPegaParametro("gParQtdCasaDec", "2"))
      gParQtdCasaDecECF = Val(gFunPegaParametro("gParQtdCasaDecECF", "0"))
      gParICMCasaDec = Val(gFunPegaParametro("gParICMCasaDec", "1"))
      gParQtdComCasaDec = Val(gFunPegaParametro("gParQtdComCasaDec", "6"))
      gParCodBarra = gFunPegaParametro("gParCodBarra", "1")
      gParRecModoSimples = Val(gFunPegaParametro("gParRecModoSimples", "-1"))
      gParCondPagFree = Val(gFunPegaParametro("gParCondPagFree", "0"))
      gParCentroConta = gFunPegaParametro("gParCentroConta", "0")
      gParCodTraFormato = gFunPegaParametro("gParCodTraFormato", "000")
      gParCodTraAuto = gFunPegaParametro("gParCodTraAuto", "1")
      gParGeraFatExc = gFunPegaParametro("gParGeraFatExc", "0")
      gParRecalcVlrVenda = gFunPegaParametro("gParRecalcVlrVenda", "0")
      gParEntViaNF = gFunPegaParametro("gParEntViaNF", "0")
      gParModoVenda = gFunPegaParametro("gParModoVenda", "0")
      gParNFeMult = gFunPegaParametro("gParNFeMult", "0")
      gParPedVendaFormato = gFunPegaParametro("gParPedVendaFormato", "0000000000")
      gPagOrcHidden = gFunPegaParametro("gPagOrcHidden", "0")
      gParVendedorAuto = gFunPegaParametro("gParVendedorAuto", "0")
      gParMultVendedor = gFunPegaParametro("gParMultVendedor", "0")
      gParQtdVendedor = gFunPegaParametro("gParQtdVendedor", "2")
      gParComissItem = gFunPegaParametro("gParComissItem", "0")
      gParLockVendedor = gFunPegaParametro("gParLockVendedor", "0")
      gParComissPed = gFunPegaParametro("gParComissPed", "0")
      gParVerComissPed = gFunPegaParametro("gParVerComissPed", "0")
      gParIPIPedVenda = gFunPegaParametro("gParIPIPedVenda", "-1")
      gParDelPedVenda = gFunPegaParametro("gParDelPedVenda", "-1")
      gParLockPedVenda = gFunPegaParametro("gParLockPedVenda", "0")
      gParLblVendedor1 = gFunPegaParametro("gParLblVendedor1", "")
      gParLblVendedor2 = gFunPegaParametro("gParLblVendedor2", "")
      gParLblVendedor3 = gFunPegaParametro("gParLblVendedor3", "")
      gParLockIPI = gFunPegaParametro("gParLockIPI", "0")
      gParCodRepetido = gFunPegaParametro("gParCodRepetido", "0")
      gParVlrUnitLock = gFunPegaParametro("gParVlrUnitLock", "0")
      gParVlrMaxUnlock = gFunPegaParametro("gParVlrMaxUnlock", "0")
      gParFinTAC = gFunPegaParametro("gParFinTAC", "0")
      gParStPriParcela = gFunPegaParametro("gParStPriParcela", "0")
      gParVendUnico = gFunPegaParametro("gParVendUnico", "0")
      gParCtaFrete = gFunPegaParametro("gParCtaFrete", "")
      gParFreteEsp = gFunPegaParametro("gParFreteEsp", "")
      gParFreteQtd = Val(gFunPegaParametro("gParFreteQtd", "0"))
      '-----
      gParContaCliAuto = gFunPegaParametro("gParContaCliAuto", "0")
      gParColLocal = Val(gFunPegaParametro("gParColLocal", "0"))
      gParPedVendaDepto = gFunPegaParametro("gParPedVendaDepto", "0")
      '-----
      gParRestricao01 = gFunPegaParametro("gParRestricao01", "0")
      gParRestricao02 = gFunPegaParametro("gParRestricao02", "0")
      gParRestricao03 = gFunPegaParametro("gParRestricao03", "0")
      gParRestricao04 = gFunPegaParametro("gParRestricao04", "0")
      gParRestricao05 = gFunPegaParametro("gParRestricao05", "0")
      gParRestricao06 = gFunPegaParametro("gParRestricao06", "0")
      gParRestricao07 = gFunPegaParametro("gParRestricao07", "0")
      gParRestricao08 = gFunPegaParametro("gParRestricao08", "0")
      gParPedVdaAutor = gFunPegaParametro("gParPedVdaAutor", "0")
      '-----
      gParDesFinVenda = gFunPegaParametro("gParDesFinVenda", "1")
      gParNosNumSer = gFunPegaParametro("gParNosNumSer", "0")
      gParQtdDiaVal = gFunPegaParametro("gParQtdDiaVal", "30")
      gParModoFat = gFunPegaParametro("gParModoFat", "-1")
      gParCodBarraSeq = gFunPegaParametro("gParCodBarraSeq", "0")
      gParCalcSubstTrib = gFunPegaParametro("gParCalcSubstTrib", "0")
      '------------------------------------------------------------------------------------------------
      gParSTConsumidor = gFunPegaParametro("gParSTConsumidor", "0")
      gParCalcSTFator = Val(gFunPegaParametro("gParCalcSTFator", "0"))
      gParObsCfop = gFunPegaParametro("gParObsCfop", "-1")
      '------------------------------------------------------------------------------------------------
      gParNaoRatDesc = gFunPegaParametro("gParNaoRatDesc", "0")
      gParEmailAutoNFe = gFunPegaParametro("gParEmailAutoNFe", "0")
      gParPagtoValorItem = gFunPegaParametro("gParPagtoValorItem", "0")
      '-----------------------------------------------------------------------
      Dim vSQL As String = ""
      Dim vQuery As SqlClient.SqlDataReader = Nothing

      ' The default for gParPedParcela depends on the data: when no row exists yet, it is -1 if
      ' StMovPedMeio has any row and 0 otherwise. The table is probed directly because
      ' gFunPegaParametro would insert a default on a miss before that choice could be made.
      vSQL = vSQL & "SELECT * FROM SysParametro WHERE Parametro = 'gParPedParcela' "
      If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
         If vQuery.Read Then
            ' The row exists, so the cache lookup returns its value and the default given here is
            ' not used.
            gParPedParcela = gFunPegaParametro("gParPedParcela", "0")
            vQuery.Close()
         Else
            vQuery.Close()
            vSQL = "" : vSQL = vSQL & "SELECT * FROM StMovPedMeio "
            If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
               If vQuery.Read Then
                  vQuery.Close()
                  gParPedParcela = gFunPegaParametro("gParPedParcela", "-1")
               Else
                  vQuery.Close()
                  gParPedParcela = gFunPegaParametro("gParPedParcela", "0")
               End If
            End If
         End If
      End If


      '-----------------------------------------------------------------------
      gParVarigTravel = Val(gFunPegaParametro("gParVarigTravel", "0"))
      '-------------------------------------------------------------------------------------------
      ' '----Utiliza o arquivo ICMS01.CSV para calculo da substituicao tributaria
      gParFlaJNG = Val(gFunPegaParametro("gParFlaJNG", "0"))
      '-------------------------------------------------------------------------------------------
      ' '----Calcula o fator do icms no preco de venda 
      gParFlaTIARA = Val(gFunPegaParametro("gParFlaTIARA", "0"))
      '-------------------------------------------------------------------------------------------
      gnFlaHI = Val(gFunPegaParametro("gnFlaHI", "0"))
      '-----------------------------------
      gParPedCompraContab = Val(gFunPegaParametro("gParPedCompraContab", "0"))
      gParPedCompraGrade = Val(gFunPegaParametro("gParPedCompraGrade", "0"))
      gParQtdMesDev = Val(gFunPegaParametro("gParQtdMesDev", "12"))
      gsDirDocCentral = gFunPegaParametro("gsDirDocCentral", "")
      gParNFeCasaDecQtd = Val(gFunPegaParametro("gParNFeCasaDecQtd", "0"))
      '------------------------------------------
      '------------------------------------------
      '------------------------------------------
      gParSPEDPisCofins = Val(gFunPegaParametro("gParSPEDPisCofins", "0"))
      gParSintegra = Val(gFunPegaParametro("gParSintegra", "0"))
      gParSPEDEstTemp = Val(gFunPegaParametro("gParSPEDEstTemp", "0"))
      '------------------------------------------
      gParNFeCpaImpForn = Val(gFunPegaParametro("gParNFeCpaImpForn", "0"))
      gParNFeCpaEntAuto = Val(gFunPegaParametro("gParNFeCpaEntAuto", "0"))
      gParHabUniNFe = Val(gFunPegaParametro("gParHabUniNFe", "0"))
      gParGrupoEmp = gFunPegaParametro("gParGrupoEmp", "00")
      gParPerSenhaLoja = gFunPegaParametro("gParPerSenhaLoja", "S")
      gsOmie_app_key = gFunPegaParametro("gsOmie_app_key", "")
      gsOmie_app_secret = gFunPegaParametro("gsOmie_app_secret", "")

      gParHidCodRefLisProd = gFunPegaParametro("gParHidCodRefLisProd", "0")

      '------------------------------------------
      '------------------------------------------
      '------------------------------------------
   End Sub

   ''' <summary>
   ''' Returns 1 when the user table rsNomeTB has a column (Tipo T) or an index (Tipo I) named
   ''' rsNomeCampo, and 0 otherwise. Any other Tipo leaves the query text empty, the command fails
   ''' inside gSubOpenDynaset, and the function returns 0.
   ''' </summary>
   Function gFunVerificaCampo(Tipo As String, rDBNomeDB As SqlClient.SqlConnection, rsNomeTB As String, rsNomeCampo As String) As Integer

      Dim vSQL As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing
      '-----------------------------------

      If Tipo = "T" Then
         vSQL = vSQL & "SELECT "
         vSQL = vSQL & "   * "
         vSQL = vSQL & "FROM "
         vSQL = vSQL & "   SysColumns "
         vSQL = vSQL & "   LEFT JOIN SysObjects "
         vSQL = vSQL & "     ON SysObjects.ID = SysColumns.ID  "
         vSQL = vSQL & "WHERE "
         vSQL = vSQL & "   SysObjects.Type = 'U' AND "
         vSQL = vSQL & "   SysObjects.Name = '" & rsNomeTB & "' AND "
         vSQL = vSQL & "   SysColumns.Name = '" & rsNomeCampo & "' "
      ElseIf Tipo = "I" Then
         vSQL = vSQL & "SELECT "
         vSQL = vSQL & "   * "
         vSQL = vSQL & "FROM  "
         vSQL = vSQL & "   SysIndexes"
         vSQL = vSQL & "   LEFT JOIN SysObjects"
         vSQL = vSQL & "     ON SysObjects.ID = SysIndexes.ID "
         vSQL = vSQL & "WHERE"
         vSQL = vSQL & "   SysObjects.Type = 'U' AND "
         vSQL = vSQL & "   SysObjects.Name = '" & rsNomeTB & "' AND "
         vSQL = vSQL & "   SysIndexes.Name = '" & rsNomeCampo & "'    "
      End If
      '--------------------------------------
      If gSubOpenDynaset(rDBNomeDB, vSQL, vQuery) Then
         If vQuery.Read() Then
            gFunVerificaCampo = 1
         Else
            gFunVerificaCampo = 0
         End If
         vQuery.Close()
      End If

   End Function

   ''' <summary>
   ''' Returns SysColumns.length, the size in bytes, so an nvarchar(50) column gives 100 and a
   ''' varchar(50) column gives 50. A missing column gives 0.
   ''' </summary>
   Function gFunVerificaTamanho(vConnect As SqlClient.SqlConnection, rsNomeTB As String, rsNomeCampo As String) As Integer

      Dim vSQL As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing

      vSQL = ""
      vSQL = vSQL & "SELECT "
      vSQL = vSQL & "   SysColumns.length AS Tamanho "
      vSQL = vSQL & "FROM "
      vSQL = vSQL & "   SysColumns "
      vSQL = vSQL & "   LEFT JOIN SysObjects "
      vSQL = vSQL & "     ON SysObjects.ID = SysColumns.ID  "
      vSQL = vSQL & "WHERE "
      vSQL = vSQL & "   SysObjects.Type = 'U' AND "
      vSQL = vSQL & "   SysObjects.Name = '" & rsNomeTB & "' AND "
      vSQL = vSQL & "   SysColumns.Name = '" & rsNomeCampo & "' "
      If gSubOpenDynaset(vConnect, vSQL, vQuery) Then
         If vQuery.Read() Then
            ' The alias is Tamanho but the lookup asks for tamanho. GetOrdinal falls back to a
            ' case-insensitive match, so the column is still found.
            gFunVerificaTamanho = gFunMostra(vQuery, "tamanho", 0)
         Else
            gFunVerificaTamanho = 0
         End If
         vQuery.Close()
      End If

   End Function

   ''' <summary>
   ''' Returns the collation name of a column. It returns an empty string when the column is missing
   ''' or has no collation, as with numeric columns.
   ''' </summary>
   Function gFunVerificaColletion(vConnect As SqlClient.SqlConnection, rsNomeTB As String, rsNomeCampo As String) As String

      Dim vSQL As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing

      vSQL = ""
      vSQL = vSQL & "SELECT "
      vSQL = vSQL & "   SysColumns.collation "
      vSQL = vSQL & "FROM "
      vSQL = vSQL & "   SysColumns "
      vSQL = vSQL & "   LEFT JOIN SysObjects "
      vSQL = vSQL & "     ON SysObjects.ID = SysColumns.ID  "
      vSQL = vSQL & "WHERE "
      vSQL = vSQL & "   SysObjects.Type = 'U' AND "
      vSQL = vSQL & "   SysObjects.Name = '" & rsNomeTB & "' AND "
      vSQL = vSQL & "   SysColumns.Name = '" & rsNomeCampo & "' "
      If gSubOpenDynaset(vConnect, vSQL, vQuery) Then
         If vQuery.Read() Then
            gFunVerificaColletion = gFunMostra(vQuery, "collation", "")
         Else
            gFunVerificaColletion = ""
         End If
         vQuery.Close()
      End If

   End Function

   ''' <summary>
   ''' Turns a SQL Server error text into a message for the user. Bracketed provider prefixes are
   ''' removed by cutting everything up to the last closing bracket. A foreign-key conflict on
   ''' DELETE is replaced by a Portuguese message that names the referencing table.
   ''' </summary>
   Function gFunTrataErroSQL(ByVal vsErro As String) As String

      If InStr(vsErro, "[Microsoft]") > 0 Then
         ' Example: [Microsoft][ODBC SQL Server Driver][SQL Server]Cannot insert loses one
         ' bracketed part per pass and keeps Cannot insert.
         While InStr(vsErro, "]") > 0
            vsErro = Mid(vsErro, InStr(vsErro, "]") + 1)
         End While
      End If

      If InStr(vsErro, "DELETE statement conflicted with COLUMN REFERENCE constraint") > 0 Or InStr(vsErro, "DELETE statement conflicted with TABLE REFERENCE constraint") > 0 Then
         Dim vTbErr As String
         If InStr(InStr(vsErro, "table"), vsErro, ",") > 0 Then
            ' The name starts 6 characters after the first occurrence of table, which skips the
            ' word and its space, and runs up to the next comma. Example: in database 'DB', table
            ' 'Itens', column 'SeqPed' yields 'Itens' with its quotes. With no comma after it, the
            ' rest of the text is taken.
            vTbErr = Mid(vsErro, InStr(vsErro, "table") + 6, InStr(InStr(vsErro, "table"), vsErro, ",") - (InStr(vsErro, "table") + 6))
         Else
            vTbErr = Mid(vsErro, InStr(vsErro, "table") + 6)
         End If
         vsErro = "Este registro não pode ser apagado, pois ele se relaciona com um registro da tabela " & vTbErr & " "
      End If

      gFunTrataErroSQL = vsErro

   End Function

   ''' <summary>
   ''' Formats an address text word by word. In mode 0, each word is looked up in CEP_TIT and
   ''' replaced by its abbreviation with only the first letter capitalised. Words not found there,
   ''' and every word in other modes, are capitalised with short connectives in lower case. Without
   ''' the CEP catalog, the trimmed text is returned unchanged.
   ''' </summary>
   Function gFunAbrevEnd(ByVal vTexto As String, Optional vModo As Integer = 0) As String

      Dim vSQL As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing
      Dim vWork As String = vTexto
      Dim vReto As String
      Dim vPalavra, vTemp As String

      If gFlaCep Then

         vReto = ""

         ' The loop ends only when vWork becomes empty. gFunPegaPalDelimitado is the only call
         ' that receives vWork, so it must consume the word it returns.
         Do While vWork <> ""

            vPalavra = gFunPegaPalDelimitado(vWork, " ")

            If vModo = 0 Then
               vSQL = "SELECT ABREV_TIPO FROM CEP_TIT WHERE NOME_TIPO = '" & gFunTrataAspa(vPalavra) & "'"

               If gSubOpenDynaset(gDBCep, vSQL, vQuery) Then
                  If vQuery.Read() Then
                     vTemp = UCase(Mid(gFunMostra(vQuery, "ABREV_TIPO", ""), 1, 1)) & LCase(Mid(gFunMostra(vQuery, "ABREV_TIPO", ""), 2))
                  Else
                     vTemp = UCase(Mid(vPalavra, 1, 1)) & LCase(Mid(vPalavra, 2))
                     '--------------------------------------
                     If Len(vTemp) <= 2 Then
                        ' Words of up to two letters go to lower case, and among three-letter
                        ' words only Dos and Das do. Example: in mode 1, RUA DE SOUZA DAS FLORES
                        ' gives Rua de Souza das Flores.
                        vTemp = LCase(vTemp)
                     ElseIf Len(vTemp) = 3 Then
                        If InStr("DosDas", vTemp) > 0 Then
                           vTemp = LCase(vTemp)
                        End If
                     End If
                     '--------------------------------------
                  End If
                  vQuery.Close()
               End If
            Else
               vTemp = UCase(Mid(vPalavra, 1, 1)) & LCase(Mid(vPalavra, 2))
               '--------------------------------------
               If Len(vTemp) <= 2 Then
                  vTemp = LCase(vTemp)
               ElseIf Len(vTemp) = 3 Then
                  If InStr("DosDas", vTemp) > 0 Then
                     vTemp = LCase(vTemp)
                  End If
               End If
               '--------------------------------------
            End If
            ' Each word is prefixed with a space, and the final Trim removes the leading one.
            vReto = vReto & " " & vTemp

         Loop

         gFunAbrevEnd = Trim(vReto)
      Else
         gFunAbrevEnd = Trim(vWork)
      End If

   End Function

   ''' <summary>
   ''' Runs a query and hands back an open data reader through vQuery, returning True on success.
   ''' Any reader still open in vQuery is closed first. The timeout is vTimeOut seconds when
   ''' non-zero, otherwise 120. A SqlException shows the collected error text in a message box,
   ''' while any other exception is stored in gsErro silently. On failure vQuery keeps its previous
   ''' reader, so callers read it only after a True return.
   ''' </summary>
   Function gSubOpenDynaset(ByVal vConnect As SqlClient.SqlConnection, ByVal vSQL As String, ByRef vQuery As SqlClient.SqlDataReader, Optional vTimeOut As Integer = 0) As Boolean

      Dim vCmmSql    As SqlCommand = Nothing

      ' A SqlConnection allows only one open reader unless multiple active result sets are
      ' enabled, and the connection strings built at login do not enable them. Reusing the same
      ' reader variable for a new query depends on this close.
      If Not vQuery Is Nothing Then
         If Not vQuery.IsClosed Then
            vQuery.Close()
         End If
      End If

      gSubOpenDynaset = True

      Try
         vCmmSql = New SqlCommand(vSQL, vConnect)
         If vTimeOut <> Nothing Then
            vCmmSql.CommandTimeout = vTimeOut
         Else
            vCmmSql.CommandTimeout = 120
         End If
         ' The reader stays open after the function returns. The caller must close it before the
         ' next query on the same connection.
         vQuery = vCmmSql.ExecuteReader()

      Catch ex As SqlException
         ' '-----Recupera o nome do erro e da tabela
         ShowErrors(ex)
         MsgBox(gsErro)
         gSubOpenDynaset = False
      Catch ex As Exception
         gsErro = ex.Message
         gSubOpenDynaset = False
      End Try

   End Function

   ' '====================================================================================================================
   Public Sub ShowErrors(ByVal e As SqlException)
      ' Builds gsErro from a SqlException. It first takes the inner exception text, if there is
      ' one. Then, for each error in the collection, it appends a message and source pair, and the
      ' assignment inside the loop replaces the inner-exception text with all the collected pairs.
      Dim err As SqlError
      Dim errColl As SqlErrorCollection = e.Errors
      Dim sb As New System.Text.StringBuilder()
      ' ' Check for inner exception information.
      Dim ex As System.Exception = e.InnerException
      If (Not ex Is Nothing) Then
         gsErro = ex.ToString()
      End If
      ' ' Iterate through the SQLErrorCollection, 
      ' ' extracting individual error information.
      For Each err In errColl
         ' Each entry starts with a carriage return, so the message box shows one Message and
         ' Source pair per line.
         sb.Append(vbCr & " Message   : " & err.Message)
         sb.Append(vbCr & " Source    : " & err.Source)
         gsErro = sb.ToString()
      Next err
   End Sub ' End ShowErrors.

   ''' <summary>
   ''' Loads the whole result into a new DataTable and closes the reader. If the query fails,
   ''' vRetorno is left as the caller passed it.
   ''' </summary>
   Sub gSubOpenSnapshot(ByVal vConnect As SqlClient.SqlConnection, ByVal vSQL As String, ByRef vRetorno As DataTable)

      Dim vQuery As SqlClient.SqlDataReader = Nothing

      If gSubOpenDynaset(vConnect, vSQL, vQuery) Then
         vRetorno = New DataTable
         vRetorno.Load(vQuery)
         vQuery.Close()
      End If
   End Sub

   ''' <summary>
   ''' Normalises a value already read. DBNull becomes vDefault, strings and chars are right-trimmed
   ''' (a char(10) value ABC followed by spaces becomes ABC), and anything else is returned
   ''' unchanged.
   ''' </summary>
   Function gFunMostraTbl(vQuery, vDefault)
      If VarType(vQuery) = vbNull Then
         gFunMostraTbl = vDefault
      Else
         If VarType(vQuery) = vbChar Or VarType(vQuery) = vbString Then
            gFunMostraTbl = CStr(RTrim(vQuery))
         Else
            gFunMostraTbl = vQuery
         End If
      End If
   End Function

   ''' <summary>
   ''' Reads column vCampo from the reader's current row by the same rules: NULL gives vDefault,
   ''' text is right-trimmed and other values are returned as they are. GetOrdinal throws when the
   ''' column does not exist, and the login code uses that throw to tell sp_HelpUser layouts apart.
   ''' </summary>
   Function gFunMostra(vQuery As SqlClient.SqlDataReader, vCampo As Object, vDefault As Object)
      If vQuery.IsDBNull(vQuery.GetOrdinal(vCampo)) Then
         gFunMostra = vDefault
      Else
         If VarType(vQuery.GetValue(vQuery.GetOrdinal(vCampo))) = vbChar Or VarType(vQuery.GetValue(vQuery.GetOrdinal(vCampo))) = vbString Then
            gFunMostra = CStr(RTrim(vQuery.GetValue(vQuery.GetOrdinal(vCampo))))
         Else
            gFunMostra = vQuery.GetValue(vQuery.GetOrdinal(vCampo))
         End If
      End If
   End Function

   ''' <summary>
   ''' Applies the same rules to row gPrtQuery_cur of a DataTable, so the caller must set that
   ''' global row index before calling.
   ''' </summary>
   Function gFunMostra_tbl(ByVal vsQuery As DataTable, ByVal vCampo As String, ByVal vDefault As String)

      If VarType(vsQuery.Rows(gPrtQuery_cur).Item(vCampo)) = vbNull Then
         gFunMostra_tbl = vDefault
      Else
         If VarType(vsQuery.Rows(gPrtQuery_cur).Item(vCampo)) = vbChar Or VarType(vsQuery.Rows(gPrtQuery_cur).Item(vCampo)) = vbString Then
            gFunMostra_tbl = CStr(RTrim(vsQuery.Rows(gPrtQuery_cur).Item(vCampo)))
         Else
            gFunMostra_tbl = vsQuery.Rows(gPrtQuery_cur).Item(vCampo)
         End If
      End If

   End Function

   ''' <summary>
   ''' Returns the date Qtde business days from vData, counting vData itself as day 1 and skipping
   ''' only Saturdays and Sundays. Example: from a Friday with Qtde 3, it passes Saturday and
   ''' Sunday, counts Monday as 2 and returns Tuesday. A Qtde of 1 or less returns vData unchanged,
   ''' even on a weekend.
   ''' </summary>
   Function gFunPegaDiaUtil(vData As Object, Qtde As Integer)
      Dim vCont As Integer
      vCont = 1
      Do While vCont < Qtde
         vData = DateAdd("d", 1, vData)
         If (Weekday(vData, vbSunday) <> 1) And (Weekday(vData, vbSunday) <> 7) Then
            vCont = vCont + 1
         End If
      Loop
      gFunPegaDiaUtil = vData
   End Function

   ''' <summary>
   ''' Builds, but does not run, an upsert into SysMovConfigura keyed by CodMov. The caller executes
   ''' the returned text.
   ''' </summary>
   Function gFunGravaMovSistema(vCodMov As String, vDesMov As String, vDesDB As String, vDescr As String)

      Dim vSQL As String

      '------------------------------------
      '------------------------------------

      vSQL = ""
      vSQL = vSQL & "IF EXISTS ("
      vSQL = vSQL & "            SELECT "
      vSQL = vSQL & "               * "
      vSQL = vSQL & "            FROM "
      vSQL = vSQL & "               SysMovConfigura "
      vSQL = vSQL & "            WHERE "
      vSQL = vSQL & "               CodMov = '" & vCodMov & "' "
      vSQL = vSQL & "          ) "
      vSQL = vSQL & "   UPDATE "
      vSQL = vSQL & "      SysMovConfigura "
      vSQL = vSQL & "   SET "
      vSQL = vSQL & "      DesMov    = '" & vDesMov & "' , "
      vSQL = vSQL & "      DesDB     = '" & vDesDB & "'  , "
      vSQL = vSQL & "      DesCR     = '" & vDescr & "'    "
      vSQL = vSQL & "   WHERE "
      vSQL = vSQL & "      CodMov = '" & vCodMov & "' "
      vSQL = vSQL & "ELSE "
      vSQL = vSQL & "   INSERT INTO SysMovConfigura "
      vSQL = vSQL & "     ( "
      vSQL = vSQL & "       CodMov, "
      vSQL = vSQL & "       DesMov, "
      vSQL = vSQL & "       DesDB , "
      vSQL = vSQL & "       DesCR   "
      vSQL = vSQL & "     ) VALUES ("
      vSQL = vSQL & "       '" & vCodMov & "' , "
      vSQL = vSQL & "       '" & vDesMov & "' , "
      vSQL = vSQL & "       '" & vDesDB & "'  , "
      vSQL = vSQL & "       '" & vDescr & "'    "
      vSQL = vSQL & "     ) "

      gFunGravaMovSistema = vSQL

   End Function

   ''' <summary>
   ''' Splits a path at its last backslash or colon, returning the folder without the trailing
   ''' separator and putting the file name in vFileName. Example: C:\Dados\nota.xml gives C:\Dados
   ''' and nota.xml, and C:nota.xml gives C and nota.xml. With neither character present, it returns
   ''' an empty string and leaves vFileName as passed.
   ''' </summary>
   Function gFunGetPathName(vFile As String, Optional ByRef vFileName As String = "") As String

      Dim vInd As Integer
      Dim vSeg As String

      vFile = Trim(vFile)

      If InStr(vFile, "\") > 0 Or InStr(vFile, ":") > 0 Then
         For vInd = Len(vFile) To 1 Step -1
            If Mid(vFile, vInd, 1) = "\" Or Mid(vFile, vInd, 1) = ":" Then
               gFunGetPathName = Mid(vFile, 1, vInd - 1)
               vFileName = Mid(vFile, vInd + 1)
               Exit For
            End If
         Next vInd
      Else
         gFunGetPathName = ""
      End If

   End Function

   ''' <summary>
   ''' Tells whether an object of that name exists, using OBJECT_ID through its own connection built
   ''' from gConnectSys. If that connection cannot open, a message is shown and False is returned.
   ''' </summary>
   Function gFunVerificaTable(vDb As SqlClient.SqlConnection, vTabela As String) As Boolean

      Dim vInd As Integer
      Dim vConexao As SqlClient.SqlConnection = New SqlConnection
      Dim vQuery As SqlClient.SqlDataReader = Nothing
      Dim vSQL As String

      Try
         vConexao = New SqlConnection(gConnectSys)
         vConexao.Open()
      Catch ex As Exception
         MsgBox(ex.Message)
         Exit Function
      End Try

      ' OBJECT_ID finds objects of any type, so a view or procedure with that name also gives
      ' True.
      vSQL = "SELECT count(*) AS Qtde FROM SysObjects WHERE id = object_id('" & vTabela & "')"
      '---------------------------------------------------------
      If gSubOpenDynaset(vConexao, vSQL, vQuery) Then
         If vQuery.Read Then
            If gFunMostra(vQuery, "Qtde", 0) = 0 Then
               gFunVerificaTable = False
            Else
               gFunVerificaTable = True
            End If
         Else
            gFunVerificaTable = False
         End If
         '------------------------------------------
         vQuery.Close()
         '------------------------------------------
      End If
      '----------------------------------------------------------
      vConexao.Close()
      '------------------------------------------------
   End Function

   ''' <summary>
   ''' Imports print layout files. Each .LST file in the program folder whose first line starts with
   ''' the LISTA marker is applied to SysListagem, SysListConf and SegAtividade, then renamed to
   ''' .LS1 so it is processed only once. Files without a recognised marker are closed and left in
   ''' place. File number 1 is used throughout.
   ''' </summary>
   Sub gSubCarregaArqImpressao()

      Dim vNomArq As String
      Dim vLinha As String
      Dim vTabela, vDesTab As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing
      Dim vSQL As String
      Dim vSeqTb, vRet As Integer
      Dim vNumSeq, vHabil As String
      Dim vArrFil As Integer

      vNomArq = Dir(My.Application.Info.DirectoryPath & "\*.LST")
      Do While vNomArq <> ""
         Microsoft.VisualBasic.FileOpen(1, My.Application.Info.DirectoryPath & "\" & vNomArq, OpenMode.Input)
         vLinha = LineInput(1)
         If Mid(vLinha, 1, 9) = "<<LISTA>>" Then
            ' A DEL command removes the listing with that tag, its lines and its activity. The
            ' file is renamed only when that statement succeeds, so a failed delete is tried again
            ' on the next login.
            If Mid(vLinha, 10, 7) = "<<DEL>>" Then
               vLinha = Mid(vLinha, 17)
               vTabela = gFunPegaPalDelimitado(vLinha, ";")
               vSQL = ""
               vSQL = vSQL & "DELETE SysListConf FROM SysListagem WHERE SysListagem.TAG = '" & vTabela & "' AND SysListConf.SeqLis = SysListagem.SeqReg  "
               vSQL = vSQL & "DELETE SysListagem WHERE SysListagem.TAG = '" & vTabela & "' "
               vSQL = vSQL & "DELETE SegAtividade WHERE SegAtividade.CodAtv = '" & vTabela & "' "

               If gFunExecutaSQL(vSQL) Then
                  Microsoft.VisualBasic.FileClose(1)
                  ' RenameFile fails when the target already exists, so an older .LS1 of the same
                  ' name is deleted first. Example: REL01.LST becomes REL01.LS1.
                  If System.IO.File.Exists(Mid(My.Application.Info.DirectoryPath & "\" & vNomArq, 1, Len(My.Application.Info.DirectoryPath & "\" & vNomArq) - 3) & "LS1") Then
                     Kill(Mid(My.Application.Info.DirectoryPath & "\" & vNomArq, 1, Len(My.Application.Info.DirectoryPath & "\" & vNomArq) - 3) & "LS1")
                  End If
                  My.Computer.FileSystem.RenameFile(My.Application.Info.DirectoryPath & "\" & vNomArq, Mid(vNomArq, 1, Len(vNomArq) - 3) & "LS1")
               Else
                  MsgBox(gsErro)
                  Microsoft.VisualBasic.FileClose(1)
               End If
            ElseIf Mid(vLinha, 10, 7) = "<<ADD>>" Then
               ' An ADD line carries tag, description, sequence and enabling flag, separated by
               ' semicolons and read in that order.
               vLinha = Mid(vLinha, 17)
               vTabela = gFunPegaPalDelimitado(vLinha, ";")
               vDesTab = gFunPegaPalDelimitado(vLinha, ";")
               vNumSeq = gFunPegaPalDelimitado(vLinha, ";")
               vHabil = gFunPegaPalDelimitado(vLinha, ";")
               frmEntra.lblStatus.Text = "Carregando arquivos de impressão: " & vDesTab
               frmEntra.lblStatus.Refresh()
               vSQL = ""
               vSQL = vSQL & "DECLARE @SeqReg INTEGER "
               vSQL = vSQL & "IF EXISTS(SELECT * FROM SysListagem WHERE TAG = '" & vTabela & "' ) "
               vSQL = vSQL & "   BEGIN "
               vSQL = vSQL & "   UPDATE SysListagem "
               vSQL = vSQL & "   SET Descricao  = '" & vDesTab & "', "
               vSQL = vSQL & "      Seq        = '" & vNumSeq & "' , "
               vSQL = vSQL & "      Hab        = '" & vHabil & "'  "
               vSQL = vSQL & "   WHERE TAG = '" & vTabela & "' "
               vSQL = vSQL & "   "
               vSQL = vSQL & "   SELECT @SeqReg = SeqReg "
               vSQL = vSQL & "   FROM SysListagem "
               vSQL = vSQL & "   WHERE TAG = '" & vTabela & "' "
               vSQL = vSQL & "   END "
               vSQL = vSQL & "ELSE "
               vSQL = vSQL & "   BEGIN "
               vSQL = vSQL & "   INSERT INTO SysListagem  "
               vSQL = vSQL & "   (TAG, Descricao,Seq, Hab) "
               vSQL = vSQL & "      VALUES "
               vSQL = vSQL & "   ('" & vTabela & "','" & vDesTab & "', '" & vNumSeq & "', '" & vHabil & "' ) "
               ' @SeqReg holds the listing's key, taken from the existing row or from the identity
               ' just generated. The activity row then gets the same SeqReg, so the permission and
               ' the listing share one key.
               vSQL = vSQL & "   SELECT @SeqReg = @@IDENTITY "
               vSQL = vSQL & "   END "
               '--------------------------------------
               vSQL = vSQL & "IF EXISTS(SELECT * FROM SegAtividade WHERE SeqReg = @SeqReg ) "
               vSQL = vSQL & "   UPDATE SegAtividade "
               vSQL = vSQL & "   SET CodAtv = '" & vTabela & "' , NomAtv = '   " & Mid(vDesTab, 1, 30) & "' "
               vSQL = vSQL & "   WHERE SeqReg = @SeqReg "
               vSQL = vSQL & "ELSE "
               vSQL = vSQL & "   INSERT INTO SegAtividade "
               vSQL = vSQL & "   (SeqReg, NomAtv, CodAtv) "
               vSQL = vSQL & "      VALUES "
               vSQL = vSQL & "   (@SeqReg, '   " & Mid(vDesTab, 1, 30) & "','" & vTabela & "' ) "
               vSQL = vSQL & "DELETE "
               vSQL = vSQL & "   SegAtividade "
               vSQL = vSQL & "WHERE "
               ' Activities numbered between 8100 and 8500 that have no listing with the same key
               ' are removed.
               vSQL = vSQL & "   SeqReg > 8100 AND "
               vSQL = vSQL & "   SeqReg < 8500 AND "
               vSQL = vSQL & "   NOT EXISTS (SELECT * FROM Syslistagem A WHERE A.SeqReg = SegAtividade.SeqReg) "
               vSQL = vSQL & " "
               ' A batch variable does not outlive its batch, so the key is handed to
               ' GravaControle, and the query below reads Identidade back from SysControle for
               ' this session. Both statements run on gdbsys, so @@SPID names the same session.
               vSQL = vSQL & "EXEC GravaControle @Identidade = @SeqReg "
               vSQL = vSQL & ""

               If gFunExecutaSQL(vSQL) Then
                  vSQL = ""
                  vSQL = vSQL & "SELECT "
                  vSQL = vSQL & "   Identidade "
                  vSQL = vSQL & "FROM "
                  vSQL = vSQL & "   SysControle "
                  vSQL = vSQL & "WHERE "
                  vSQL = vSQL & "   SysControle.SPID = @@SPID "

                  If gSubOpenDynaset(gdbsys, vSQL, vQuery) Then
                     If vQuery.Read Then
                        vSeqTb = gFunMostra(vQuery, "Identidade", 0)
                        vArrFil = 0
                        vQuery.Close()
                        '-------------------------
                        vSQL = "DELETE SysListConf WHERE SeqLis = " & Str(vSeqTb) & " "
                        ' The listing's old lines are deleted before the rest of the file is
                        ' inserted, numbered from 1.
                        gFunExecutaSQL(vSQL)
                        '-------------------------
                        vSQL = ""
                        Do While Not EOF(1)
                           vArrFil = vArrFil + 1
                           vLinha = LineInput(1)
                           vSQL = vSQL & "INSERT INTO SysListConf ( SeqLis, SeqReg, Texto) VALUES "
                           vSQL = vSQL & "  (" & Str(vSeqTb) & " , " & Str(vArrFil) & " , '" & gFunTrataAspa(vLinha) & "' ) "
                           ' Inserts are sent in batches once the text passes 5000 characters, and
                           ' whatever remains is sent after the loop.
                           If Len(vSQL) > 5000 Then
                              gFunExecutaSQL(vSQL)
                              vSQL = ""
                           End If
                        Loop
                        '---------------------------------------
                        If Trim(vSQL) <> "" Then
                           gFunExecutaSQL(vSQL)
                           vSQL = ""
                        End If

                     Else
                        vQuery.Close()
                     End If
                  End If
                  Microsoft.VisualBasic.FileClose(1)
                  Try
                     ' A failed rename here is ignored, which leaves the .LST file in place to be
                     ' imported again on the next login.
                     If Dir(Mid(My.Application.Info.DirectoryPath & "\" & vNomArq, 1, Len(My.Application.Info.DirectoryPath & "\" & vNomArq) - 3) & "LS1") <> "" Then
                        Kill(Mid(My.Application.Info.DirectoryPath & "\" & vNomArq, 1, Len(My.Application.Info.DirectoryPath & "\" & vNomArq) - 3) & "LS1")
                     End If
                     My.Computer.FileSystem.RenameFile(My.Application.Info.DirectoryPath & "\" & vNomArq, Mid(vNomArq, 1, Len(vNomArq) - 3) & "LS1")
                  Catch ex As Exception

                  End Try

               Else
                  MsgBox(gsErro)
                  Microsoft.VisualBasic.FileClose(1)
               End If
            Else
               Microsoft.VisualBasic.FileClose(1)
            End If
         Else
            Microsoft.VisualBasic.FileClose(1)
         End If
         vNomArq = Dir()
      Loop

   End Sub

   Sub gSubCarregaArqCidade()

      Dim vNomArq As String
      Dim vStr As String
      Dim vUF As String
      Dim vCodG As String
      Dim vAliLocal As String
      Dim vCganen As String
      Dim vTabela As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing
      Dim vSQL As String
      Dim vLinha As String

      ' Imports SysCidades.csv when it is present. Each line holds three semicolon-separated
      ' fields, stored in that order as CodUF, NomMun and CodMun. A row is inserted only when no
      ' row with the same CodUF and NomMun exists, and lines missing any field are skipped.
      If Dir(My.Application.Info.DirectoryPath & "\SysCidades.csv") <> "" Then
         frmEntra.lblStatus.Text = "Carregando arquivos de municipios"
         frmEntra.lblStatus.Refresh()
         Microsoft.VisualBasic.FileOpen(1, My.Application.Info.DirectoryPath & "\SysCidades.csv", OpenMode.Input)
         vSQL = ""
         Do While Not EOF(1)
            vLinha = LineInput(1)
            vCodG = gFunPegaPalDelimitado(vLinha, ";")
            vUF = gFunPegaPalDelimitado(vLinha, ";")
            vAliLocal = gFunPegaPalDelimitado(vLinha, ";")
            If vCodG <> "" And vUF <> "" And vAliLocal <> "" Then
               frmEntra.lblStatus.Text = "Municipio: " & vUF & "-" & vCodG
               frmEntra.lblStatus.Refresh()
               vSQL = vSQL & "IF NOT EXISTS (SELECT * FROM SysMunicipio WHERE CodUF = '" & vCodG & "' AND NomMun = '" & gFunTrataAspa(vUF) & "' ) "
               vSQL = vSQL & "   INSERT INTO SysMunicipio "
               vSQL = vSQL & "      ( CodUF, NomMun, CodMun) "
               vSQL = vSQL & "   VALUES "
               vSQL = vSQL & "      ( "
               vSQL = vSQL & "         '" & vCodG & "' , "
               vSQL = vSQL & "         '" & gFunTrataAspa(vUF) & "' , "
               vSQL = vSQL & "         '" & vAliLocal & "'  "
               vSQL = vSQL & "      ) "
            End If
            ' Each accepted line is sent at once, so a statement that fails affects only its own
            ' line.
            If Trim(vSQL) <> "" Then
               gFunExecutaSQL(vSQL)
               vSQL = ""
            End If
         Loop
         If Len(vSQL) > 5000 Then
            gFunExecutaSQL(vSQL)
            vSQL = ""
         End If
         Microsoft.VisualBasic.FileClose(1)

         ' After the import, the file is renamed to .cs1 so it is not loaded again. The handler
         ' lets the rename run even when there is no old .cs1 to delete.
         On Error Resume Next

         Kill(My.Application.Info.DirectoryPath & "\SysCidades.cs1")
         My.Computer.FileSystem.RenameFile(My.Application.Info.DirectoryPath & "\SysCidades.csv", "SysCidades.cs1")
      End If
   End Sub

   Sub gSubCarregaArqPais()

      Dim vNomArq As String
      Dim vCodG As String
      Dim vTabela As String
      Dim vQuery As SqlClient.SqlDataReader = Nothing
      Dim vSQL As String
      Dim vLinha As String
      Dim vNomePais As String

      ' Imports paises.txt in fixed columns: characters 1 to 5 are the country code and the text
      ' from character 7 is the name. Example: 00123 Terra gives code 00123 and name Terra. A row
      ' is inserted only when the code is new, and the file is then renamed to .tx1.
      If Dir(My.Application.Info.DirectoryPath & "\paises.txt") <> "" Then
         frmEntra.lblStatus.Text = "Carregando arquivos de paises"
         frmEntra.lblStatus.Refresh()
         Microsoft.VisualBasic.FileOpen(1, My.Application.Info.DirectoryPath & "\paises.txt", OpenMode.Input)
         vSQL = ""
         Do While Not EOF(1)
            vLinha = LineInput(1)
            vCodG = Mid(vLinha, 1, 5)
            vNomePais = Trim(Mid(vLinha, 7))
            If vCodG <> "" Then
               frmEntra.lblStatus.Text = "Pais: " & vNomePais
               frmEntra.lblStatus.Refresh()
               vSQL = vSQL & "IF NOT EXISTS (SELECT * FROM SysPais WHERE CodPais = '" & gFunTrataAspa(vCodG) & "' ) "
               vSQL = vSQL & "   INSERT INTO SysPais "
               vSQL = vSQL & "      ( CodPais, NomPais) "
               vSQL = vSQL & "   VALUES "
               vSQL = vSQL & "      ( "
               vSQL = vSQL & "         '" & vCodG & "' , "
               vSQL = vSQL & "         '" & gFunTrataAspa(vNomePais) & "' "
               vSQL = vSQL & "      ) "
            End If
            If Trim(vSQL) <> "" Then
               gFunExecutaSQL(vSQL)
               vSQL = ""
            End If
         Loop
         If Len(vSQL) > 5000 Then
            gFunExecutaSQL(vSQL)
            vSQL = ""
         End If
         Microsoft.VisualBasic.FileClose(1)

         On Error Resume Next

         Kill(My.Application.Info.DirectoryPath & "\paises.tx1")
         My.Computer.FileSystem.RenameFile(My.Application.Info.DirectoryPath & "\paises.txt", "paises.tx1")
      End If
   End Sub

   ''' <summary>
   ''' Parses a number written in the locale found at login. Parentheses mean a negative value,
   ''' group separators are removed and the decimal separator becomes a dot for Val. Example with
   ''' Brazilian separators: (1.234,56) becomes -1.234,56, then -1234,56, then -1234.56, giving
   ''' -1234.56.
   ''' </summary>
   Function mFunValFormat(vTexto As String) As Decimal

      If Left(vTexto, 1) = "(" And Right(vTexto, 1) = ")" Then
         vTexto = "-" & Mid(vTexto, 2, Len(vTexto) - 2)
      End If
      While InStr(vTexto, gCharSep) > 0
         vTexto = Mid(vTexto, 1, InStr(vTexto, gCharSep) - 1) & Mid(vTexto, InStr(vTexto, gCharSep) + 1)
      End While

      If gCharDec <> "." Then
         While InStr(vTexto, gCharDec) > 0
            vTexto = Mid(vTexto, 1, InStr(vTexto, gCharDec) - 1) & "." & Mid(vTexto, InStr(vTexto, gCharDec) + 1)
         End While
      End If

      mFunValFormat = Val(vTexto)

   End Function

   ''' <summary>
   ''' Writes one LogOperacao row stamped with server time, the login and the machine name. The
   ''' table code, operation, document and description are first cut to 50, 5, 20 and 1000
   ''' characters, and every text goes through gFunTrataAspa.
   ''' </summary>
   Sub mSubGravaLog(vCodTab As String, vCodOpr As String, vDescricao As String, vCodDoc As String, vSeqReg As Integer,
                    Optional vCampo As String = "", Optional vValorOld As String = "", Optional vValorNew As String = "")

      Dim vSQL As String

      If Len(vCodTab) > 50 Then
         vCodTab = Mid(vCodTab, 1, 50)
      End If

      If Len(vCodOpr) > 5 Then
         vCodOpr = Mid(vCodOpr, 1, 5)
      End If

      If Len(vCodDoc) > 20 Then
         vCodDoc = Mid(vCodDoc, 1, 20)
      End If

      If Len(vDescricao) > 1000 Then
         vDescricao = Mid(vDescricao, 1, 1000)
      End If

      vSQL = ""
      vSQL = vSQL & "INSERT INTO LogOperacao "
      vSQL = vSQL & "   (Data, CodTab, CodOpr, IdeUsu, Descricao, CodDoc, SeqReg, MachineName, Campo, ValorOld, ValorNew) "
      vSQL = vSQL & "VALUES "
      vSQL = vSQL & "   ("
      vSQL = vSQL & "      GETDATE(), "
      vSQL = vSQL & "      '" & gFunTrataAspa(vCodTab) & "', "
      vSQL = vSQL & "      '" & gFunTrataAspa(vCodOpr) & "', "
      vSQL = vSQL & "      '" & gFunTrataAspa(gsUserId) & "', "
      vSQL = vSQL & "      '" & gFunTrataAspa(vDescricao) & "', "
      vSQL = vSQL & "      '" & gFunTrataAspa(vCodDoc) & "', "
      vSQL = vSQL & "      " & Str(vSeqReg) & ", "
      vSQL = vSQL & "      '" & gFunTrataAspa(gMachineName) & "', "
      vSQL = vSQL & "      '" & gFunTrataAspa(vCampo) & "', "
      vSQL = vSQL & "      '" & gFunTrataAspa(vValorOld) & "', "
      vSQL = vSQL & "      '" & gFunTrataAspa(vValorNew) & "' "
      vSQL = vSQL & "   )  "

      gFunExecutaSQL(vSQL)

   End Sub


   ''' <summary>
   ''' Returns the first non-empty physical address, in the order the system lists the interfaces,
   ''' as hexadecimal digits without separators. Interfaces with no address, such as loopback, are
   ''' skipped. If none has one, nothing is assigned and Nothing is returned; an exception is shown
   ''' and also leaves Nothing.
   ''' </summary>
   Function gFunGetmacAdress() As String

      Try
         Dim thisInterface As Net.NetworkInformation.NetworkInterface = Nothing
         Dim vMac As String = ""
         For Each thisInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
            vMac = thisInterface.GetPhysicalAddress.ToString
            If vMac <> "" Then
               gFunGetmacAdress = vMac
               Exit For
            End If
         Next
         thisInterface = Nothing
      Catch ex As Exception
         MsgBox(ex.ToString())
      End Try

   End Function

   ''' <summary>
   ''' Keeps only ASCII digits and letters. Example: 12.345.678/0001-99 gives 12345678000199.
   ''' Accented letters are dropped, so São becomes So.
   ''' </summary>
   Function gFunRetornaAlphaNum(rsValor As String) As String

      Dim vlValor As Long
      Dim vlTamanho As Long
      Dim vsRetorno As String
      Dim vsPermitidos As String

      vsRetorno = ""

      vlTamanho = Len(rsValor)
      For vlValor = 1 To vlTamanho
         If (Asc(Mid(rsValor, vlValor, 1)) <= Asc("9") And Asc(Mid(rsValor, vlValor, 1)) >= Asc("0")) Or (Asc(Mid(rsValor, vlValor, 1)) <= Asc("Z") And Asc(Mid(rsValor, vlValor, 1)) >= Asc("A")) Or (Asc(Mid(rsValor, vlValor, 1)) <= Asc("z") And Asc(Mid(rsValor, vlValor, 1)) >= Asc("a")) Then
            vsRetorno = vsRetorno & Mid(rsValor, vlValor, 1)
         End If
      Next vlValor

      gFunRetornaAlphaNum = vsRetorno

   End Function

   ''' <summary>
   ''' Decrypts a serial with gWordCrypt and reads fixed positions of the plain text: day from
   ''' characters 4-5, month from 9-10, year from 14-17. An identifier is built from characters 1-3,
   ''' 6-8, 12-13 and 18-23, 14 characters in all. The function returns False when the decryption or
   ''' the date fails.
   ''' </summary>
   Function gFunGetTrataSerial(rsValor As String, ByRef vDtaVenc As Date, ByRef vCodCGC As String) As Boolean

      Dim vStr As String

      On Error Resume Next

      vStr = Decrypt(rsValor, gWordCrypt)
      If Err.Number <> 0 Then
         gFunGetTrataSerial = False
         Exit Function
      End If

      ' DateSerial raises an error for text that is not a number. Under Resume Next the assignment
      ' is then skipped, vDtaVenc keeps its old value, and the Err test returns False.
      vDtaVenc = DateSerial(Mid(vStr, 14, 4), Mid(vStr, 9, 2), Mid(vStr, 4, 2))
      If Err.Number <> 0 Then
         gFunGetTrataSerial = False
         Exit Function
      End If

      vCodCGC = Mid(vStr, 1, 3) & Mid(vStr, 6, 3) & Mid(vStr, 12, 2) & Mid(vStr, 18, 6)
      If Err.Number <> 0 Then
         gFunGetTrataSerial = False
         Exit Function
      Else
         gFunGetTrataSerial = True
      End If

   End Function

   ''' <summary>
   ''' Uses the same layout and checks as gFunGetTrataSerial, with gWordCrypt_Estoque as the key.
   ''' </summary>
   Function gFunGetTrataSerial_Estoque(rsValor As String, ByRef vDtaVenc As Date, ByRef vCodCGC As String) As Boolean

      Dim vStr As String

      On Error Resume Next

      vStr = Decrypt(rsValor, gWordCrypt_Estoque)
      If Err.Number <> 0 Then
         gFunGetTrataSerial_Estoque = False
         Exit Function
      End If

      vDtaVenc = DateSerial(Mid(vStr, 14, 4), Mid(vStr, 9, 2), Mid(vStr, 4, 2))
      If Err.Number <> 0 Then
         gFunGetTrataSerial_Estoque = False
         Exit Function
      End If

      vCodCGC = Mid(vStr, 1, 3) & Mid(vStr, 6, 3) & Mid(vStr, 12, 2) & Mid(vStr, 18, 6)
      If Err.Number <> 0 Then
         gFunGetTrataSerial_Estoque = False
         Exit Function
      Else
         gFunGetTrataSerial_Estoque = True
      End If

   End Function

   ''' <summary>
   ''' Stores the whole content of an XML file in StMovNotaVdaNFe.ArqNFeAut for note vSeqReg,
   ''' inserting the row when it is missing. The text is passed as a parameter, so its quotes need
   ''' no escaping, and only the integer key is written into the SQL. File and SQL errors are not
   ''' caught here.
   ''' </summary>
   Sub mSubGravaXMLAut(ByVal vSeqReg As Integer, ByVal vNomArq As String)

      Dim vSQL As String
      Dim vStr As String

      ' OpenText reads the file as UTF-8.
      Dim sr As System.IO.StreamReader = System.IO.File.OpenText(vNomArq)
      vStr = sr.ReadToEnd()
      '-------------------
      sr.Close()

      Dim cmdSql As SqlCommand = New SqlCommand()
      vSQL = ""

      vSQL = vSQL & "IF NOT EXISTS (SELECT * FROM StMovNotaVdaNFe WHERE SeqReg = " & Trim(vSeqReg) & ") "
      vSQL = vSQL & "   INSERT INTO StMovNotaVdaNFe (SeqReg, ArqNFeAut) VALUES (" & Trim(vSeqReg) & ", @arqNfe) "
      vSQL = vSQL & "ELSE "
      vSQL = vSQL & "   UPDATE StMovNotaVdaNFe SET ArqNFeAut = @arqNfe "
      vSQL = vSQL & "   WHERE SeqReg = " & Trim(vSeqReg) & " "

      '--------------------------------------------------
      cmdSql.CommandText = vSQL
      cmdSql.Parameters.Add("@arqNfe", SqlDbType.Text)
      cmdSql.Parameters(("@arqNfe")).Value = vStr
      cmdSql.Connection = gdbsys
      cmdSql.ExecuteNonQuery()

      cmdSql = Nothing
      vStr = Nothing
      sr = Nothing

   End Sub

   ''' <summary>
   ''' Replaces ArqXML of an existing StMovNotaCpaEvento row with the file content. There is no
   ''' insert branch, so nothing is stored when no row with that SeqReg exists.
   ''' </summary>
   Sub mSubGravaXMLNFEventoCpa(ByVal vSeqReg As Integer, ByVal vNomArq As String)

      Dim vSQL As String
      Dim vStr As String

      Dim sr As System.IO.StreamReader = System.IO.File.OpenText(vNomArq)
      vStr = sr.ReadToEnd()
      '-------------------
      sr.Close()

      Dim cmdSql As SqlCommand = New SqlCommand()
      vSQL = ""

      vSQL = vSQL & "IF EXISTS (SELECT * FROM StMovNotaCpaEvento WHERE SeqReg = " & Trim(vSeqReg) & ") "
      vSQL = vSQL & "   UPDATE StMovNotaCpaEvento SET ArqXML = @arqNfe "
      vSQL = vSQL & "   WHERE SeqReg = " & Trim(vSeqReg) & " "

      '--------------------------------------------------
      cmdSql.CommandText = vSQL
      cmdSql.Parameters.Add("@arqNfe", SqlDbType.Text)
      cmdSql.Parameters(("@arqNfe")).Value = vStr
      cmdSql.Connection = gdbsys
      cmdSql.ExecuteNonQuery()

      cmdSql = Nothing
      vStr = Nothing
      sr = Nothing

   End Sub
   ''' <summary>
   ''' Same as mSubGravaXMLNFEventoCpa, but for StMovNotaVdaEvento.
   ''' </summary>
   Sub mSubGravaXMLNFEvento(ByVal vSeqReg As Integer, ByVal vNomArq As String)

      Dim vSQL As String
      Dim vStr As String

      Dim sr As System.IO.StreamReader = System.IO.File.OpenText(vNomArq)
      vStr = sr.ReadToEnd()
      '-------------------
      sr.Close()

      Dim cmdSql As SqlCommand = New SqlCommand()
      vSQL = ""

      vSQL = vSQL & "IF EXISTS (SELECT * FROM StMovNotaVdaEvento WHERE SeqReg = " & Trim(vSeqReg) & ") "
      vSQL = vSQL & "   UPDATE StMovNotaVdaEvento SET ArqXML = @arqNfe "
      vSQL = vSQL & "   WHERE SeqReg = " & Trim(vSeqReg) & " "

      '--------------------------------------------------
      cmdSql.CommandText = vSQL
      cmdSql.Parameters.Add("@arqNfe", SqlDbType.Text)
      cmdSql.Parameters(("@arqNfe")).Value = vStr
      cmdSql.Connection = gdbsys
      cmdSql.ExecuteNonQuery()

      cmdSql = Nothing
      vStr = Nothing
      sr = Nothing

   End Sub

   ''' <summary>
   ''' Imports a print template file for tag vTipArq when the file is newer than its stored DtaFile
   ''' or has no row yet. The first line gives the title unless it is blank or #PARAMETRO. Every
   ''' line, the first included, becomes a SysListConf row numbered from 1. The listing row is
   ''' written on a private connection, and the lines go through gdbsys.
   ''' </summary>
   Sub gSubCarregaArquivoPRT(ByVal vNomArq As String, ByVal vTipArq As String)

      Dim vSQL        As String
      Dim vQuery      As SqlClient.SqlDataReader = Nothing
      Dim vConex      As SqlClient.SqlConnection = New SqlConnection
      Dim FileDate    As Date
      Dim vFlaImpArq  As Boolean
      Dim FreeFileHnd As Integer
      Dim vLinha      As String
      Dim vTitulo     As String
      Dim vArrFil     As Integer
      Dim vSeqTb      As Integer

      Try
         vConex = New SqlConnection(gConnectSys)
         vConex.Open()
      Catch ex As Exception
         MsgBox(ex.Message)
         Exit Sub
      End Try

      FileDate = System.IO.File.GetLastWriteTime(My.Application.Info.DirectoryPath & "\" & vNomArq)
      vFlaImpArq = False
      vSQL = "SELECT * FROM SysListagem WHERE NomFile = '" & vNomArq & "' AND TAG = '" & vTipArq & "' "
      If gSubOpenDynaset(vConex, vSQL, vQuery) Then
         If vQuery.Read Then
            ' Both dates are formatted year first, so comparing the strings compares the times to
            ' the minute. A NULL DtaFile is read as Now, which is normally later than the file's
            ' time, so such a file is not imported.
            If Format(gFunMostra(vQuery, "DtaFile", Now), "yyyyMMdd HH:mm") < Format(FileDate, "yyyyMMdd HH:mm") Then
               vFlaImpArq = True
            End If
         Else
            vFlaImpArq = True
         End If
         vQuery.Close()
      End If

      If vFlaImpArq Then
         FreeFileHnd = FreeFile()
         Microsoft.VisualBasic.FileOpen(FreeFileHnd, My.Application.Info.DirectoryPath & "\" & vNomArq, OpenMode.Input)
         '--------------------------------------------
         vLinha = LineInput(FreeFileHnd)
         ' Only PEDVDA and ORCVDA have a default title. For any other tag, a blank first line
         ' leaves the title empty.
         If Trim(vLinha) = "" Or Trim(UCase(vLinha)) = "#PARAMETRO" Then
            If vTipArq = "PEDVDA" Then
               vTitulo = "Pedido de Venda"
            ElseIf vTipArq = "ORCVDA" Then
               vTitulo = "Orcamento de Venda"
            End If
         Else
            vTitulo = vLinha
         End If
         '--------------------------------------------------
         vSQL = ""
         vSQL = vSQL & "DECLARE @SeqReg INTEGER "
         vSQL = vSQL & "IF EXISTS(SELECT * FROM SysListagem WHERE NomFile = '" & vNomArq & "' AND TAG = '" & vTipArq & "' ) "
         vSQL = vSQL & "   UPDATE SysListagem SET Descricao  = '" & vTitulo & "', NomFile = '" & vNomArq & "' , DtaFile = '" & Format(FileDate, "yyyyMMdd HH:mm.ss") & "'  "
         vSQL = vSQL & "   WHERE NomFile = '" & vNomArq & "' AND TAG = '" & vTipArq & "' "
         vSQL = vSQL & "ELSE "
         vSQL = vSQL & "   INSERT INTO SysListagem  "
         vSQL = vSQL & "   (TAG, NomFile, Descricao, Hab, DtaFile ) "
         vSQL = vSQL & "      VALUES "
         vSQL = vSQL & "   ('" & vTipArq & "', '" & vNomArq & "','" & vTitulo & "', '', '" & Format(FileDate, "yyyyMMdd HH:mm.ss") & "' ) "
         '--------------------------------------------------

         If gFunExeSQL(vConex, vSQL) Then
            ' SeqReg is looked up by file name and tag after the upsert. vSeqTb stays 0 when no
            ' row is read.
            vSQL = "SELECT SeqReg FROM SysListagem WHERE NomFile = '" & vNomArq & "' AND TAG = '" & vTipArq & "' "
            If gSubOpenDynaset(vConex, vSQL, vQuery) Then
               If vQuery.Read Then
                  vSeqTb = gFunMostra(vQuery, "SeqReg", 0)
               End If
               vQuery.Close()
            End If
         End If

         '------------------------------------------------------------------
         vSQL = "DELETE SysListConf WHERE SeqLis = " & Str(vSeqTb) & " "
         gFunExecutaSQL(vSQL)
         vSQL = ""
         vArrFil = 0
         ' The current line is queued before the next one is read, and EOF is tested before each
         ' read, so the first line is included and reading stops at the end of the file.
         Do
            vArrFil = vArrFil + 1
            vSQL = vSQL & "INSERT INTO SysListConf ( SeqLis, SeqReg, Texto) VALUES "
            vSQL = vSQL & "  (" & Str(vSeqTb) & " , " & Str(vArrFil) & " , '" & gFunTrataAspa(vLinha) & "' ) "
            ' Batches over 5000 characters are sent as they fill, and the remainder is sent after
            ' the loop.
            If Len(vSQL) > 5000 Then
               gFunExecutaSQL(vSQL)
               vSQL = ""
            End If
            If EOF(FreeFileHnd) Then Exit Do
            vLinha = LineInput(FreeFileHnd)
         Loop
         '--------------------------------------------------------
         If Trim(vSQL) <> "" Then
            gFunExecutaSQL(vSQL)
            vSQL = ""
         End If
         Microsoft.VisualBasic.FileClose(FreeFileHnd)
      End If

      vConex.Close()
      vConex.Dispose()

   End Sub


End Module
