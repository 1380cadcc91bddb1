Partial Module modDBAtua

    ''' <summary>
    ''' Brings the database from the version held in the SysParametro row 'gVersaoDB' up to 100729.
    ''' Each step compares the stored version with its own number, applies its changes, then writes
    ''' its own number back. The steps must therefore stay in ascending order, and a step runs only
    ''' on databases still below it. A run that stops part way resumes at the first step whose
    ''' number is still above the stored one.
    ''' </summary>
    Sub mSubAtualizaDB14()

        ' Holds the SQL text of the statement or batch being built. Each step clears it, appends
        ' pieces and hands the whole text to ExecutaSQL. Several texts from gFunSQLCriaCampo can
        ' share one call, because each ends with a line break and carries its own IF NOT EXISTS
        ' guard. The guard means a rerun adds only the columns still missing.
        Dim vSql As String
        ' The six-digit version of the step being processed. Each step sets it before its test and
        ' compares it as a string with the stored 'gVersaoDB' value. At the end of the step it is
        ' concatenated into the UPDATE that writes the version back into SysParametro.
        Dim vVersao As String
        Dim vRs As SqlClient.SqlDataReader
        Dim vAtu As String
        ' Receives the collation name that gFunVerificaColletion returns for StMovItemVda.SitTrib
        ' in step 100675. An empty value makes the ALTER COLUMN statements of that step leave out
        ' the COLLATE clause.
        Dim vColl As String

        vAtu = Chr(13) & Chr(10)

        On Error GoTo 0
        ' From here on, every runtime error in this Sub is passed over and execution continues
        ' with the next statement. A statement that fails in ExecutaSQL sets gFlaErroAtualiza, and
        ' from then on no step records its version. The DROP TRIGGER calls do not stop the upgrade
        ' on a database where the trigger is absent.
        On Error Resume Next

        ' This first test of 100647 is a floor, not a step. It makes no changes of its own and
        ' only decides whether this routine can work on the database at all.
        vSql = ""
        vVersao = "100647"
        ' Versions are compared as strings, which matches numeric order only while every version
        ' has exactly six digits. The '000000' passed as second argument sorts below every step. A
        ' database older than 100647 is not upgraded here: the message is shown and End terminates
        ' the whole application.
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            MsgBox("Versão do Banco de dados desatualizado, favor entrar em contato com a assistencia tecnica")
            End
        End If

        ' The block for 100647 adds SysMovCta.CodFor and then replaces the FinMovItemUpd and
        ' StMovItemVdaUpd triggers. Each trigger is replaced with a DROP sent as its own command,
        ' followed by a CREATE.
        vSql = ""
        vVersao = "100647"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' The column has to exist before the trigger below is created. FinMovItemUpd sets
            ' SysMovCta.CodFor, and SQL Server checks the column names of existing tables when it
            ' compiles a trigger.
            vSql = vSql & gFunSQLCriaCampo("SysMovCta", "CodFor", "Int NULL") & vbCrLf

            ' The IF NOT EXISTS guard inside the text makes this call change nothing on a database
            ' that already has the column.
            ExecutaSQL(vSql)

            vSql = ""
            ' The drop is sent on its own because CREATE TRIGGER has to be the first statement of
            ' a batch and cannot follow the DROP in the same command text.
            vSql &= "DROP TRIGGER FinMovItemUpd "

            ExecutaSQL(vSql)

            vSql = ""
            ' Keeps the 'CPIT' accounting entry of a FinMovItem row in step with its payment
            ' document. Inserted is read into scalar variables, so the trigger handles one row per
            ' statement. When one insert or update touches several rows, the variables hold the
            ' values of just one of them.
            vSql &= "CREATE TRIGGER FinMovItemUpd ON dbo.FinMovItem " & vbCrLf
            ' FOR INSERT,UPDATE fires the trigger after either statement. Inserted holds the new
            ' values in both cases, so one body handles new and edited items alike.
            vSql &= "FOR INSERT,UPDATE" & vbCrLf
            vSql &= "AS" & vbCrLf
            ' Every declared variable starts as NULL. Those the SELECT below does not assign, such
            ' as @FlaGeraMov1 and @DescTemp, stay NULL until a later branch sets them. The IF
            ' tests further down rely on that.
            vSql &= "DECLARE " & vbCrLf
            vSql &= "   @SeqReg     integer," & vbCrLf
            vSql &= "   @SeqEmp     integer," & vbCrLf
            vSql &= "   @TipMov     char(4) ," & vbCrLf
            vSql &= "   @CodDoc     char(10) ,  " & vbCrLf
            vSql &= "   @SeqDoc     integer," & vbCrLf
            vSql &= "   @DtaOpr     datetime ," & vbCrLf
            vSql &= "   @Descricao  varchar(255)," & vbCrLf
            ' Because @DescTemp is char(40), any text assigned to it is padded back to 40
            ' characters, even after the RTRIM below. SQL Server ignores trailing spaces in
            ' equality tests, so the lookups on Observacao still match the trimmed text.
            vSql &= "   @DescTemp   char(40)," & vbCrLf
            vSql &= "   @CodMoe     char(2)," & vbCrLf
            vSql &= "   @ValorMoe   money," & vbCrLf
            vSql &= "   @FlaDC      char(1) , " & vbCrLf
            vSql &= "   @TipCta     char(2)," & vbCrLf
            vSql &= "   @CodGrp     char(2) ," & vbCrLf
            vSql &= "   @CodCta     integer ," & vbCrLf
            vSql &= "   @CodGrpSub  char(2) ," & vbCrLf
            vSql &= "   @CodSubCta  integer ," & vbCrLf
            vSql &= "   @SeqBudget  integer ," & vbCrLf
            ' @CodCtbCR and @CodCtbPag receive the SysContas.SeqHis of the document's receiving
            ' and paying accounts. The posting logic later picks one of them as the history of the
            ' document side.
            vSql &= "   @CodCtbCR   integer,  " & vbCrLf
            vSql &= "   @FlaPag     integer,     " & vbCrLf
            vSql &= "   @FlaMovCaixa integer,     " & vbCrLf
            vSql &= "   @SeqHis     integer ," & vbCrLf
            vSql &= "   @CodCtbPag  integer ," & vbCrLf
            vSql &= "   @FlaGeraMov1   integer," & vbCrLf
            vSql &= "   @FlaConciliado integer," & vbCrLf
            vSql &= "   @SeqFor        integer   " & vbCrLf
            vSql &= "" & vbCrLf
            ' With zero rows in Inserted, for example an UPDATE that matched nothing, no variable
            ' is assigned. @FlaGeraMov1 then stays NULL, control reaches the final DELETE, and its
            ' test CodMov = NULL matches no row.
            vSql &= "SELECT  " & vbCrLf
            vSql &= "   @SeqReg     = Inserted.SeqReg ," & vbCrLf
            ' When no payment document matches, the LEFT JOIN gives NULL, and the currency falls
            ' back to 'R'. Every other FinMovPagamento value is NULL in that case.
            vSql &= "   @CodMoe     = COALESCE(FinMovPagamento.CodMoe, 'R') ," & vbCrLf
            ' The item's VlrTotal becomes @ValorMoe. It is both the value posted through
            ' GravaMovItem and the value stored in FinTipPagamento.VlrTotal by the block that
            ' learns payment types.
            vSql &= "   @ValorMoe   = Inserted.VlrTotal," & vbCrLf
            vSql &= "   @FlaDC      = Inserted.FlaDC, " & vbCrLf
            vSql &= "   @Descricao  = Inserted.Observacao," & vbCrLf
            vSql &= "   @TipCta     = Inserted.TipCta," & vbCrLf
            vSql &= "   @CodGrp     = Inserted.CodGrpCta ," & vbCrLf
            vSql &= "   @CodCta     = Inserted.CodCta ," & vbCrLf
            vSql &= "   @CodGrpSub  = Inserted.CodGrpSubCta ," & vbCrLf
            vSql &= "   @CodSubCta  = Inserted.CodSubCta ," & vbCrLf
            vSql &= "   @SeqBudget  = Inserted.SeqBudget ," & vbCrLf
            vSql &= "   @SeqHis     = Inserted.SeqHis, " & vbCrLf
            vSql &= "   @CodDoc     = FinMovPagamento.CodDoc, " & vbCrLf
            vSql &= "   @DtaOpr     = FinMovPagamento.DtaEnt," & vbCrLf
            vSql &= "   @TipMov     = FinMovPagamento.TipMov," & vbCrLf
            vSql &= "   @SeqDoc     = FinMovPagamento.SeqDoc," & vbCrLf
            vSql &= "   @SeqEmp     = FinMovPagamento.SeqEmp," & vbCrLf
            vSql &= "   @CodCtbCR   = SysContasCR.SeqHis   ," & vbCrLf
            vSql &= "   @CodCtbPag  = SysContasPag.SeqHis ,     " & vbCrLf
            vSql &= "   @FlaPag     = FinMovPagamento.FlaPag, " & vbCrLf
            vSql &= "   @FlaMovCaixa = FinMovPagamento.FlaMovCaixa," & vbCrLf
            ' @SeqFor takes the document's CodCtaCR, the same account number used in the
            ' SysContasCR join. It is later copied into SysMovCta.CodFor, which is why that column
            ' is created earlier in this block.
            vSql &= "   @SeqFor        = FinMovPagamento.CodCtaCR ,     " & vbCrLf
            vSql &= "   @FlaConciliado = FinMovPagamento.FlaConciliado " & vbCrLf
            vSql &= "FROM " & vbCrLf
            vSql &= "   Inserted" & vbCrLf
            ' LEFT JOIN keeps the item even when SeqRegPag matches no payment row. The values read
            ' from Inserted are still set, while every FinMovPagamento value and both histories
            ' come back NULL.
            vSql &= "   LEFT JOIN FinMovPagamento " & vbCrLf
            vSql &= "     ON FinMovPagamento.SeqReg = Inserted.SeqRegPag" & vbCrLf
            ' SysContas is joined twice under two aliases. One join uses the document's receiving
            ' group and account, the other its paying pair, so both histories are read in the same
            ' SELECT.
            vSql &= "   LEFT JOIN SysContas SysContasCR  " & vbCrLf
            vSql &= "     ON SysContasCR.CodGrp = FinMovPagamento.CodGrpCtaCR AND   " & vbCrLf
            vSql &= "        SysContasCR.CodCta = FinMovPagamento.CodCtaCR   " & vbCrLf
            vSql &= "   LEFT JOIN SysContas SysContasPag  " & vbCrLf
            vSql &= "     ON SysContasPag.CodGrp = FinMovPagamento.CodGrpCtaPag AND   " & vbCrLf
            vSql &= "        SysContasPag.CodCta = FinMovPagamento.CodCtaPag           " & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "/********************************************************************" & vbCrLf
            vSql &= " * Cria movimentos padroes de acordo com a observacao inserida      *" & vbCrLf
            vSql &= " ********************************************************************/" & vbCrLf
            ' Learns a reusable payment type from the item's note. A NULL, empty or all-space note
            ' skips this block. The key is the first 40 characters, cut before the first '-' and
            ' right-trimmed, so 'Frete - pedido 12' becomes 'Frete'. An existing FinTipPagamento
            ' row with that text is overwritten with this item's accounts, history, side and
            ' value; otherwise a new row is inserted.
            vSql &= "IF @Descricao IS NOT NULL " & vbCrLf
            vSql &= "   IF LTRIM(@Descricao) <> ''" & vbCrLf
            vSql &= "      BEGIN " & vbCrLf
            ' substring from position 1 with length 40 keeps at most the first 40 characters, and
            ' a shorter note is kept whole. In a 60-character note the text after character 40 is
            ' dropped before the '-' search, so a dash beyond that point does not shorten the key.
            vSql &= "      SELECT @DescTemp = substring(@Descricao,1,40)" & vbCrLf
            vSql &= "" & vbCrLf
            ' CHARINDEX returns 0 when the prefix has no '-', and the whole 40-character prefix
            ' then stays as the key. For 'Aluguel - loja 3' it returns 9, so substring keeps the
            ' first 8 characters, 'Aluguel ', and RTRIM removes the trailing space.
            vSql &= "      IF CHARINDEX('-', @DescTemp) >0 " & vbCrLf
            vSql &= "         SELECT @DescTemp = substring( @DescTemp , 1, CHARINDEX('-', @DescTemp) - 1 )  " & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "      SELECT @DescTemp = RTRIM(@DescTemp)" & vbCrLf
            vSql &= " " & vbCrLf
            ' The existence test and the UPDATE use the same WHERE. When several FinTipPagamento
            ' rows share the key text, the UPDATE rewrites all of them with this item's values.
            vSql &= "      IF EXISTS(SELECT SeqReg FROM FinTipPagamento WHERE Observacao = @DescTemp )" & vbCrLf
            vSql &= "         UPDATE " & vbCrLf
            vSql &= "            FinTipPagamento " & vbCrLf
            vSql &= "         SET " & vbCrLf
            vSql &= "            CodGrpCtaCR = @CodGrp," & vbCrLf
            vSql &= "            CodCtaCR = @CodCta," & vbCrLf
            vSql &= "            SeqBudget = @SeqBudget, " & vbCrLf
            vSql &= "            SeqHis = @SeqHis," & vbCrLf
            vSql &= "            FlaDC = @FlaDC," & vbCrLf
            vSql &= "            VlrTotal = @ValorMoe" & vbCrLf
            vSql &= "         WHERE " & vbCrLf
            vSql &= "            Observacao = @DescTemp" & vbCrLf
            vSql &= "       ELSE" & vbCrLf
            vSql &= "         INSERT " & vbCrLf
            vSql &= "            FinTipPagamento " & vbCrLf
            vSql &= "           ( Observacao," & vbCrLf
            vSql &= "             CodGrpCtaCR ," & vbCrLf
            vSql &= "             CodCtaCR ," & vbCrLf
            vSql &= "             SeqBudget , " & vbCrLf
            vSql &= "             SeqHis ," & vbCrLf
            vSql &= "             FlaDC ," & vbCrLf
            vSql &= "             VlrTotal " & vbCrLf
            vSql &= "           ) " & vbCrLf
            vSql &= "             VALUES" & vbCrLf
            vSql &= "           ( @DescTemp," & vbCrLf
            vSql &= "             @CodGrp," & vbCrLf
            vSql &= "             @CodCta,  " & vbCrLf
            vSql &= "             @SeqBudget, " & vbCrLf
            vSql &= "             @SeqHis, " & vbCrLf
            vSql &= "             @FlaDC," & vbCrLf
            vSql &= "             @ValorMoe" & vbCrLf
            vSql &= "           ) " & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "      END" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            ' A document with FlaMovCaixa 1, or one that is paid and not yet reconciled, posts
            ' with the history of the paying account (CodCtbPag) on the document side. A
            ' reconciled document otherwise posts with the history of the CodCtaCR account. With
            ' neither, @FlaGeraMov1 stays NULL and the ELSE at the end removes any CPIT entry
            ' posted earlier for this row.
            vSql &= "IF COALESCE(@FlaPag,0) = 1 AND COALESCE(@FlaConciliado,0) = 0" & vbCrLf
            ' Worked case: FlaPag 1, FlaConciliado 0 and FlaMovCaixa 0 set @FlaMovCaixa to 1 here.
            ' The next test then sets @FlaGeraMov1 to 1 and replaces @CodCtbCR with @CodCtbPag
            ' before posting.
            vSql &= "   SELECT @FlaMovCaixa = 1      " & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "IF COALESCE(@FlaMovCaixa,0) = 1" & vbCrLf
            vSql &= "   SELECT " & vbCrLf
            vSql &= "      @FlaGeraMov1 = 1," & vbCrLf
            ' Overwriting @CodCtbCR lets both GravaMovItem calls below pass one variable as the
            ' document-side history, whichever account it came from.
            vSql &= "      @CodCtbCR    = @CodCtbPag" & vbCrLf
            vSql &= "ELSE " & vbCrLf
            vSql &= "   IF COALESCE(@FlaConciliado,0) = 1 " & vbCrLf
            vSql &= "      SELECT " & vbCrLf
            vSql &= "         @FlaGeraMov1 = 1   " & vbCrLf
            vSql &= "      " & vbCrLf
            vSql &= "" & vbCrLf
            ' When neither branch above set @FlaGeraMov1, it is NULL. NULL = 1 is not true, so
            ' control goes to the ELSE at the end, which removes the CPIT entry of the item.
            vSql &= "IF @FlaGeraMov1 = 1 " & vbCrLf
            vSql &= "   BEGIN " & vbCrLf
            ' Only a NULL note gets the generated text; an empty or blank note is posted
            ' unchanged.
            vSql &= "   IF @Descricao IS NULL" & vbCrLf
            ' LTRIM(RTRIM()) strips the padding of the char(10) document number. For @CodDoc '123'
            ' plus seven spaces, the text becomes 'Compras diversas. Doc Num: 123'.
            vSql &= "      SELECT @Descricao =  'Compras diversas. Doc Num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "" & vbCrLf
            ' When FlaDC is 'D', the item's own account is on the debit side and the document
            ' account OP/'D2'/SeqDoc is on the credit side. Any other value swaps the two sides.
            ' The sub-account pair always travels with the item's side.
            vSql &= "   IF @FlaDC = 'D' " & vbCrLf
            ' The trigger uses the pair 'CPIT' and @SeqReg both here and in the SysMovCta UPDATE
            ' and the SysMovItem DELETE below. All three therefore act on the entries of this one
            ' item.
            vSql &= "      EXEC GravaMovItem " & vbCrLf
            vSql &= "         @TipMov     = 'CPIT'," & vbCrLf
            vSql &= "         @CodMov     = @SeqReg ," & vbCrLf
            vSql &= "         @TipDoc     = @TipMov," & vbCrLf
            vSql &= "         @CodDoc     = @CodDoc," & vbCrLf
            vSql &= "         @Descricao  = @Descricao," & vbCrLf
            vSql &= "         @DtaOpr     = @DtaOpr," & vbCrLf
            vSql &= "         @CodMoe     = @CodMoe," & vbCrLf
            vSql &= "         @ValorMoe   = @ValorMoe," & vbCrLf
            vSql &= "         @CodEmpCR   = @SeqEmp ," & vbCrLf
            ' On the document side only the account number varies: the type 'OP' and the group
            ' 'D2' are fixed, and the number is the payment document's SeqDoc.
            vSql &= "         @TipCtaCR   = 'OP'," & vbCrLf
            vSql &= "         @CodGrpCR   = 'D2'," & vbCrLf
            vSql &= "         @CodCtaCR   = @SeqDoc," & vbCrLf
            vSql &= "         @SeqHisCR   = @CodCtbCR," & vbCrLf
            vSql &= "      /*Parametros da conta Debito   */" & vbCrLf
            vSql &= "         @CodEmpDB   = @SeqEmp ," & vbCrLf
            ' The debit side receives the item's own type, group and account, together with its
            ' sub-group and sub-account. It also receives the item's history as @SeqHisDB.
            vSql &= "         @TipCtaDB   = @TipCta," & vbCrLf
            vSql &= "         @CodGrpDB   = @CodGrp," & vbCrLf
            vSql &= "         @CodCtaDB   = @CodCta," & vbCrLf
            vSql &= "         @CodGrpSubDB = @CodGrpSub," & vbCrLf
            vSql &= "         @CodSubCtaDB = @CodSubCta ," & vbCrLf
            vSql &= "         @SeqHisDB   = @SeqHis , " & vbCrLf
            vSql &= "      /* Parametros de Historico     */" & vbCrLf
            vSql &= "         @SeqBudget  = @SeqBudget ," & vbCrLf
            vSql &= "         @SeqHis     = @SeqHis " & vbCrLf
            vSql &= "   ELSE" & vbCrLf
            ' Any FlaDC other than 'D' takes this call, and so does NULL, because NULL = 'D' is
            ' not true. Here the document account moves to the debit parameters and the item's
            ' account to the credit parameters.
            vSql &= "      EXEC GravaMovItem " & vbCrLf
            vSql &= "         @TipMov     = 'CPIT'," & vbCrLf
            vSql &= "         @CodMov     = @SeqReg ," & vbCrLf
            vSql &= "         @TipDoc     = @TipMov," & vbCrLf
            vSql &= "         @CodDoc     = @CodDoc," & vbCrLf
            vSql &= "         @Descricao  = @Descricao," & vbCrLf
            vSql &= "         @DtaOpr     = @DtaOpr," & vbCrLf
            vSql &= "         @CodMoe     = @CodMoe," & vbCrLf
            vSql &= "         @ValorMoe   = @ValorMoe," & vbCrLf
            vSql &= "         @CodEmpCR   = @SeqEmp ," & vbCrLf
            vSql &= "         @TipCtaCR   = @TipCta," & vbCrLf
            vSql &= "         @CodGrpCR   = @CodGrp," & vbCrLf
            vSql &= "         @CodCtaCR   = @CodCta," & vbCrLf
            vSql &= "         @CodGrpSubCR = @CodGrpSub," & vbCrLf
            vSql &= "         @CodSubCtaCR = @CodSubCta ," & vbCrLf
            vSql &= "         @SeqHisCR   = @SeqHis ," & vbCrLf
            vSql &= "      /*Parametros da conta Debito   */" & vbCrLf
            vSql &= "         @CodEmpDB   = @SeqEmp ," & vbCrLf
            vSql &= "         @TipCtaDB   = 'OP'," & vbCrLf
            vSql &= "         @CodGrpDB   = 'D2'," & vbCrLf
            vSql &= "         @CodCtaDB   = @SeqDoc ," & vbCrLf
            vSql &= "         @SeqHisDB   = @CodCtbCR," & vbCrLf
            vSql &= "      /* Parametros de Historico     */       " & vbCrLf
            vSql &= "         @SeqBudget  = @SeqBudget ," & vbCrLf
            vSql &= "         @SeqHis     = @SeqHis" & vbCrLf
            vSql &= "   " & vbCrLf
            ' Copies FinMovPagamento.CodCtaCR into CodFor of the SysMovCta rows with TipMov 'CPIT'
            ' and this item's SeqReg. When no payment document matched, CodFor becomes NULL.
            vSql &= "   UPDATE " & vbCrLf
            vSql &= "      SysMovCta " & vbCrLf
            vSql &= "   SET " & vbCrLf
            vSql &= "      CodFor = @SeqFor" & vbCrLf
            vSql &= "   WHERE " & vbCrLf
            vSql &= "      TipMov = 'CPIT' AND " & vbCrLf
            vSql &= "      CodMov = @SeqReg " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "   END   " & vbCrLf
            vSql &= "ELSE " & vbCrLf
            ' Deleting on this path keeps the ledger in step when a document loses its paid, cash
            ' or reconciled state. An entry posted earlier is removed rather than left behind.
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'CPIT' AND CodMov = @SeqReg" & vbCrLf

            ExecutaSQL(vSql)

            vSql = ""
            ' As with FinMovItemUpd, the old trigger is dropped in a command of its own, so that
            ' the CREATE below starts its own batch.
            vSql &= "DROP TRIGGER StMovItemVdaUpd "

            ExecutaSQL(vSql)

            vSql = ""
            ' Posts sale ('VEND') and purchase ('COMP') item rows to the ledger and records
            ' free-text items as movement types. As in FinMovItemUpd, Inserted is read into scalar
            ' variables, so one row per statement is handled.
            vSql &= "CREATE TRIGGER StMovItemVdaUpd ON dbo.StMovItemVda " & vbCrLf
            ' Both UPDATE and INSERT fire this trigger. Every change to a sale or purchase item
            ' therefore reposts or removes its ledger entry and may refresh the StTipMovto
            ' template.
            vSql &= "FOR UPDATE , INSERT" & vbCrLf
            vSql &= "AS" & vbCrLf
            vSql &= "DECLARE " & vbCrLf
            ' @CodGrpDB and @TipCtaCR are not filled by the first SELECT. They are set only inside
            ' the VEND and COMP posting blocks further down.
            vSql &= "   @SeqReg       integer," & vbCrLf
            vSql &= "   @TipMov       char(4) ," & vbCrLf
            vSql &= "   @SeqEmp       integer,  " & vbCrLf
            vSql &= "   @SeqRegPed    integer,  " & vbCrLf
            vSql &= "   @CodGrpDB     char(2)," & vbCrLf
            vSql &= "   @TipCtaCR     char(2)," & vbCrLf
            vSql &= "   @CodCtaCR     integer," & vbCrLf
            vSql &= "   @SeqHisCR     integer," & vbCrLf
            vSql &= "   @SeqBudget    integer," & vbCrLf
            vSql &= "   @SeqCodSubCta integer," & vbCrLf
            vSql &= "   @CodDoc       char(10), " & vbCrLf
            vSql &= "   @FlaCtb       integer," & vbCrLf
            vSql &= "   @DtaOpr       datetime ," & vbCrLf
            vSql &= "   @DescMat      varchar(128)," & vbCrLf
            vSql &= "   @Descricao    varchar(255)," & vbCrLf
            vSql &= "   @VlrTotal     money," & vbCrLf
            vSql &= "   @FlaCPVD      char(1)," & vbCrLf
            vSql &= "   @FlaDesLiv    integer," & vbCrLf
            vSql &= "   @UN           char(3)," & vbCrLf
            vSql &= "   @VlrUnit      money," & vbCrLf
            vSql &= "   @SeqForCli    integer" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "SELECT " & vbCrLf
            ' @CodCtaCR starts as the item's SeqCodCta. The VEND and COMP blocks replace it with
            ' the note's SeqLojDest only when it is NULL.
            vSql &= "   @SeqReg           = Inserted.SeqReg," & vbCrLf
            vSql &= "   @TipMov           = Inserted.TipMov," & vbCrLf
            vSql &= "   @SeqEmp           = Inserted.SeqEmp," & vbCrLf
            vSql &= "   @VlrTotal         = Inserted.VlrTotal ," & vbCrLf
            vSql &= "   @CodCtaCR         = Inserted.SeqCodCta, " & vbCrLf
            vSql &= "   @SeqBudget        = Inserted.SeqBudget," & vbCrLf
            vSql &= "   @SeqCodSubCta     = Inserted.SeqCodSubCta," & vbCrLf
            ' The item's own description and history win. When they are NULL, the product's are
            ' used. A history fallback exists only for 'VEND' (StCadPro.SeqHis) and 'COMP'
            ' (StCadPro.SeqHisCpa); other types keep NULL.
            vSql &= "   @DescMat          = COALESCE(Inserted.Descricao, stCadPro.Descricao), " & vbCrLf
            vSql &= "   @SeqHisCR         = COALESCE(Inserted.SeqHis , " & vbCrLf
            vSql &= "                       CASE " & vbCrLf
            vSql &= "                          WHEN Inserted.TipMov = 'VEND' THEN StCadPro.SeqHis" & vbCrLf
            vSql &= "                          WHEN Inserted.TipMov = 'COMP' THEN StCadPro.SeqHisCpa" & vbCrLf
            vSql &= "                       END ), " & vbCrLf
            vSql &= "   @FlaDesLiv        = Inserted.FlaDesLiv, " & vbCrLf
            vSql &= "   @VlrUnit          = Inserted.VlrUnit, " & vbCrLf
            vSql &= "   @UN               = Inserted.UN " & vbCrLf
            vSql &= "FROM " & vbCrLf
            vSql &= "   Inserted" & vbCrLf
            ' LEFT JOIN keeps items whose CodMat matches no product. For those, the product's
            ' description and both product history fallbacks are NULL.
            vSql &= "   LEFT JOIN StCadPro   " & vbCrLf
            vSql &= "      ON CodPrd = Inserted.CodMat" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            ' TipMov decides which note and order tables are read. For a value other than 'VEND'
            ' or 'COMP', @CodDoc, @DtaOpr, @FlaCtb and @SeqForCli stay NULL, and both posting
            ' blocks later take their DELETE branches.
            vSql &= "IF @TipMov = 'VEND' " & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            vSql &= "   SELECT " & vbCrLf
            ' A NULL account on the item falls back to the note's SeqLojDest. FlaCtb becomes 0
            ' when the note or its operation code is not found, and that disables posting below.
            vSql &= "     @CodCtaCR  = COALESCE(@CodCtaCR , StMovNotaVda.SeqLojDest) ," & vbCrLf
            vSql &= "     @SeqRegPed = StMovPedVenda.SeqReg, " & vbCrLf
            vSql &= "     @CodDoc    = StMovNotaVda.CodNot, " & vbCrLf
            vSql &= "     @DtaOpr    = StMovNotaVda.DtaSai," & vbCrLf
            vSql &= "     @FlaCtb    = COALESCE(SysNatOperacao.FlaCtb, 0) ," & vbCrLf
            vSql &= "     @SeqForCli = StMovNotaVda.SeqCli " & vbCrLf
            vSql &= "   FROM " & vbCrLf
            vSql &= "     Inserted" & vbCrLf
            ' The note is matched on the item's SeqEmp, CodLoj and CodMov. The order is matched on
            ' the separate SeqEmpPed, CodLojPed and CodPed columns, so the two are located
            ' independently of each other.
            vSql &= "     LEFT JOIN StMovNotaVda" & vbCrLf
            vSql &= "        ON StMovNotaVda.SeqEmp = Inserted.SeqEmp AND" & vbCrLf
            vSql &= "           StMovNotaVda.CodLoj = Inserted.CodLoj AND" & vbCrLf
            vSql &= "           StMovNotaVda.CodMov = Inserted.CodMov" & vbCrLf
            vSql &= "     LEFT JOIN StMovPedVenda" & vbCrLf
            vSql &= "        ON StMovPedVenda.SeqEmp = Inserted.SeqEmpPed AND" & vbCrLf
            vSql &= "           StMovPedVenda.CodLoj = Inserted.CodLojPed AND" & vbCrLf
            vSql &= "           StMovPedVenda.CodMov = Inserted.CodPed" & vbCrLf
            ' SysNatOperacao is reached through the note's CfoOpr. When no note is found, no
            ' operation row matches either, and COALESCE turns the missing FlaCtb into 0.
            vSql &= "     LEFT JOIN SysNatOperacao" & vbCrLf
            vSql &= "        ON  SysNatOperacao.CodCfo = StMovNotaVda.CfoOpr" & vbCrLf
            ' 'V' or 'C' tags the StTipMovto rows, and the lookup below is by text plus this tag,
            ' so the same text is kept apart for sales and purchases. For any other TipMov,
            ' @FlaCPVD stays NULL.
            vSql &= "   SELECT @FlaCPVD = 'V' " & vbCrLf
            vSql &= "   END" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "IF @TipMov = 'COMP' " & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            vSql &= "   SELECT " & vbCrLf
            ' This mirrors the sale block, reading StMovNotaCpa and StMovPedCompra instead. The
            ' date comes from DtaEnt rather than DtaSai, and the partner comes from the note's
            ' SeqFor rather than SeqCli.
            vSql &= "     @CodCtaCR  = COALESCE(@CodCtaCR , StMovNotaCpa.SeqLojDest )," & vbCrLf
            vSql &= "     @SeqRegPed = StMovPedCompra.SeqReg,      " & vbCrLf
            vSql &= "     @CodDoc    = StMovNotaCpa.CodNot, " & vbCrLf
            vSql &= "     @DtaOpr    = StMovNotaCpa.DtaEnt," & vbCrLf
            vSql &= "     @FlaCtb    = COALESCE(SysNatOperacao.FlaCtb, 0) , " & vbCrLf
            vSql &= "     @SeqForCli = StMovNotaCpa.SeqFor " & vbCrLf
            vSql &= "   FROM " & vbCrLf
            vSql &= "     Inserted" & vbCrLf
            vSql &= "     LEFT JOIN StMovNotaCpa" & vbCrLf
            vSql &= "        ON StMovNotaCpa.SeqEmp = Inserted.SeqEmp AND" & vbCrLf
            vSql &= "           StMovNotaCpa.CodLoj = Inserted.CodLoj AND" & vbCrLf
            vSql &= "           StMovNotaCpa.CodMov = Inserted.CodMov     " & vbCrLf
            vSql &= "     LEFT JOIN StMovPedCompra" & vbCrLf
            vSql &= "        ON StMovPedCompra.SeqEmp = Inserted.SeqEmpPed AND" & vbCrLf
            vSql &= "           StMovPedCompra.CodLoj = Inserted.CodLojPed AND" & vbCrLf
            vSql &= "           StMovPedCompra.CodMov = Inserted.CodPed" & vbCrLf
            vSql &= "     LEFT JOIN SysNatOperacao" & vbCrLf
            vSql &= "        ON  SysNatOperacao.CodCfo = StMovNotaCpa.CfoOpr" & vbCrLf
            vSql &= "   SELECT @FlaCPVD = 'C'  " & vbCrLf
            vSql &= "   END" & vbCrLf
            vSql &= "/***************************************************************************" & vbCrLf
            vSql &= " *   Procedure de criacao de tipos de movimentos" & vbCrLf
            vSql &= " ***************************************************************************/" & vbCrLf
            ' Only free-description items (FlaDesLiv = 1) with a non-blank description are
            ' recorded. An existing StTipMovto row with the same text and tag gets the current
            ' unit and unit price; otherwise one is inserted.
            vSql &= "IF @FlaDesLiv = 1" & vbCrLf
            ' The three nested IFs have no BEGIN of their own. Each governs only the next
            ' statement, so the BEGIN...END block runs only when all three conditions hold.
            vSql &= "   IF @DescMat IS NOT NULL" & vbCrLf
            vSql &= "     IF LTRIM(@DescMat) <> ''" & vbCrLf
            vSql &= "        BEGIN" & vbCrLf
            ' The lookup uses both text and tag. When @FlaCPVD is NULL, FlaCPVD = NULL is never
            ' true, so the EXISTS test fails and the INSERT path is taken.
            vSql &= "        IF EXISTS(SELECT SeqReg" & vbCrLf
            vSql &= "                  From StTipMovto" & vbCrLf
            vSql &= "                  Where" & vbCrLf
            vSql &= "                     Observacao = @DescMat AND" & vbCrLf
            vSql &= "                     FlaCPVD = @FlaCPVD)" & vbCrLf
            vSql &= "           Update" & vbCrLf
            vSql &= "              StTipMovto" & vbCrLf
            vSql &= "           SET" & vbCrLf
            vSql &= "              UN        = @UN," & vbCrLf
            ' The template keeps the unit price, not the line total, in its VlrTotal column. For
            ' example, 3 units at 10.00 store 10.00.
            vSql &= "              VlrTotal  = @VlrUnit" & vbCrLf
            vSql &= "           Where" & vbCrLf
            vSql &= "              Observacao = @DescMat AND" & vbCrLf
            vSql &= "              FlaCPVD    = @FlaCPVD"
            vSql &= "         Else" & vbCrLf
            vSql &= "           Insert StTipMovto" & vbCrLf
            vSql &= "             ( FlaCPVD," & vbCrLf
            vSql &= "               Observacao," & vbCrLf
            vSql &= "               UN," & vbCrLf
            vSql &= "               VlrTotal" & vbCrLf
            vSql &= "             ) VALUES (" & vbCrLf
            vSql &= "               @FlaCPVD," & vbCrLf
            vSql &= "               @DescMat," & vbCrLf
            vSql &= "               @UN," & vbCrLf
            vSql &= "               @VlrUnit" & vbCrLf
            vSql &= "             )" & vbCrLf
            vSql &= "        End" & vbCrLf
            vSql &= "/******************************************   " & vbCrLf
            vSql &= " * Area de gravacao do movimento contabil *" & vbCrLf
            vSql &= " ******************************************/   " & vbCrLf
            ' Sales post only when the operation code has FlaCtb = 1. Without an order (SeqRegPed
            ' NULL or 0) the credit account type is 'RS'; with an order it is 'OP'. The credit
            ' goes to group '05', sub-group '15'. The debit goes to the customer on OP/'09'.
            vSql &= "IF @TipMov = 'VEND' AND @FlaCtb = 1 " & vbCrLf
            vSql &= "   BEGIN " & vbCrLf
            vSql &= "   /* CONTA NOTA FISCAL DE VENDA */ " & vbCrLf
            ' When no order is found, the LEFT JOIN leaves @SeqRegPed NULL. An order SeqReg of 0
            ' is treated the same way, so both cases post with credit type 'RS'.
            vSql &= "   IF @SeqRegPed IS NULL OR @SeqRegPed = 0      " & vbCrLf
            vSql &= "      SELECT @CodGrpDB  = 'D8'," & vbCrLf
            vSql &= "             @TipCtaCR  = 'RS' " & vbCrLf
            vSql &= "   /* CONTA PEDIDO DE VENDA  */" & vbCrLf
            vSql &= "   ELSE" & vbCrLf
            vSql &= "      SELECT @CodGrpDB  = 'D7'," & vbCrLf
            vSql &= "             @TipCtaCR  = 'OP' " & vbCrLf
            vSql &= "" & vbCrLf
            ' For @CodDoc '123' and @DescMat 'Parafuso', the text becomes 'Nota Fiscal de Venda
            ' [123] - Parafuso'. Both parts are trimmed on both sides first.
            vSql &= "   SELECT @Descricao =  'Nota Fiscal de Venda [' + ltrim(rtrim(@CodDoc)) + '] - ' + ltrim(rtrim(@DescMat)) " & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "   EXEC GravaMovItem " & vbCrLf
            ' 'NFVD' with the item's SeqReg is the pair that the ELSE below and the
            ' StMovItemVdaDel trigger use to find this item's sale entry.
            vSql &= "      @TipMov       = 'NFVD', " & vbCrLf
            vSql &= "      @CodMov       = @SeqReg ," & vbCrLf
            vSql &= "      @TipDoc       = 'NFVD'," & vbCrLf
            vSql &= "      @CodDoc       = @CodDoc," & vbCrLf
            vSql &= "      @Descricao    = @Descricao," & vbCrLf
            vSql &= "      @DtaOpr       = @DtaOpr, " & vbCrLf
            ' Sale and purchase entries always carry currency 'R'. Unlike FinMovItemUpd, this
            ' trigger reads no currency from a document.
            vSql &= "      @CodMoe       = 'R',      " & vbCrLf
            vSql &= "      @ValorMoe     = @VlrTotal," & vbCrLf
            vSql &= "   /*Parametros da conta credito (Resultado)  */" & vbCrLf
            vSql &= "      @CodEmpCR     = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaCR     = @TipCtaCR, " & vbCrLf
            vSql &= "      @CodGrpCR     = '05'," & vbCrLf
            vSql &= "      @CodCtaCR     = @CodCtaCR," & vbCrLf
            vSql &= "      @CodGrpSubCR  = '15'," & vbCrLf
            vSql &= "      @CodSubCtaCR  = @SeqCodSubCta," & vbCrLf
            vSql &= "      @SeqHisCR     = @SeqHisCR," & vbCrLf
            vSql &= "   /*Parametros da conta Debito (Cliente) */" & vbCrLf
            vSql &= "      @CodEmpDB     = @SeqEmp,      " & vbCrLf
            vSql &= "      @TipCtaDB     = 'OP', " & vbCrLf
            vSql &= "      @CodGrpDB     = '09'," & vbCrLf
            vSql &= "      @CodCtaDB     = @SeqForCli  ," & vbCrLf
            vSql &= "      @SeqBudget    = @SeqBudget," & vbCrLf
            vSql &= "      @SeqHis       = @SeqHisCR   " & vbCrLf
            vSql &= "" & vbCrLf
            ' Stores the customer in SysMovCta.CodFor for the item's NFVD movement, in the same
            ' way FinMovItemUpd stores @SeqFor for CPIT.
            vSql &= "   UPDATE " & vbCrLf
            vSql &= "      SysMovCta " & vbCrLf
            vSql &= "   SET " & vbCrLf
            vSql &= "      CodFor = @SeqForCli" & vbCrLf
            vSql &= "   WHERE " & vbCrLf
            vSql &= "      TipMov = 'NFVD' AND " & vbCrLf
            vSql &= "      CodMov = @SeqReg" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "   END" & vbCrLf
            ' This branch runs for every row that does not qualify, purchases included. Once
            ' FlaCtb is 0, the next update of the item removes its NFVD entries.
            vSql &= "ELSE " & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'NFVD' AND CodMov = @SeqReg" & vbCrLf
            vSql &= "" & vbCrLf
            ' Purchase posting mirrors the sale with the sides swapped: the debit is on type 'RS'
            ' and the credit on the supplier account OP/'03'. The entries are of type 'NFCP', and
            ' rows that do not qualify lose any NFCP entry.
            vSql &= "IF @TipMov = 'COMP' AND @FlaCtb = 1 " & vbCrLf
            vSql &= "   BEGIN " & vbCrLf
            vSql &= "   /* CONTA NOTA FISCAL DE VENDA */ " & vbCrLf
            ' The same rule as for sales: a NULL or 0 order gives credit type 'RS', and any other
            ' value gives 'OP'.
            vSql &= "   IF @SeqRegPed IS NULL OR @SeqRegPed = 0" & vbCrLf
            vSql &= "      SELECT @CodGrpDB  = 'DB'," & vbCrLf
            vSql &= "             @TipCtaCR  = 'RS' " & vbCrLf
            vSql &= "   /* CONTA PEDIDO DE VENDA  */" & vbCrLf
            vSql &= "   ELSE" & vbCrLf
            vSql &= "      SELECT @CodGrpDB  = 'D1'," & vbCrLf
            vSql &= "             @TipCtaCR  = 'OP' " & vbCrLf
            vSql &= "" & vbCrLf
            ' For @CodDoc '456' the text becomes 'Nota fiscal de Compra Doc Num: 456'. Unlike the
            ' sale text, it does not include the item description.
            vSql &= "   SELECT @Descricao =  'Nota fiscal de Compra Doc Num: ' + ltrim(rtrim(@CodDoc)) " & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "   EXEC GravaMovItem " & vbCrLf
            ' 'NFCP' keyed by the item's SeqReg is also one of the five types that StMovItemVdaDel
            ' removes when the item is deleted.
            vSql &= "      @TipMov       = 'NFCP', " & vbCrLf
            vSql &= "      @CodMov       = @SeqReg ," & vbCrLf
            vSql &= "      @TipDoc       = 'NFCP'," & vbCrLf
            vSql &= "      @CodDoc       = @CodDoc, " & vbCrLf
            vSql &= "      @Descricao    = @Descricao," & vbCrLf
            vSql &= "      @DtaOpr       = @DtaOpr, " & vbCrLf
            vSql &= "      @CodMoe       = 'R'," & vbCrLf
            vSql &= "      @ValorMoe     = @VlrTotal," & vbCrLf
            vSql &= "   /*Parametros da conta debito (Resultado)  */" & vbCrLf
            vSql &= "      @CodEmpDB     = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaDB     = 'RS', " & vbCrLf
            vSql &= "      @CodGrpDB     = @TipCtaCR," & vbCrLf
            vSql &= "      @CodCtaDB     = @CodCtaCR," & vbCrLf
            vSql &= "      @CodGrpSubDB  = '15'," & vbCrLf
            vSql &= "      @CodSubCtaDB  = @SeqCodSubCta,      " & vbCrLf
            vSql &= "      @SeqHisDB     = @SeqHisCR," & vbCrLf
            vSql &= "   /*Parametros da conta credito (Fornecedor)  */" & vbCrLf
            vSql &= "      @CodEmpCR     = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaCR     = 'OP'," & vbCrLf
            vSql &= "      @CodGrpCR     = '03'," & vbCrLf
            vSql &= "      @CodCtaCR     = @SeqForCli," & vbCrLf
            vSql &= "      @SeqBudget    = @SeqBudget," & vbCrLf
            vSql &= "      @SeqHis       = @SeqHisCR   " & vbCrLf
            vSql &= "" & vbCrLf
            ' Stores the supplier, read from the purchase note's SeqFor, in SysMovCta.CodFor for
            ' the item's NFCP movement.
            vSql &= "   UPDATE " & vbCrLf
            vSql &= "      SysMovCta " & vbCrLf
            vSql &= "   SET " & vbCrLf
            vSql &= "      CodFor = @SeqForCli" & vbCrLf
            vSql &= "   WHERE " & vbCrLf
            vSql &= "      TipMov = 'NFCP' AND " & vbCrLf
            vSql &= "      CodMov = @SeqReg" & vbCrLf
            vSql &= "   END" & vbCrLf
            vSql &= "ELSE " & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'NFCP' AND CodMov = @SeqReg" & vbCrLf

            ExecutaSQL(vSql)

            vSql = ""
            ' Recording the version is the last act of the step, since the next step reads this
            ' value to decide whether it runs.
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        ' Step 100675 adds its columns first, then retypes the CST columns, inserts two operation
        ' codes and rewrites existing Simples Nacional codes. The columns have to come first
        ' because the later updates write SysNatOperacao.AliICMSCreSN, which is added here.
        vVersao = "100675"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' All 29 column texts go to ExecutaSQL in one call. Each text checks for its own
            ' column, so a rerun adds only the ones still missing.
            vSql &= gFunSQLCriaCampo("SysNatOperacao", "FlaNaoTot", "int NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "FlaNaoTot", "int NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "VlrOutro", "money NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "CodCfo", "char(6) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "VersaoXML", "char(10) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "CodCRT", "int NULL")
            vSql &= gFunSQLCriaCampo("StCliente", "SUFRAMA", "char(40) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "FlaRetira", "integer NULL")
            vSql &= gFunSQLCriaCampo("StMovNotaCST", "CodCFOPTmp", "char(10) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "NatOperacao", "varchar(255) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ImpNumDI", "varchar(10) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ImpLocDes", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ImpUFDes", "varchar(2) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ImpCodExp", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ImpCodFab", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ImpDtaDI", "datetime NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ImpDtaDes", "datetime NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "ImpNumAdi", "varchar(3) NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "ImpNumSeq", "varchar(3) NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "ImpDesDI", "money NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "ImpCodFab", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ContxJust", "varchar(256)  NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "ContdhCont", "varchar(30)  NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "AliICMSCreSN", "money NULL")
            vSql &= gFunSQLCriaCampo("SysNatOperacao", "AliICMSCreSN", "money NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "AliICMSCreSN", "money NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "VlrIcmsCreSN", "money NULL")
            vSql &= gFunSQLCriaCampo("stmovnotavda", "VlrIcmsCreSN", "money NULL")
            vSql &= gFunSQLCriaCampo("SysNatOperacao", "FlaNaoFat", "int NULL")
            ExecutaSQL(vSql)

            ' Both CST columns are widened to char(5) with the collation of StMovItemVda.SitTrib.
            ' ALTER COLUMN without COLLATE takes the database default, which may differ from
            ' SitTrib and make comparisons between the columns fail with a collation conflict.
            ' When vColl is empty the columns get the database default.
            vColl = gFunVerificaColletion(gdbsys, "StMovItemVda", "SitTrib")

            If vColl <> "" Then
                vSql = "ALTER TABLE SysNatOperacao ALTER COLUMN CST char(5) COLLATE " & vColl & "  "
                ExecutaSQL(vSql)
            Else
                vSql = "ALTER TABLE SysNatOperacao ALTER COLUMN CST char(5) "
                ExecutaSQL(vSql)
            End If

            If vColl <> "" Then
                vSql = "ALTER TABLE StMovNotaCST ALTER COLUMN CodCST char(5) COLLATE " & vColl & "  "
                ExecutaSQL(vSql)
            Else
                vSql = "ALTER TABLE StMovNotaCST ALTER COLUMN CodCST char(5) "
                ExecutaSQL(vSql)
            End If

            ' LIKE without wildcards matches only CodCfo '6405' itself. Its FlaPadrao is cleared
            ' before the codes 640401 and 640402 below are inserted with FlaPadrao 1.
            vSql = "UPDATE SysNatOperacao SET Flapadrao = 0 WHERE CodCfo like '6405' "
            ExecutaSQL(vSql)

            vSql = ""
            ' Each new code is inserted only when absent. Its 27 per-state SysNatEst rows go in
            ' the same BEGIN...END, so a rerun adds neither the code nor duplicate state rows. A
            ' code that already exists keeps its state rows unchanged.
            vSql &= "IF NOT EXISTS (SELECT * FROM SysNatOperacao WHERE CodCfo = '640401') "
            vSql &= "   BEGIN "
            ' Both new codes have FlaPadrao 1, AliICMS 18 and CST '60'. They differ only in
            ' FlaIncIPI (0 and 1), ComNat, and FlaModoVenda (1 and 0).
            vSql &= "   INSERT INTO SysNatOperacao (CodCfo,    NomCfo,  FlaSimRem, FlaServ, FlaDev, AliICMS, AliIPI, FlaIncIPI, FlaEnt,                    ComNat, FlaImp, FlaPadrao, FlaOutUF, FlaTipICMS, FlaModoVenda, FlaRegTrib, RedICMS, FlaSubTrib,  CST, FlaNaoICMS, RedICMSST) VALUES "
            vSql &= "                              ('640401', 'Vendas',         0,       0,      0,      18,      0,         0,      0, 'ContSubstituido-Revenda',      0,         1,        1,          0,            1,          0,       0,          0, '60',          1,         0) "
            ' SysNatEst holds one rate per state for the code: 'SP' gets 18; 'MG', 'PR', 'RJ',
            ' 'RS' and 'SC' get 12; the other 21 states get 7.
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'AC', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'AL', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'AM', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'AP', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'BA', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'CE', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'DF', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'ES', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'GO', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'MA', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'MG', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'MS', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'MT', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'PA', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'PB', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'PE', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'PI', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'PR', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'RJ', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'RN', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'RO', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'RR', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'RS', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'SC', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'SE', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'SP', 18) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640401', 'TO', 7) "
            vSql &= "   END "
            ' The second code repeats the same guard, the same 27 states and the same rates as the
            ' first.
            vSql &= "IF NOT EXISTS (SELECT * FROM SysNatOperacao WHERE CodCfo = '640402') "
            vSql &= "   BEGIN "
            vSql &= "   INSERT INTO SysNatOperacao (CodCfo,    NomCfo,  FlaSimRem, FlaServ, FlaDev, AliICMS, AliIPI, FlaIncIPI, FlaEnt,                        ComNat, FlaImp, FlaPadrao, FlaOutUF, FlaTipICMS, FlaModoVenda, FlaRegTrib, RedICMS, FlaSubTrib,  CST, FlaNaoICMS, RedICMSST) VALUES "
            vSql &= "                              ('640402', 'Vendas',         0,       0,      0,      18,      0,         1,      0, 'Cont Substituido-Consumidor',      0,         1,        1,          0,            0,          0,       0,          0, '60',          1,         0) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'AC', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'AL', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'AM', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'AP', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'BA', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'CE', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'DF', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'ES', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'GO', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'MA', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'MG', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'MS', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'MT', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'PA', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'PB', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'PE', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'PI', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'PR', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'RJ', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'RN', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'RO', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'RR', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'RS', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'SC', 12) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'SE', 7) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'SP', 18) "
            vSql &= "   INSERT INTO SysNatEst (CodCfo, UF, AliICMS) values ('640402', 'TO', 7) "
            vSql &= "   END "
            ' Both guarded blocks, with their 54 state rows, are sent in one call.
            ExecutaSQL(vSql)

            ' The four updates depend on running in this order. This one turns CST '41' into '101'
            ' for codes whose characters 2 to 4 are '101' or '102' (for example '5102' gives
            ' '102'), where the note says both that the issuer is under Simples Nacional and that
            ' ICMS credit is allowed. The next two updates then match the rows that now carry
            ' '101'.
            vSql = ""
            vSql &= "UPDATE "
            vSql &= "   SysNatOperacao "
            vSql &= "SET "
            vSql &= "   CST = '101' "
            vSql &= "WHERE "
            vSql &= "   CST = '41' and "
            vSql &= "   (substring(CodCfo,2,3) = '102' or substring(CodCfo,2,3) = '101') and  "
            ' With % on both sides, LIKE matches the phrase anywhere in Observacao. Whether letter
            ' case matters follows the column's collation.
            vSql &= "   Observacao like '%OPTANTE PELO SIMPLES NACIONAL%' and  "
            vSql &= "   Observacao like '%PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS%' "
            ExecutaSQL(vSql)

            ' Moves the normal rate into the credit rate and zeroes the normal one; for example
            ' AliICMS 3.5 becomes AliICMSCreSN 3.5 and AliICMS 0. The AliICMSCreSN IS NULL test
            ' lets this happen only once. A second pass would otherwise copy the 0 over the saved
            ' rate.
            vSql = ""
            vSql &= "UPDATE "
            vSql &= "   SysNatOperacao "
            vSql &= "SET "
            vSql &= "   AliICMSCreSN = AliICMS, "
            vSql &= "   AliICMS = 0 "
            vSql &= "WHERE "
            vSql &= "   CST = '101' and "
            vSql &= "   Observacao like '%OPTANTE PELO SIMPLES NACIONAL%' and  "
            vSql &= "   Observacao like '%PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS%' and "
            vSql &= "   AliICMSCreSN IS NULL "
            ExecutaSQL(vSql)

            ' Replaces the note with a standard text. The vbCrLf pieces fall inside the SQL string
            ' literal, so the stored text holds line breaks. The << >> markers are stored exactly
            ' as written. The new text still contains both phrases tested in the WHERE, so
            ' rerunning the step matches the same rows.
            vSql = ""
            vSql &= "UPDATE "
            vSql &= "   SysNatOperacao "
            vSql &= "SET "
            vSql &= "   Observacao = '- DOCUMENTO EMITIDO POR ME OU EPP OPTANTE PELO SIMPLES NACIONAL" & vbCrLf
            vSql &= "- NÃO GERA DIREITO A CRÉDITO FISCAL DE IPI" & vbCrLf
            vSql &= "- PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS NO VALOR DE R$<<StMovNotaVda.VlrIcmsCreSN|R$#,##0.00||1>> CORRESPONDENTE À ALÍQUOTA DE <<StMovNotaVda.AliICMSCreSN|0.00||1>>%, NOS TERMOS DO ART.  23 DA LC 123/2006' "
            vSql &= "WHERE "
            vSql &= "   CST = '101' and "
            vSql &= "   Observacao like '%OPTANTE PELO SIMPLES NACIONAL%' and  "
            vSql &= "   Observacao like '%PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS%' "
            ExecutaSQL(vSql)

            ' Simples Nacional codes whose note lacks the credit phrase go from '41' to '102'. The
            ' note rewrite above touches only CST '101' rows, so it does not change which rows
            ' match here.
            vSql = ""
            vSql &= "UPDATE "
            vSql &= "   SysNatOperacao "
            vSql &= "SET "
            vSql &= "   CST = '102' "
            vSql &= "WHERE "
            vSql &= "   CST = '41' and "
            vSql &= "   (substring(CodCfo,2,3) = '102' or substring(CodCfo,2,3) = '101') and  "
            vSql &= "   Observacao like '%OPTANTE PELO SIMPLES NACIONAL%' and  "
            vSql &= "   Observacao not like '%PERMITE O APROVEITAMENTO DO CRÉDITO DE ICMS%' "
            ExecutaSQL(vSql)

            vSql = ""
            ' Unlike mSubAtualizaDB16, which passes the version as a parameter, this routine
            ' concatenates vVersao into the text. vVersao always holds one of the fixed six-digit
            ' literals set before each test.
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100677"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' The table is keyed by SeqReg alone, so it holds at most one row per SeqReg, each
            ' with three text columns.
            vSql &= "CREATE TABLE [StMovNotaVdaNFe] ( "
            vSql &= " [SeqReg] [int] NOT NULL , "
            vSql &= " [ArqNFeGer] [text] NULL , "
            vSql &= " [ArqNFeAut] [text] NULL , "
            vSql &= " [ArqNFeCan] [text] NULL , "
            vSql &= " CONSTRAINT [PK_StMovNotaVdaNFe2] PRIMARY KEY  CLUSTERED  "
            vSql &= " ( "
            vSql &= "    [SeqReg] "
            vSql &= " )  ON [PRIMARY]  "
            vSql &= ") ON [PRIMARY] "

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100678"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' The rates are money columns, which keep four decimal places, so values such as 1.65
            ' or 7.6 are stored exactly.
            vSql &= gFunSQLCriaCampo("SysNatOperacao", "AliPIS", "money NULL")
            vSql &= gFunSQLCriaCampo("SysNatOperacao", "AliCofins", "money NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "AliPIS", "money NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "AliCofins", "money NULL")

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)

        End If
        vSql = ""
        vVersao = "100679"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= gFunSQLCriaCampo("StCadpro", "FlaExp", "int NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "CgcDes_SADIC", "char(14) NULL")

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If
        vSql = ""
        ' Step 100684 replaces the delete trigger of StMovItemVda, changes StCliente.CodCliRef
        ' together with its index, and adds one SegAtividade row.
        vVersao = "100684"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' The old trigger is dropped in a separate command, so the CREATE TRIGGER below starts
            ' its own batch.
            vSql &= "DROP TRIGGER StMovItemVdaDel "
            ExecutaSQL(vSql)

            vSql = ""
            ' When an item is deleted, this removes its ledger entries of five types (NFVD, NFDF,
            ' NFCP, DVCP, DVVD) keyed by the item's SeqReg. As in the update triggers, only one
            ' deleted row is read into the variables.
            vSql &= "CREATE TRIGGER StMovItemVdaDel ON dbo.StMovItemVda " & vbCrLf
            ' Deleted holds the removed rows. When a DELETE removes none, @SeqReg stays NULL and
            ' the five ledger deletes match nothing.
            vSql &= "FOR DELETE " & vbCrLf
            vSql &= "AS" & vbCrLf
            vSql &= "DECLARE " & vbCrLf
            vSql &= "   @Qtde       money," & vbCrLf
            vSql &= "   @SeqReg     integer," & vbCrLf
            vSql &= "   @TipMov     char(4) ," & vbCrLf
            vSql &= "   @CodMov     integer," & vbCrLf
            vSql &= "   @SeqLoj     integer,  " & vbCrLf
            vSql &= "   @SeqEmp     integer,  " & vbCrLf
            vSql &= "   @CodMat     char(10),  " & vbCrLf
            vSql &= "   @CodVar     char(10)," & vbCrLf
            vSql &= "   @SeqAlt     integer," & vbCrLf
            vSql &= "   @Descricao  varchar(255)," & vbCrLf
            vSql &= "   @CodDoc     char(10), " & vbCrLf
            vSql &= "   @DtaOpr     datetime ," & vbCrLf
            vSql &= "   @FlaDesLiv  integer," & vbCrLf
            vSql &= "   @CodMovOrc integer," & vbCrLf
            vSql &= "   @SeqEmpOrc integer," & vbCrLf
            vSql &= "   @CodLojOrc integer" & vbCrLf
            vSql &= "SELECT " & vbCrLf
            vSql &= "   @SeqReg     = SeqReg," & vbCrLf
            vSql &= "   @Qtde       = Qtde , " & vbCrLf
            vSql &= "   @TipMov     = TipMov," & vbCrLf
            vSql &= "   @CodMov     = CodMov," & vbCrLf
            vSql &= "   @SeqEmp     = SeqEmp," & vbCrLf
            vSql &= "   @SeqLoj     = CodLoj," & vbCrLf
            vSql &= "   @CodMat     = CodMat," & vbCrLf
            vSql &= "   @CodVar     = CodVar," & vbCrLf
            vSql &= "   @SeqAlt     = SeqAlt," & vbCrLf
            vSql &= "   @FlaDesLiv  = FlaDesLiv," & vbCrLf
            vSql &= "   @CodMovOrc  = CodPed," & vbCrLf
            vSql &= "   @SeqEmpOrc  = SeqEmpPed," & vbCrLf
            vSql &= "   @CodLojOrc  = CodLojPed" & vbCrLf
            vSql &= "FROM " & vbCrLf
            vSql &= "   DELETED" & vbCrLf
            ' Each ledger type is removed by its own statement, keyed only by @SeqReg, without
            ' looking at the item's TipMov. An item loses any of these entries whatever kind of
            ' item it was.
            vSql &= "DELETE " & vbCrLf
            vSql &= "   SysMovItem " & vbCrLf
            vSql &= "WHERE " & vbCrLf
            vSql &= "   TipMov = 'NFVD' AND " & vbCrLf
            vSql &= "   CodMov = @SeqReg" & vbCrLf
            vSql &= "DELETE " & vbCrLf
            vSql &= "   SysMovItem " & vbCrLf
            vSql &= "WHERE " & vbCrLf
            vSql &= "   TipMov = 'NFDF' AND " & vbCrLf
            vSql &= "   CodMov = @SeqReg" & vbCrLf
            vSql &= "DELETE " & vbCrLf
            vSql &= "   SysMovItem " & vbCrLf
            vSql &= "WHERE " & vbCrLf
            vSql &= "   TipMov = 'NFCP' AND " & vbCrLf
            vSql &= "   CodMov = @SeqReg" & vbCrLf
            vSql &= "DELETE " & vbCrLf
            vSql &= "   SysMovItem " & vbCrLf
            vSql &= "WHERE " & vbCrLf
            vSql &= "   TipMov = 'DVCP' AND " & vbCrLf
            vSql &= "   CodMov = @SeqReg" & vbCrLf
            vSql &= "DELETE " & vbCrLf
            vSql &= "   SysMovItem " & vbCrLf
            vSql &= "WHERE " & vbCrLf
            vSql &= "   TipMov = 'DVVD' AND " & vbCrLf
            vSql &= "   CodMov = @SeqReg" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "GOTO FIM" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "/*******************************" & vbCrLf
            vSql &= " *   Venda  de estoque         *    " & vbCrLf
            vSql &= " *******************************/" & vbCrLf
            vSql &= "IF @TipMov = 'VEND' AND @FlaDesLiv = 0 " & vbCrLf
            vSql &= "   /*******************************************" & vbCrLf
            vSql &= "    * Acerto da quantidade entregue do pedido *" & vbCrLf
            vSql &= "    *******************************************/" & vbCrLf
            vSql &= "   IF @CodMovOrc IS NOT NULL " & vbCrLf
            vSql &= "      UPDATE " & vbCrLf
            vSql &= "         stMovItemPed " & vbCrLf
            vSql &= "      SET " & vbCrLf
            vSql &= "         QtdeAte  = QtdeAte  - @Qtde," & vbCrLf
            vSql &= "         QtdeVend = QtdeVend - @Qtde" & vbCrLf
            vSql &= "      WHERE  " & vbCrLf
            vSql &= "         SeqEmp = @SeqEmpOrc AND " & vbCrLf
            vSql &= "         TipMov = 'VEND' AND " & vbCrLf
            vSql &= "         CodLoj = @CodLojOrc AND " & vbCrLf
            vSql &= "         CodMov = @CodMovOrc AND " & vbCrLf
            vSql &= "         CodMat = @CodMat AND " & vbCrLf
            vSql &= "         CodVar = @CodVar" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "/*******************************" & vbCrLf
            vSql &= " *   Entrada de material       *    " & vbCrLf
            vSql &= " *******************************/" & vbCrLf
            vSql &= "IF @TipMov = 'COMP' AND @FlaDesLiv = 0 " & vbCrLf
            vSql &= "   /*******************************************" & vbCrLf
            vSql &= "    * Acerto da quantidade entregue do pedido *" & vbCrLf
            vSql &= "    *******************************************/" & vbCrLf
            vSql &= "   IF @CodMovOrc IS NOT NULL " & vbCrLf
            vSql &= "      UPDATE " & vbCrLf
            vSql &= "         stMovItemPed " & vbCrLf
            vSql &= "      SET " & vbCrLf
            vSql &= "         QtdeAte  = QtdeAte  - @Qtde," & vbCrLf
            vSql &= "         QtdeVend = QtdeVend - @Qtde" & vbCrLf
            vSql &= "      WHERE  " & vbCrLf
            vSql &= "         SeqEmp = @SeqEmpOrc AND " & vbCrLf
            vSql &= "         TipMov = 'COMP' AND " & vbCrLf
            vSql &= "         CodLoj = @CodLojOrc AND " & vbCrLf
            vSql &= "         CodMov = @CodMovOrc AND " & vbCrLf
            vSql &= "         CodMat = @CodMat AND " & vbCrLf
            vSql &= "         CodVar = @CodVar" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "FIM:" & vbCrLf

            ExecutaSQL(vSql)

            vSql = ""
            ' The index is dropped before the change and created again under the same name
            ' afterwards. SQL Server refuses to change the length of a char column while an index
            ' depends on it.
            vSql &= "DROP INDEX StCliente.CodCliRef "
            ExecutaSQL(vSql)

            vSql = ""
            ' Existing values keep their content and are padded with spaces to 20 characters. The
            ' column stays nullable.
            vSql &= "ALTER TABLE StCliente ALTER COLUMN CodCliRef char(20) NULL  " & vbCrLf

            ExecutaSQL(vSql)

            vSql = ""
            ' Recreates the index under its old name on the same single column, as a plain
            ' nonunique index.
            vSql &= "CREATE INDEX CodCliRef ON StCliente ( CodCliRef ) "
            ExecutaSQL(vSql)

            vSql = ""
            ' Uses the fixed SeqReg 3696 and code 'CLIDUP'. The leading spaces in NomAtv are
            ' stored as part of the name.
            vSql &= "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3696,'     CNPJ Duplicado','CLIDUP',NULL) " & vbCrLf

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vVersao = "100685"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            ' Trailing spaces are ignored in the comparison, so CodCfo values made only of spaces
            ' are removed along with empty ones.
            vSql = "DELETE SysNatOperacao WHERE CodCFO = '' "
            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vVersao = "100686"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql &= gFunSQLCriaCampo("SysNatOperacao", "FlaExp", "int NULL")

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If
        vSql = ""
        vVersao = "100690"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' The three SysFrete columns are set to char(60) NULL in the same batch that adds the
            ' new columns. Each ALTER runs as its own statement within that batch.
            vSql &= "ALTER TABLE SysFrete ALTER COLUMN FreRazSoc char(60) NULL " & vbCrLf
            vSql &= "ALTER TABLE SysFrete ALTER COLUMN FreEndNom char(60) NULL " & vbCrLf
            vSql &= "ALTER TABLE SysFrete ALTER COLUMN FreEndMun char(60) NULL " & vbCrLf
            vSql &= gFunSQLCriaCampo("SysFrete", "FreEndCEP", "char(8) NULL")
            vSql &= gFunSQLCriaCampo("SysFrete", "FreEndBai", "varchar(40) NULL")
            vSql &= gFunSQLCriaCampo("SysFrete", "FreEMail", "varchar(255) NULL")
            vSql &= gFunSQLCriaCampo("SysFrete", "FreFax", "varchar(50) NULL")
            vSql &= gFunSQLCriaCampo("SysFrete", "FreContato", "varchar(40) NULL")

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100693"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= gFunSQLCriaCampo("StCadPro", "CodEAN", "varchar(20) NULL")

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100696"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= gFunSQLCriaCampo("StMovItemVda", "AliII", "money NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "VlrII", "money NULL")
            vSql &= gFunSQLCriaCampo("StMovNotaVda", "VlrII", "money NULL")
            vSql &= gFunSQLCriaCampo("SysClasFiscal", "CSTIPI", "char(2) NULL")

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        ' Step 100704 replaces the sales-order trigger, adds StCadPro.CodEANun and two indexes,
        ' then seeds the VDCCC history and the PVCC configuration, in that order.
        vVersao = "100704"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' ALTER TRIGGER requires StMovPedVendaUpd to exist already; unlike the triggers above,
            ' it is not dropped first. The trigger passes each part of a sales order to
            ' GravaMovItem under its own type: discount, freight, other, IPI, insurance, financial
            ' charge or discount, and customer account.
            vSql &= "ALTER TRIGGER StMovPedVendaUpd ON dbo.StMovPedVenda "
            vSql &= "FOR INSERT,UPDATE" & vbCrLf
            vSql &= "AS" & vbCrLf
            vSql &= "DECLARE   " & vbCrLf
            vSql &= "   @CodMov     integer," & vbCrLf
            vSql &= "   @SeqEmp     integer," & vbCrLf
            vSql &= "   @TipDoc     char(4) ," & vbCrLf
            vSql &= "   @CodDoc     char(10) ," & vbCrLf
            vSql &= "   @DtaOpr     datetime ," & vbCrLf
            vSql &= "   @Descricao  varchar(255)," & vbCrLf
            vSql &= "   @CodMoe     char(2)," & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "   @VlrTotal   money," & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "   @VlrDesc    money," & vbCrLf
            vSql &= "   @VlrFrete   money," & vbCrLf
            vSql &= "   @VlrOutro   money," & vbCrLf
            vSql &= "   @VlrSeguro  money," & vbCrLf
            vSql &= "   @VlrIPI     money," & vbCrLf
            vSql &= "   @VlrDesFin  money," & vbCrLf
            vSql &= "   @VlrCtaCli  money," & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "   @TipCtaCR   char(2)," & vbCrLf
            vSql &= "   @CodGrpCR   char(2)," & vbCrLf
            vSql &= "   @CodCtaCR   integer," & vbCrLf
            vSql &= "   @TipCtaDB   char(2)," & vbCrLf
            vSql &= "   @CodGrpDB   char(2)," & vbCrLf
            vSql &= "   @CodCtaDB   integer," & vbCrLf
            vSql &= "   @SeqCtb     integer, " & vbCrLf
            vSql &= "   @FlaCanc    integer " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "SELECT  " & vbCrLf
            ' @CodMov is the order's SeqReg. Every entry of the order is stored under it, with one
            ' of eight types.
            vSql &= "   @CodMov     = Inserted.SeqReg," & vbCrLf
            vSql &= "   @SeqEmp     = Inserted.SeqEmp," & vbCrLf
            ' Document type 'PDVD'. The debit side is OP/'D7' keyed by the order's own SeqReg. The
            ' credit side is RS/'05' keyed by SeqLojDest. NULL amounts count as 0, so a missing
            ' amount takes the delete path below. @SeqCtb is NULL when no customer matches.
            vSql &= "   @TipDoc     = 'PDVD' ," & vbCrLf
            vSql &= "   @CodDoc     = Inserted.CodPed ," & vbCrLf
            vSql &= "   @DtaOpr     = Inserted.DtaEnt ," & vbCrLf
            ' Document type and currency are constants here. Only the amount, the date and the
            ' document number come from the order.
            vSql &= "   @CodMoe     = 'R' ," & vbCrLf
            vSql &= "   @VlrTotal   = Inserted.VlrTotal ," & vbCrLf
            vSql &= "   @VlrDesc    = COALESCE(Inserted.VlrDesc, 0)," & vbCrLf
            vSql &= "   @VlrFrete   = COALESCE(Inserted.VlrFrete, 0) ," & vbCrLf
            vSql &= "   @VlrOutro   = COALESCE(Inserted.VlrOutro, 0)," & vbCrLf
            vSql &= "   @VlrSeguro  = COALESCE(Inserted.VlrSeguro, 0)," & vbCrLf
            vSql &= "   @VlrIPI     = COALESCE(Inserted.VlrIPI, 0)," & vbCrLf
            vSql &= "   @VlrDesFin  = COALESCE(Inserted.VlrAcrDesFin, 0 )," & vbCrLf
            vSql &= "   @VlrCtaCli  = COALESCE(Inserted.VlrCtaCli, 0 )," & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "   /*Parametros da conta Debito  */" & vbCrLf
            vSql &= "   @TipCtaDB   = 'OP'," & vbCrLf
            vSql &= "   @CodGrpDB   = 'D7'," & vbCrLf
            ' The debit account number is the order's own SeqReg, so each order has an OP/'D7'
            ' account of its own.
            vSql &= "   @CodCtaDB   = Inserted.SeqReg ," & vbCrLf
            vSql &= "   /*Parametros da conta Credito   */" & vbCrLf
            vSql &= "   @TipCtaCR   = 'RS' ," & vbCrLf
            vSql &= "   @CodGrpCR   = '05' ," & vbCrLf
            vSql &= "   @CodCtaCR   = Inserted.SeqLojDest," & vbCrLf
            vSql &= "   /* Conta Contabil do cliente */" & vbCrLf
            ' The customer's SeqHis becomes the history passed as @SeqHisCR in every posting of
            ' the order.
            vSql &= "   @SeqCtb     = StCliente.SeqHis," & vbCrLf
            ' A NULL FlaCancelado counts as not cancelled, so such an order goes on to the posting
            ' section.
            vSql &= "   @FlaCanc    = COALESCE(Inserted.FlaCancelado,0) " & vbCrLf
            vSql &= "FROM  " & vbCrLf
            vSql &= "   Inserted" & vbCrLf
            vSql &= "   LEFT JOIN StCliente " & vbCrLf
            ' LEFT JOIN keeps an order whose SeqCli matches no customer. It still posts, with
            ' @SeqCtb NULL.
            vSql &= "     ON StCliente.SeqReg = Inserted.SeqCli" & vbCrLf
            vSql &= "" & vbCrLf
            ' Style 112 gives yyyymmdd, and char(6) keeps yyyymm, which is compared with the
            ' highest closed AnoMes of the company. An order dated in or before a closed month is
            ' rejected: the rollback undoes the statement that fired the trigger, RAISERROR
            ' reports it with severity 16, and GOTO FIM skips all posting. With no closed month
            ' MAX gives NULL, so the test is not true and nothing is blocked. The same holds for a
            ' NULL DtaEnt.
            vSql &= "IF CONVERT(char(6), @DtaOpr, 112) <= (SELECT MAX(AnoMes) FROM CtbFechaBal WHERE SeqEmp = @SeqEmp )" & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            vSql &= "   ROLLBACK TRANSACTION" & vbCrLf
            vSql &= "   RAISERROR('MOVIMENTO INVALIDO POIS JA FOI EFETUADO O FECHAMENTO NESTE PERIODO',16,1)" & vbCrLf
            vSql &= "   GOTO FIM" & vbCrLf
            vSql &= "   END" & vbCrLf
            vSql &= "" & vbCrLf
            ' A cancelled order removes all eight entry types and posts nothing.
            vSql &= "IF @FlaCanc = 1" & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PDDT' AND CodMov = @CodMov " & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PDFT' AND CodMov = @CodMov" & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PDOU' AND CodMov = @CodMov" & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PDIP' AND CodMov = @CodMov" & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PDSG' AND CodMov = @CodMov" & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PDFA' AND CodMov = @CodMov" & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PDFD' AND CodMov = @CodMov" & vbCrLf
            vSql &= "   DELETE SysMovItem WHERE TipMov = 'PVCC' AND CodMov = @CodMov" & vbCrLf
            vSql &= "   GOTO FIM" & vbCrLf
            vSql &= "   END        " & vbCrLf
            ' Each part of the order follows one rule: a positive amount posts an entry of its own
            ' type, and anything else deletes that type. Editing a value down to 0 therefore also
            ' removes its earlier entry. The discount swaps the sides, crediting the order account
            ' and debiting the revenue account.
            vSql &= "IF @VlrDesc > 0    " & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            ' For CodPed '77' the text is 'Desconto - Pedido de venda Num: 77'. Trimming removes
            ' the padding of the char(10) column.
            vSql &= "   SELECT @Descricao =  'Desconto - Pedido de venda Num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "   EXEC GravaMovItem " & vbCrLf
            vSql &= "      @TipMov = 'PDDT', " & vbCrLf
            vSql &= "      @CodMov = @CodMov ," & vbCrLf
            vSql &= "      @TipDoc = @TipDoc," & vbCrLf
            vSql &= "      @CodDoc = @CodDoc," & vbCrLf
            vSql &= "      @Descricao = @Descricao,      @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "      @CodMoe = @CodMoe," & vbCrLf
            vSql &= "      @ValorMoe = @VlrDesc," & vbCrLf
            vSql &= "      @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaCR = @TipCtaDB, " & vbCrLf
            vSql &= "      @CodGrpCR = @CodGrpDB," & vbCrLf
            vSql &= "      @CodCtaCR = @CodCtaDB," & vbCrLf
            ' In every call the customer history @SeqCtb goes to @SeqHisCR, whichever account sits
            ' on the credit side. Here that is the order account; in freight and the others it is
            ' the revenue account.
            vSql &= "      @SeqHisCR = @SeqCtb," & vbCrLf
            vSql &= "   /*Parametros da conta credito   */" & vbCrLf
            vSql &= "      @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaDB = @TipCtaCR," & vbCrLf
            vSql &= "      @CodGrpDB = @CodGrpCR," & vbCrLf
            vSql &= "      @CodCtaDB = @CodCtaCR" & vbCrLf
            vSql &= "  END" & vbCrLf
            vSql &= "ELSE" & vbCrLf
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PDDT' AND CodMov = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            ' Freight, other, IPI and insurance below follow the same pattern. They differ only in
            ' entry type, description prefix and the amount posted.
            vSql &= "IF @VlrFrete > 0    " & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            ' For CodPed '77' the text is 'Frete - Pedido de venda num: 77'. The other parts build
            ' their text the same way with their own prefix.
            vSql &= "   SELECT @Descricao =  'Frete - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "   EXEC GravaMovItem " & vbCrLf
            vSql &= "      @TipMov = 'PDFT', " & vbCrLf
            vSql &= "      @CodMov = @CodMov ," & vbCrLf
            vSql &= "      @TipDoc = @TipDoc," & vbCrLf
            vSql &= "      @CodDoc = @CodDoc," & vbCrLf
            vSql &= "      @Descricao = @Descricao," & vbCrLf
            vSql &= "      @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "      @CodMoe = @CodMoe," & vbCrLf
            vSql &= "      @ValorMoe = @VlrFrete," & vbCrLf
            vSql &= "      @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaCR = @TipCtaCR, " & vbCrLf
            vSql &= "      @CodGrpCR = @CodGrpCR," & vbCrLf
            vSql &= "      @CodCtaCR = @CodCtaCR," & vbCrLf
            vSql &= "   /*Parametros da conta debito   */" & vbCrLf
            vSql &= "      @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaDB = @TipCtaDB," & vbCrLf
            vSql &= "      @CodGrpDB = @CodGrpDB," & vbCrLf
            vSql &= "      @CodCtaDB = @CodCtaDB," & vbCrLf
            vSql &= "      @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "  END" & vbCrLf
            vSql &= "ELSE" & vbCrLf
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PDFT' AND CodMov = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "IF @VlrOutro > 0    " & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            vSql &= "   SELECT @Descricao =  'Outros - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "   EXEC GravaMovItem " & vbCrLf
            vSql &= "      @TipMov = 'PDOU', " & vbCrLf
            vSql &= "      @CodMov = @CodMov ," & vbCrLf
            vSql &= "      @TipDoc = @TipDoc," & vbCrLf
            vSql &= "      @CodDoc = @CodDoc," & vbCrLf
            vSql &= "      @Descricao = @Descricao," & vbCrLf
            vSql &= "      @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "      @CodMoe = @CodMoe," & vbCrLf
            vSql &= "      @ValorMoe = @VlrOutro," & vbCrLf
            vSql &= "      @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaCR = @TipCtaCR, " & vbCrLf
            vSql &= "      @CodGrpCR = @CodGrpCR," & vbCrLf
            vSql &= "      @CodCtaCR = @CodCtaCR," & vbCrLf
            vSql &= "   /*Parametros da conta debito   */" & vbCrLf
            vSql &= "      @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaDB = @TipCtaDB," & vbCrLf
            vSql &= "      @CodGrpDB = @CodGrpDB," & vbCrLf
            vSql &= "      @CodCtaDB = @CodCtaDB," & vbCrLf
            vSql &= "      @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "  END" & vbCrLf
            vSql &= "ELSE" & vbCrLf
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PDOU' AND CodMov = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "IF @VlrIPI > 0    " & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            vSql &= "   SELECT @Descricao =  'IPI - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "   EXEC GravaMovItem " & vbCrLf
            vSql &= "      @TipMov = 'PDIP', " & vbCrLf
            vSql &= "      @CodMov = @CodMov ," & vbCrLf
            vSql &= "      @TipDoc = @TipDoc," & vbCrLf
            vSql &= "      @CodDoc = @CodDoc," & vbCrLf
            vSql &= "      @Descricao = @Descricao, " & vbCrLf
            vSql &= "      @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "      @CodMoe = @CodMoe," & vbCrLf
            vSql &= "      @ValorMoe = @VlrIPI," & vbCrLf
            vSql &= "      @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaCR = @TipCtaCR, " & vbCrLf
            vSql &= "      @CodGrpCR = @CodGrpCR," & vbCrLf
            vSql &= "      @CodCtaCR = @CodCtaCR," & vbCrLf
            vSql &= "   /*Parametros da conta debito   */  " & vbCrLf
            vSql &= "      @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaDB = @TipCtaDB," & vbCrLf
            vSql &= "      @CodGrpDB = @CodGrpDB," & vbCrLf
            vSql &= "      @CodCtaDB = @CodCtaDB," & vbCrLf
            vSql &= "      @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "  END" & vbCrLf
            vSql &= "ELSE" & vbCrLf
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PDIP' AND CodMov = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "IF @VlrSeguro > 0    " & vbCrLf
            vSql &= "   BEGIN" & vbCrLf
            vSql &= "   SELECT @Descricao =  'Seguro - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "   EXEC GravaMovItem " & vbCrLf
            vSql &= "      @TipMov = 'PDSG', " & vbCrLf
            vSql &= "      @CodMov = @CodMov ," & vbCrLf
            vSql &= "      @TipDoc = @TipDoc," & vbCrLf
            vSql &= "      @CodDoc = @CodDoc," & vbCrLf
            vSql &= "      @Descricao = @Descricao,      " & vbCrLf
            vSql &= "      @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "      @CodMoe = @CodMoe," & vbCrLf
            vSql &= "      @ValorMoe = @VlrSeguro," & vbCrLf
            vSql &= "      @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaCR = @TipCtaCR, " & vbCrLf
            vSql &= "      @CodGrpCR = @CodGrpCR," & vbCrLf
            vSql &= "      @CodCtaCR = @CodCtaCR," & vbCrLf
            vSql &= "   /*Parametros da conta debito   */ " & vbCrLf
            vSql &= "      @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "      @TipCtaDB = @TipCtaDB," & vbCrLf
            vSql &= "      @CodGrpDB = @CodGrpDB," & vbCrLf
            vSql &= "      @CodCtaDB = @CodCtaDB," & vbCrLf
            vSql &= "      @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "  END" & vbCrLf
            vSql &= "ELSE" & vbCrLf
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PDSG' AND CodMov = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            ' The financial amount is signed. A positive value posts 'PDFA' with the normal sides.
            ' A negative value posts 'PDFD' with the sign removed and the sides swapped, so -25.00
            ' posts 25.00. In each case the entry of the other type is deleted, and 0 deletes
            ' both.
            vSql &= "IF @VlrDesFin = 0 " & vbCrLf
            vSql &= "  BEGIN " & vbCrLf
            ' A zero amount leaves neither an increase nor a discount to post, so both financial
            ' types are cleared.
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PDFA' AND CodMov = @CodMov" & vbCrLf
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PDFD' AND CodMov = @CodMov" & vbCrLf
            vSql &= "  END " & vbCrLf
            vSql &= "ELSE " & vbCrLf
            vSql &= "  BEGIN" & vbCrLf
            ' Worked case: @VlrDesFin 12.50 posts PDFA for 12.50. The < 0 test that follows then
            ' fails, and any PDFD entry is deleted.
            vSql &= "  IF @VlrDesFin > 0    " & vbCrLf
            vSql &= "     BEGIN" & vbCrLf
            vSql &= "     SELECT @Descricao =  'Acrescimo Financeiro - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "     EXEC GravaMovItem " & vbCrLf
            vSql &= "        @TipMov = 'PDFA', " & vbCrLf
            vSql &= "        @CodMov = @CodMov ," & vbCrLf
            vSql &= "        @TipDoc = @TipDoc," & vbCrLf
            vSql &= "        @CodDoc = @CodDoc," & vbCrLf
            vSql &= "        @Descricao = @Descricao,     " & vbCrLf
            vSql &= "        @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "        @CodMoe = @CodMoe," & vbCrLf
            vSql &= "        @ValorMoe = @VlrDesFin," & vbCrLf
            vSql &= "        @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaCR = @TipCtaCR, " & vbCrLf
            vSql &= "        @CodGrpCR = @CodGrpCR," & vbCrLf
            vSql &= "        @CodCtaCR = @CodCtaCR," & vbCrLf
            vSql &= "     /*Parametros da conta debito   */        " & vbCrLf
            vSql &= "        @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaDB = @TipCtaDB," & vbCrLf
            vSql &= "        @CodGrpDB = @CodGrpDB," & vbCrLf
            vSql &= "        @CodCtaDB = @CodCtaDB," & vbCrLf
            vSql &= "        @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "    END" & vbCrLf
            vSql &= "  ELSE" & vbCrLf
            vSql &= "    DELETE SysMovItem WHERE TipMov = 'PDFA' AND CodMov = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "  IF @VlrDesFin < 0    " & vbCrLf
            vSql &= "     BEGIN" & vbCrLf
            vSql &= "     SELECT @Descricao =  'Desconto Financeiro - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            ' The sign is removed after the description is built and before GravaMovItem, so the
            ' entry always carries a positive value.
            vSql &= "     SELECT @VlrDesFin = -@VlrDesFin" & vbCrLf
            vSql &= "     EXEC GravaMovItem " & vbCrLf
            vSql &= "        @TipMov = 'PDFD', " & vbCrLf
            vSql &= "        @CodMov = @CodMov ," & vbCrLf
            vSql &= "        @TipDoc = @TipDoc," & vbCrLf
            vSql &= "        @CodDoc = @CodDoc," & vbCrLf
            vSql &= "        @Descricao = @Descricao,        " & vbCrLf
            vSql &= "        @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "        @CodMoe = @CodMoe," & vbCrLf
            vSql &= "        @ValorMoe = @VlrDesFin," & vbCrLf
            vSql &= "        @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaCR = @TipCtaDB, " & vbCrLf
            vSql &= "        @CodGrpCR = @CodGrpDB," & vbCrLf
            vSql &= "        @CodCtaCR = @CodCtaDB," & vbCrLf
            vSql &= "     /*Parametros da conta debito   */  " & vbCrLf
            vSql &= "        @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaDB = @TipCtaCR," & vbCrLf
            vSql &= "        @CodGrpDB = @CodGrpCR," & vbCrLf
            vSql &= "        @CodCtaDB = @CodCtaCR," & vbCrLf
            vSql &= "        @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "    END" & vbCrLf
            vSql &= "  ELSE" & vbCrLf
            vSql &= "    DELETE SysMovItem WHERE TipMov = 'PDFD' AND CodMov = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "  END    " & vbCrLf
            ' The customer-account amount is signed like the financial amount, but both signs use
            ' the type 'PVCC'. A negative value such as -40.00 posts 40.00 with the sides swapped.
            ' Zero deletes the entry.
            vSql &= "IF @VlrCtaCli = 0 " & vbCrLf
            vSql &= "  BEGIN " & vbCrLf
            vSql &= "  DELETE SysMovItem WHERE TipMov = 'PVCC' AND CodMov = @CodMov" & vbCrLf
            vSql &= "  END " & vbCrLf
            vSql &= "ELSE " & vbCrLf
            vSql &= "  BEGIN" & vbCrLf
            ' Neither sign test has an ELSE. The single 'PVCC' entry is rewritten in either
            ' direction, and only the zero branch above deletes it.
            vSql &= "  IF @VlrCtaCli > 0 " & vbCrLf
            vSql &= "     BEGIN" & vbCrLf
            vSql &= "     SELECT @Descricao =  'Conta Cliente - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "   " & vbCrLf
            vSql &= "     EXEC GravaMovItem " & vbCrLf
            vSql &= "        @TipMov = 'PVCC', " & vbCrLf
            vSql &= "        @CodMov = @CodMov ," & vbCrLf
            vSql &= "        @TipDoc = @TipDoc," & vbCrLf
            vSql &= "        @CodDoc = @CodDoc," & vbCrLf
            vSql &= "        @Descricao = @Descricao,     " & vbCrLf
            vSql &= "        @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "        @CodMoe = @CodMoe," & vbCrLf
            vSql &= "        @ValorMoe = @VlrCtaCli," & vbCrLf
            vSql &= "        @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaCR = @TipCtaCR, " & vbCrLf
            vSql &= "        @CodGrpCR = @CodGrpCR," & vbCrLf
            vSql &= "        @CodCtaCR = @CodCtaCR," & vbCrLf
            vSql &= "     /*Parametros da conta debito   */        " & vbCrLf
            vSql &= "        @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaDB = @TipCtaDB," & vbCrLf
            vSql &= "        @CodGrpDB = @CodGrpDB," & vbCrLf
            vSql &= "        @CodCtaDB = @CodCtaDB," & vbCrLf
            vSql &= "        @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "    END" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "  IF @VlrCtaCli < 0    " & vbCrLf
            vSql &= "     BEGIN" & vbCrLf
            ' Both signs use the same description. Only the sign of the value and the sides of the
            ' posting differ.
            vSql &= "     SELECT @Descricao =  'Conta Cliente - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) " & vbCrLf
            vSql &= "     SELECT @VlrCtaCli = -@VlrCtaCli" & vbCrLf
            vSql &= "     EXEC GravaMovItem " & vbCrLf
            vSql &= "        @TipMov = 'PVCC', " & vbCrLf
            vSql &= "        @CodMov = @CodMov ," & vbCrLf
            vSql &= "        @TipDoc = @TipDoc," & vbCrLf
            vSql &= "        @CodDoc = @CodDoc," & vbCrLf
            vSql &= "        @Descricao = @Descricao,        " & vbCrLf
            vSql &= "        @DtaOpr = @DtaOpr," & vbCrLf
            vSql &= "        @CodMoe = @CodMoe," & vbCrLf
            vSql &= "        @ValorMoe = @VlrCtaCli," & vbCrLf
            vSql &= "        @CodEmpCR = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaCR = @TipCtaDB, " & vbCrLf
            vSql &= "        @CodGrpCR = @CodGrpDB," & vbCrLf
            vSql &= "        @CodCtaCR = @CodCtaDB," & vbCrLf
            vSql &= "     /*Parametros da conta debito   */  " & vbCrLf
            vSql &= "        @CodEmpDB = @SeqEmp," & vbCrLf
            vSql &= "        @TipCtaDB = @TipCtaCR," & vbCrLf
            vSql &= "        @CodGrpDB = @CodGrpCR," & vbCrLf
            vSql &= "        @CodCtaDB = @CodCtaCR," & vbCrLf
            vSql &= "        @SeqHisCR = @SeqCtb" & vbCrLf
            vSql &= "    END" & vbCrLf
            vSql &= "  END        " & vbCrLf
            vSql &= "" & vbCrLf
            ' Runs for every order that gets this far, including one where all parts are zero.
            ' Only the closed-period and cancelled paths skip it.
            vSql &= "EXEC GravaControle @Identidade = @CodMov" & vbCrLf
            vSql &= "" & vbCrLf
            vSql &= "" & vbCrLf
            ' The target of the GOTO in the closed-period and cancelled paths. No statement
            ' follows it, so a jump here ends the trigger.
            vSql &= "FIM:" & vbCrLf

            ExecutaSQL(vSql)

            vSql = ""
            vSql &= gFunSQLCriaCampo("StCadPro", "CodEANun", "varchar(20) NULL")

            ExecutaSQL(vSql)

            ' Index on FinOprRecCobr.CodDocDep, sent in its own call.
            vSql = "CREATE INDEX NDX_CodDocDep ON FinOprRecCobr (CodDocDep) "
            ExecutaSQL(vSql)

            ' TipMov is the leading column of NDX_DtaEfet, so the index serves lookups by TipMov
            ' alone as well as by TipMov and DtaEfet.
            vSql = "CREATE INDEX NDX_DtaEfet ON FinMovFinanceiro (TipMov, DtaEfet) "

            ExecutaSQL(vSql)

            vSql = ""
            ' The 'Conta Cliente' history is created only when no VDCCC history exists, as one row
            ' for each SysBudget row with CodSys 'VENDA'. With no such budget, nothing is
            ' inserted.
            vSql &= "IF NOT EXISTS (SELECT * FROM SysHistorico WHERE CodSys = 'VDCCC' ) "
            ' INSERT...SELECT adds one row per matching budget. For example, two 'VENDA' budgets
            ' give two 'Conta Cliente' histories, each with SeqBudget set to its budget's SeqReg.
            vSql &= "   INSERT INTO SysHistorico (DesHis, CodSys, SeqBudget) "
            vSql &= "   SELECT 'Conta Cliente', 'VDCCC', SeqReg "
            vSql &= "   FROM SysBudget WHERE CodSys = 'VENDA' "
            ExecutaSQL(vSql)

            vSql = ""
            ' The PVCC configuration must exist before the update below links it to the VDCCC
            ' history. The link is filled only while SeqHis is NULL, so a configuration already
            ' set keeps its values.
            vSql &= "IF NOT EXISTS (SELECT * FROM SysMovConfigura WHERE CodMov = 'PVCC' ) "
            ' GETDATE() stamps DtaIni with the server's date and time at the moment the row is
            ' created.
            vSql &= "   INSERT INTO SysMovConfigura (CodMov, DtaIni) VALUES ('PVCC', GETDATE()) "

            ExecutaSQL(vSql)

            vSql = ""
            ' UPDATE...FROM joins the PVCC row with every VDCCC history. When there is more than
            ' one such history, one per VENDA budget, the row receives the values of one of them.
            vSql &= "UPDATE SysMovConfigura SET SeqBudget = SysHistorico.SeqBudget, SeqHis    = SysHistorico.SeqReg FROM SysHistorico WHERE SysMovConfigura.SeqHis IS NULL AND "
            vSql &= "SysHistorico.CodSys = 'VDCCC' AND "
            vSql &= "SysMovConfigura.CodMov = 'PVCC' "

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If
        vSql = ""
        vVersao = "100707"

        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then

            vSql = ""
            ' The three LogOperacao columns are added in one call, each as a nullable
            ' varchar(100).
            vSql &= gFunSQLCriaCampo("LogOperacao", "Campo", "varchar(100) NULL")
            vSql &= gFunSQLCriaCampo("LogOperacao", "ValorOld", "varchar(100) NULL")
            vSql &= gFunSQLCriaCampo("LogOperacao", "ValorNew", "varchar(100) NULL")
            ExecutaSQL(vSql)

            vSql = ""
            ' The unit code is the key, at most 5 characters.
            vSql &= "CREATE TABLE SysUnidade ( "
            vSql &= " UN char(5)  NOT NULL , "
            vSql &= " DescUN varchar(40) , "
            vSql &= " CONSTRAINT PK_SysUnidade PRIMARY KEY  CLUSTERED  "
            vSql &= " ( "
            vSql &= "    UN "
            vSql &= " )  "
            vSql &= ") "
            ExecutaSQL(vSql)

            vSql = ""
            vSql &= "CREATE TABLE SPED_LivFiscal ( "
            ' SeqReg comes from IDENTITY starting at 1. SPED_LivFiscalDet below has no key, so
            ' several lines may share SeqReg and REG.
            vSql &= "    [SeqReg] [int] IDENTITY (1, 1) NOT NULL , "
            vSql &= "    [DtaEmi] datetime NOT NULL , "
            vSql &= "    [DtaIni] smalldatetime NOT NULL , "
            vSql &= "    [DtaFim] smalldatetime NOT NULL "
            vSql &= ") "
            ExecutaSQL(vSql)

            vSql = ""
            ' SeqReg links each detail line to a SPED_LivFiscal header by value only. No foreign
            ' key is declared between the two tables.
            vSql &= "CREATE TABLE SPED_LivFiscalDet ( "
            vSql &= "    [SeqReg] INTEGER NOT NULL , "
            vSql &= "    [REG] CHAR(10) NOT NULL , "
            vSql &= "    [Texto] varchar(2000) "
            vSql &= ") "
            ExecutaSQL(vSql)

            vSql = ""
            ' UN is the primary key of SysUnidade, so each of the four codes can be stored only
            ' once.
            vSql &= "INSERT INTO SysUnidade VALUES ('PT', 'Pacote') "
            vSql &= "INSERT INTO SysUnidade VALUES ('UN', 'Unidade') "
            vSql &= "INSERT INTO SysUnidade VALUES ('PC', 'Peça') "
            vSql &= "INSERT INTO SysUnidade VALUES ('CX', 'Caixa') "

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100712"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            ' All 18 SysEmpresa columns are nullable and are added in a single call.
            vSql &= gFunSQLCriaCampo("SysEmpresa", "NomeCont", "varchar(100) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "CPFCont", "varchar(11) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "CRCCont", "varchar(15) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "CNPJCont", "varchar(14) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "CEPCont", "varchar(8) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "EndNomCont", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "EndNumCont", "varchar(10) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "EndCplCont", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "EndUFCont", "varchar(2) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "EndCidCont", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "EndBaiCont", "varchar(60) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "NumTelCont", "varchar(11) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "NumFaxCont", "varchar(11) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "EMailCont", "varchar(128) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "COD_INC_TRIB", "char(1) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "IND_APRO_CRED", "char(1) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "COD_TIPO_CONT", "char(1) NULL")
            vSql &= gFunSQLCriaCampo("SysEmpresa", "IND_REG_CUM", "char(1) NULL")
            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100713"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= gFunSQLCriaCampo("StMovNotaVda", "vnProtCanc", "varchar(255) NULL")
            vSql &= gFunSQLCriaCampo("StMovNotaVda", "dhRecbtoCanc", "datetime NULL")
            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100718"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= gFunSQLCriaCampo("SysNatOperacao", "CSTIPI", "char(2) NULL")

            ExecutaSQL(vSql)

            vSql = ""
            ' Fixed SeqReg values 4040 to 4043. The names of 4041 to 4043 start with five spaces,
            ' like 3696 and 4163 elsewhere in this routine, while 4040 has none.
            vSql &= "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4040,'Ordem de Produção','STQOPD',NULL) " & vbCrLf
            vSql &= "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4041,'     Incluir','STQOPDINC',NULL) " & vbCrLf
            vSql &= "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4042,'     Excluir','STQOPDEXC',NULL) " & vbCrLf
            vSql &= "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4043,'     Alterar','STQOPDALT',NULL) " & vbCrLf
            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100724"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= "CREATE TABLE TmpMovPagtoPed "
            vSql &= "( "
            vSql &= "   SeqRegPed  integer not null, "
            vSql &= "   SeqInc     integer not null,"
            vSql &= "   DtaRec     datetime null,"
            vSql &= "   CodRec     char(12) null,"
            vSql &= "   CodMov     integer null,"
            vSql &= "   CodSeq     integer null,"
            vSql &= "   QtdDia     integer null,"
            vSql &= "   Data       datetime null,"
            vSql &= "   Valor      money null,"
            vSql &= "   CodCheque  varchar(20) null,"
            vSql &= "   FlaTipo    integer null,"
            vSql &= "   FlaLocked  integer null,"
            vSql &= "   DtaDep     datetime null,"
            vSql &= "   CodCart    integer null,"
            vSql &= "   QtdPrest   smallint null,"
            vSql &= "   Col1       varchar(128) null,"
            vSql &= "   Col2       varchar(128) null,"
            vSql &= "   Col3       varchar(128) null,"
            vSql &= "   Col4       varchar(128) null,"
            ' Each SeqInc occurs once per SeqRegPed.
            vSql &= "   CONSTRAINT PK_TmpMovPagtoPed PRIMARY KEY  CLUSTERED "
            vSql &= "   ( "
            vSql &= "      SeqRegPed, "
            vSql &= "      SeqInc "
            vSql &= "   ) "
            vSql &= ") "

            ExecutaSQL(vSql)

            vSql = ""
            ' Both columns are nullable varchar: xPed holds up to 15 characters and nItemPed up to
            ' 6.
            vSql &= gFunSQLCriaCampo("StMovItemVda", "xPed", "varchar(15) NULL")
            vSql &= gFunSQLCriaCampo("StMovItemVda", "nItemPed", "varchar(6) NULL")

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100725"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4163,'     Conta Cliente','PEDVDACCL',NULL) " & vbCrLf

            ExecutaSQL(vSql)

            vSql = ""
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

        vSql = ""
        vVersao = "100729"
        If gFunPegaParametro("gVersaoDB", "000000") < vVersao Then
            vSql = ""
            vSql &= gFunSQLCriaCampo("StMovItemPed", "DesTam", "varchar(20) NULL")
            vSql &= gFunSQLCriaCampo("StMovItemPed", "DesCorte", "varchar(20) NULL")
            ExecutaSQL(vSql)

            vSql = ""
            ' Keyed by SeqRegVda and SeqOrd together, so each SeqOrd occurs at most once per
            ' SeqRegVda.
            vSql &= "CREATE TABLE StMovItemPedGrade "
            vSql &= "( "
            vSql &= "  SeqRegVda INT NOT NULL, "
            vSql &= "  SeqOrd INT NOT NULL, "
            vSql &= "  cor varchar(40) NULL, "
            vSql &= "  DesCorte varchar(40) NULL, "
            vSql &= "  Qtd INT NULL, "
            vSql &= "  QtdEtq INT NULL, "
            vSql &= "  QtdTotal INT NULL, "
            vSql &= "  CONSTRAINT [PK_StMovNotaVdaNFe] PRIMARY KEY  CLUSTERED "
            vSql &= "  ( "
            vSql &= "     SeqRegVda, "
            vSql &= "     SeqOrd "
            vSql &= "  ) "
            vSql &= ") "
            ExecutaSQL(vSql)

            ' Where the CREATE TABLE above has just run, QtdTotal already exists and the guard
            ' changes nothing. Where StMovItemPedGrade exists without that column, this call adds
            ' it.
            vSql = gFunSQLCriaCampo("StMovItemPedGrade", "QtdTotal", "integer NULL")
            ExecutaSQL(vSql)

            ' Fills QtdTotal for rows already present, for example Qtd 3 and QtdEtq 12 give 36.
            ' The result is NULL when either factor is NULL.
            vSql = "UPDATE StMovItemPedGrade SET QtdTotal = Qtd * QtdEtq "
            ExecutaSQL(vSql)

            vSql = ""
            ' This writes 100729, the highest version this routine sets. A later run of
            ' mSubAtualizaDB14 then skips every step above.
            vSql = "UPDATE SysParametro   SET Valor = '" & vVersao & "' WHERE Parametro = 'gVersaoDB' "

            If Not gFlaErroAtualiza Then ExecutaSQL(vSql)
        End If

    End Sub

End Module
