' Carries the database schema forward through numbered steps, from 100737 to 100824, by building
' SQL text in xSql and sending each batch through ExecutaSQL. Each step runs only while the
' gVersaoDB value returned by gFunPegaParametro is below the step's own number. Each step ends by
' writing that number into SysParametro unless gFlaErroAtualiza is set, so the steps must stay in
' ascending order, and each one sees the number the step before it wrote. The steps add columns
' through gFunSQLCriaCampo, create tables, indexes and a view, and insert SegAtividade rows. They
' also copy column collations reported by gFunVerificaColletion, call three mSubAtualizaView
' routines, and replace triggers, functions and stored procedures on the server.
Partial Module modDBAtua

   ''' <summary>
   ''' Every block asks gFunPegaParametro for gVersaoDB again, with '000000' as the fallback, so a
   ''' block compares against the number written by the block before it rather than a value read
   ''' once at the start. A database already at 100824 or above skips every block, and the call
   ''' changes nothing. Every xVer is a six-digit literal of the same width as the fallback, so
   ''' comparing them as text keeps numeric order; for example, '100744' sorts before '100752'.
   ''' </summary>
   Public Sub mSubAtualizaDB15()
      ' xSql collects the text of one batch before each ExecutaSQL call. xVer is the step number,
      ' both compared against gVersaoDB and written into it. xName receives the collation name
      ' that gFunVerificaColletion reports for a source column; an empty result selects the ALTER
      ' without a COLLATE clause.
      Dim xSql, xVer, xName As String
      Dim rs As SqlClient.SqlDataReader = Nothing
      Dim xCR As String = vbNewLine

      ' On Error GoTo 0 clears any earlier handler, and Resume Next then makes every failing
      ' statement fall through to the next line. A DROP of an object that does not exist and a
      ' CREATE of one that already does are passed over, so a step can be re-run. Any other
      ' failing statement sets gFlaErroAtualiza: that step and every later one leave their version
      ' number unwritten, so they run again at the next sa login.
      On Error GoTo 0
      On Error Resume Next

      xSql = ""
      xVer = "100737"
      ' Step 100737 adds SegAtividade entry 5034, a CodClasse column on StCadPro, the StClasse
      ' table and the StMovNotaVdaEvento table. Each statement is sent by its own ExecutaSQL call,
      ' so one that fails does not keep the others in the step from running.
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         xSql = ""
         ' The five leading spaces are part of the NomAtv literal and are stored as written; every
         ' SegAtividade insert in this method gives SeqReg explicitly and uses the same form of
         ' name.
         xSql = xSql + "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5034,'     Grupo de Produtos','TABCPR',NULL) " + vbCrLf
         Call ExecutaSQL(xSql)

         xSql = ""
         ' gFunSQLCriaCampo returns SQL text rather than running anything; the text is sent by the
         ' ExecutaSQL call that follows. This is why later steps join several of its results into
         ' one string and send them as one batch.
         xSql = xSql + gFunSQLCriaCampo("StCadPro", "CodClasse", "char(6) NULL")
         Call ExecutaSQL(xSql)

         xSql = ""
         ' StClasse is keyed on CodClasse char(6), the same type and length as the column just
         ' added to StCadPro. Its text is joined without line breaks, so every fragment ends in a
         ' space to keep the keywords apart.
         xSql = xSql + "CREATE TABLE StClasse ( "
         xSql = xSql + " CodClasse char(6) NOT NULL , "
         xSql = xSql + " Descricao varchar(80) NULL , "
         xSql = xSql + " QtdeMax money NULL , "
         xSql = xSql + " QtdeMin money NULL , "
         xsql = xsql + " CONSTRAINT PK_StClasse PRIMARY KEY CLUSTERED "
         xsql = xsql + " ( "
         xsql = xsql + "    CodClasse "
         xsql = xsql + " ) "
         xsql = xsql + ") "
         Call ExecutaSQL(xSql)

         xSql = ""
         ' The primary key is (SeqRegNFe, nSeqEvento), not the IDENTITY column. A second row with
         ' the same note and event sequence is therefore rejected even though its SeqReg would
         ' differ; SeqReg only numbers rows in insert order.
         xSql = xSql + "CREATE TABLE StMovNotaVdaEvento "
         xSql = xSql + "( "
         xSql = xSql + "   SeqReg    integer IDENTITY (1, 1) NOT NULL , "     'Sequencia automatica
         xSql = xSql + "   SeqRegNFe integer NOT NULL , "
         xSql = xSql + "   nSeqEvento    integer NOT NULL , "
         xSql = xSql + "   dhEvento  datetime NULL , "
         xSql = xSql + "   xCorrecao varchar(1000) NULL , "
         xSql = xSql + "   descEvento    varchar(60) NULL , "
         xSql = xSql + "   tpEvento  char(6) NULL , "
         xSql = xSql + "   xCondUso  varchar(1000) NULL , "
         xSql = xSql + "   idLote    char(15) NULL , "
         xSql = xSql + "   cStat char(3)  NULL , "
         xSql = xSql + "   xMotivo   varchar(255) NULL , "
         xSql = xSql + "   nProt char(15) NULL , "
         xSql = xSql + "   dhRegEvento  datetime NULL , "
         xSql = xSql + "   FlaOK        integer NULL , "
         xSql = xSql + "   EMail        varchar(255) NULL , "
         xSql = xSql + "   CONSTRAINT [PK_StMovNotaVdaEvento] PRIMARY KEY  CLUSTERED   "
         xSql = xSql + "   (  "
         xSql = xSql + "      SeqRegNFe, "
         xSql = xSql + "      nSeqEvento "
         xSql = xSql + "   )  "
         xSql = xSql + ")  "
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         ' This write is built only after every statement of the step has been sent. A run that
         ' stops partway through the step therefore leaves gVersaoDB at the previous number. xVer
         ' is the fixed literal assigned at the top of the block, placed between quotes in the
         ' statement.
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100738"
      ' Step 100738 holds a single SegAtividade insert, entry 4164 with CodAtv 'PEDVDAVD0'.
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         xSql = ""
         xSql = xSql + "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4164,'     Alt. Vendedor','PEDVDAVD0',NULL) " + vbCrLf
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100744"
      ' Step 100744 renames two SegAtividade entries by SeqReg, widens StFamiliaParam.Despar to
      ' varchar(128) and adds Param11 to Param20 to StCadPro. The two UPDATE statements travel in
      ' one batch, separated only by vbCrLf, which the server reads as two statements.
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Recoloca nome de Vend2
         xSql = ""
         xSql = xSql + "UPDATE SegAtividade SET NomAtv = '     Sem restr. Área' WHERE SeqReg = 3697 " + vbCrLf
         xSql = xSql + "UPDATE SegAtividade SET NomAtv = '     Vendedor 2' WHERE SeqReg = 3694 " + vbCrLf
         Call ExecutaSQL(xSql)

         'Aumenta campo de Desempate
         xSql = "ALTER TABLE StFamiliaParam ALTER COLUMN Despar varchar(128) NULL " + vbCrLf
         ' The NULL is stated explicitly because an ALTER COLUMN without it sets nullability from
         ' the session default; restating it keeps the column nullable.
         Call ExecutaSQL(xSql)

         xSql = ""
         ' All ten column additions are joined into one text and reach the server as one batch
         ' rather than ten.
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param11", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param12", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param13", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param14", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param15", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param16", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param17", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param18", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param19", "char(50) NULL")
         xSql = xSql & gFunSQLCriaCampo("StCadPro", "Param20", "char(50) NULL")
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100752"
      ' Step 100752 adds four columns, replaces the StTabQtde delete trigger and adds two
      ' SegAtividade entries. It also creates the SysfaixaCom and SysfaixaComDesc tables and the
      ' FunPegaComissao function that reads them, and replaces RecalcQtdePedCpa.
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         xSql = ""
         xSql = xSql & gFunSQLCriaCampo("StMovSaida", "CodNotStr", "varchar(10) NULL")
         xSql = xSql & gFunSQLCriaCampo("StMovItemVda", "FatorMulPg", "MONEY NULL")
         xSql = xSql & gFunSQLCriaCampo("StMovItemPed", "FatorMulPg", "MONEY NULL")
         xSql = xSql & gFunSQLCriaCampo("StMovPedVenda", "NomComprador", "VARCHAR(50) NULL")
         Call ExecutaSQL(xSql)

         xSql = ""
         ' Dropping before the CREATE is what lets a changed trigger body take effect on a
         ' database that already has the trigger. Objects created in this method without a
         ' preceding DROP keep whatever body they already have.
         xSql = xSql + "DROP TRIGGER StTabQtde_TraDel " + vbCrLf
         Call ExecutaSQL(xSql)

         ' COM CODVAR
         xSql = ""
         ' For every row removed from StTabQtde, the trigger writes a SysTranDel row with CodTab
         ' 'StTabQtde'. Its UniKey joins the trimmed results of dbo.gFunPreencheZero(SeqEmp, 3)
         ' and dbo.gFunPreencheZero(SeqLoj, 3) with the trimmed CodPrd and CodVar. The NOT EXISTS
         ' skips keys already logged for this table, so deleting, re-adding and deleting the same
         ' product and variant leaves one log row. FOR DELETE sees the whole Deleted set, so a
         ' multi-row delete is logged too.
         xSql = xSql + "CREATE TRIGGER StTabQtde_TraDel ON StTabQtde" + vbCrLf
         xSql = xSql + "FOR DELETE" + vbCrLf
         xSql = xSql + "AS " + vbCrLf
         xSql = xSql + "   INSERT INTO SysTranDel (CodTab, UniKey)" + vbCrLf
         xSql = xSql + "   SELECT 'StTabQtde', RTRIM(dbo.gFunPreencheZero(SeqEmp, 3)) + RTRIM(dbo.gFunPreencheZero(SeqLoj, 3)) + RTRIM(CodPrd) + RTRIM(CodVar)" + vbCrLf
         xSql = xSql + "   FROM Deleted " + vbCrLf
         xSql = xSql + "   WHERE NOT EXISTS (SELECT * FROM SysTranDel Y WHERE Y.CodTab = 'StTabQtde' AND Y.UniKey = RTRIM(dbo.gFunPreencheZero(SeqEmp, 3)) + RTRIM(dbo.gFunPreencheZero(SeqLoj, 3)) + RTRIM(CodPrd) + RTRIM(CodVar) ) " + vbCrLf
         Call ExecutaSQL(xSql)

         xSql = ""
         ' Both inserts go in one batch. 3697 is also the SeqReg whose NomAtv step 100744 updates,
         ' and 4165 carries the same NomAtv under CodAtv 'PDVCLIALL'.
         xSql = xSql + "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4165,'     Sem restr. Área','PDVCLIALL',NULL) " + vbCrLf
         xSql = xSql + "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3697,'     Sem restr. Área','CLIALL',NULL) " + vbCrLf
         Call ExecutaSQL(xSql)

         '******************************************************************

         xSql = ""
         ' SysfaixaCom lists the commission bands by SeqFaixa. Band number 0, inserted right after
         ' as 'Padrão', is the band FunPegaComissao falls back to when the requested band has no
         ' rows in SysfaixaComDesc.
         xSql = xSql + "CREATE TABLE SysfaixaCom ( "
         xSql = xSql + "    SeqFaixa integer not null, "
         xSql = xSql + "    DesFaixa varchar(100) null, "
         xSql = xSql + "    CONSTRAINT SysfaixaCom_PK PRIMARY KEY CLUSTERED "
         xSql = xSql + "   ( "
         xSql = xSql + "     SeqFaixa ASC "
         xSql = xSql + "   ) "
         xSql = xSql + ") "
         Call ExecutaSQL(xSql)

         xSql = "INSERT INTO SysfaixaCom values (0, 'Padrão') "
         Call ExecutaSQL(xSql)

         xSql = ""
         ' SysfaixaComDesc holds one commission per band, family, product and discount threshold.
         ' CodFam and CodPrd are NOT NULL, so a row meant to cover any family or product stores a
         ' blank code, which is what FunPegaComissao searches with when nothing more specific
         ' exists. VlrDesc is part of the key, so one band, family and product can hold several
         ' thresholds.
         xSql = xSql + "CREATE TABLE SysfaixaComDesc ( "
         xSql = xSql + "    SeqFaixa integer not null, "
         xSql = xSql + "    CodFam char(10) not null, "
         xSql = xSql + "    CodPrd char(10) not null, "
         xSql = xSql + "    VlrDesc money not null, "
         xSql = xSql + "    VlrComiss money not null, "
         xSql = xSql + "    CONSTRAINT SysfaixaComDesc_PK PRIMARY KEY CLUSTERED  "
         xSql = xSql + "   ( "
         xSql = xSql + "     SeqFaixa ASC, "
         xSql = xSql + "     CodFam ASC, "
         xSql = xSql + "     CodPrd ASC, "
         xSql = xSql + "     VlrDesc ASC "
         xSql = xSql + "   ) "
         xSql = xSql + ")    "
         Call ExecutaSQL(xSql)


         xSql = ""
         ' The lookup widens in three steps. A band with no SysfaixaComDesc rows becomes band 0; a
         ' family with no rows in that band becomes blank; and a product with no rows under that
         ' band and family becomes blank. It then returns the commission of the smallest VlrDesc
         ' that is at least @VlrDesc within that band, family and product. A blank @CodPrd skips
         ' the StCadPro read and searches with a blank family directly.
         xSql = xSql + "CREATE FUNCTION FunPegaComissao (@SeqFaixa integer, @CodPrd char(10), @VlrDesc money) " + vbCrLf
         xSql = xSql + "RETURNS MONEY AS " + vbCrLf
         xSql = xSql + "   BEGIN    " + vbCrLf
         xSql = xSql + "   DECLARE @VlrComiss money " + vbCrLf
         xSql = xSql + "   DECLARE @CodFam char(10) " + vbCrLf
         xSql = xSql + "   IF @CodPrd = ''  " + vbCrLf
         xSql = xSql + "      SELECT @CodFam = '' " + vbCrLf
         xSql = xSql + "   ELSE " + vbCrLf
         xSql = xSql + "      BEGIN " + vbCrLf
         ' If the product is not in StCadPro, the SELECT assigns nothing and @CodFam keeps its
         ' initial NULL. The test that follows turns that NULL into a blank, so the equality tests
         ' below can still match rows.
         xSql = xSql + "      SELECT @CodFam = CodFam FROM StCadPro WHERE CodPrd = @CodPrd " + vbCrLf
         xSql = xSql + "      IF @CodFam IS NULL  " + vbCrLf
         xSql = xSql + "         SELECT @CodFam = '' " + vbCrLf
         xSql = xSql + "      END " + vbCrLf
         xSql = xSql + "   IF NOT EXISTS (SELECT * FROM SysfaixaComDesc WHERE SeqFaixa = @SeqFaixa) " + vbCrLf
         xSql = xSql + "      SELECT @SeqFaixa = 0 " + vbCrLf
         xSql = xSql + "   IF NOT EXISTS (SELECT * FROM SysfaixaComDesc WHERE SeqFaixa = @SeqFaixa AND CodFam = @CodFam) " + vbCrLf
         xSql = xSql + "      SELECT @CodFam = '' " + vbCrLf
         xSql = xSql + "   IF NOT EXISTS (SELECT * FROM SysfaixaComDesc WHERE SeqFaixa = @SeqFaixa AND CodFam = @CodFam AND CodPrd = @CodPrd) " + vbCrLf
         xSql = xSql + "      SELECT @CodPrd = '' " + vbCrLf
         ' Example: band 2, family F1 and a blank product have rows with VlrDesc 5 giving 3.00 and
         ' VlrDesc 10 giving 2.00. For @VlrDesc 7, the inner MIN over rows with VlrDesc >= 7 is
         ' 10, so 2.00 is returned; for 5, the MIN is 5 and 3.00 is returned. For 12, no threshold
         ' qualifies, the MIN is NULL, no row matches and the function returns NULL.
         xSql = xSql + "   SELECT @VlrComiss = VlrComiss FROM SysfaixaComDesc  " + vbCrLf
         xSql = xSql + "   WHERE  " + vbCrLf
         xSql = xSql + "      SeqFaixa = @SeqFaixa AND " + vbCrLf
         xSql = xSql + "      CodFam = @CodFam AND " + vbCrLf
         xSql = xSql + "      CodPrd = @CodPrd AND " + vbCrLf
         xSql = xSql + "      VlrDesc = ( SELECT MIN(Y.VlrDesc) FROM SysfaixaComDesc Y WHERE " + vbCrLf
         xSql = xSql + "                  Y.SeqFaixa = SysfaixaComDesc.SeqFaixa AND " + vbCrLf
         xSql = xSql + "                  Y.CodFam = SysfaixaComDesc.CodFam AND " + vbCrLf
         xSql = xSql + "                  Y.CodPrd = SysfaixaComDesc.CodPrd AND " + vbCrLf
         xSql = xSql + "                  Y.VlrDesc >= @VlrDesc ) " + vbCrLf
         xSql = xSql + "   RETURN(@VlrComiss) " + vbCrLf
         xSql = xSql + "   END         " + vbCrLf
         Call ExecutaSQL(xSql)

         'Reformulando Procedure 
         xSql = ""
         ' RecalcQtdePedCpa is dropped and recreated so the body below replaces any older one.
         ' CREATE PROCEDURE has to be the first statement of its batch, which is why the DROP goes
         ' in a separate ExecutaSQL call.
         xSql = xSql + "DROP PROCEDURE RecalcQtdePedCpa " + vbCrLf
         Call ExecutaSQL(xSql)

         'PROCEDURE QUE VERIFICA QTDE DE PEDIDO RECEBIDO NA NFE
         xSql = ""
         ' The procedure text is concatenated with no vbCrLf, so each fragment must end in a space
         ' or the next keyword would be glued to the previous word.
         xSql = xSql + "CREATE PROCEDURE RecalcQtdePedCpa "
         xSql = xSql + "   @SeqReg integer "
         xSql = xSql + "AS "
         xSql = xSql + "declare  "
         xSql = xSql + "   @SeqEmp  integer,  "
         xSql = xSql + "   @TipMov  char(4),  "
         xSql = xSql + "   @CodLoj  integer, "
         xSql = xSql + "   @CodMov  integer, "
         xSql = xSql + "   @CodMat  char(10), "
         xSql = xSql + "   @CodVar  char(10), "
         xSql = xSql + "   @Qtde    money , "
         xSql = xSql + "   @QtdeAte money , "
         xSql = xSql + "   @QtdeVen money , "
         xSql = xSql + "   @QtdeTmp money , "
         xSql = xSql + "   @ParLoteAuto integer, "
         xSql = xSql + "   @ParSubProdutoLote integer, "
         xSql = xSql + "   @FlaLote integer "
         ' Both SysParametro values are converted to int. A missing parameter leaves its variable
         ' NULL, and the variable is then set to 0, which turns the lot rule below off.
         xSql = xSql + "SELECT @ParLoteAuto = CONVERT(int, valor) FROM SysParametro WHERE parametro = 'gParLoteAuto' "
         xSql = xSql + "SELECT @ParSubProdutoLote = CONVERT(int, valor) FROM SysParametro WHERE parametro = 'gParSubProdutoLote' "
         xSql = xSql + "IF @ParLoteAuto IS NULL  "
         xSql = xSql + "   SELECT @ParLoteAuto = 0  "
         xSql = xSql + "IF @ParSubProdutoLote IS NULL "
         xSql = xSql + "   SELECT @ParSubProdutoLote = 0 "
         ' The cursor yields one row per item of purchase order @SeqReg, grouped by company,
         ' store, movement, material and variant. Each row carries the sum of StMovItemSol.Qtde
         ' over every entry movement for that material, where an entry movement is a StMovSaida
         ' row with TipMov 'E' and CodPed equal to the order's SeqReg. COALESCE turns an item with
         ' no matching entries into 0, so its QtdeAte is reset rather than left as it was.
         xSql = xSql + "DECLARE DelMovItemPed CURSOR  "
         xSql = xSql + "FOR  "
         xSql = xSql + "      SELECT "
         xSql = xSql + "         StMovItemPed.SeqEmp, "
         xSql = xSql + "         StMovItemPed.CodLoj, "
         xSql = xSql + "         StMovItemPed.CodMov, "
         xSql = xSql + "         StMovItemPed.CodMat, "
         xSql = xSql + "         StMovItemPed.CodVar, "
         xSql = xSql + "         COALESCE(stCadPro.FlaLote,0), "
         xSql = xSql + "         COALESCE(Sum(StMovItemSol.Qtde), 0) As Qtde "
         xSql = xSql + "      From "
         xSql = xSql + "         StMovPedCompra "
         xSql = xSql + "         LEFT JOIN StMovItemPed "
         xSql = xSql + "            ON StMovItemPed.TipMov = 'COMP' AND "
         xSql = xSql + "               StMovItemPed.SeqEmp = StMovPedCompra.SeqEmp AND "
         xSql = xSql + "               StMovItemPed.CodLoj = StMovPedCompra.CodLoj AND "
         xSql = xSql + "               StMovItemPed.CodMov = StMovPedCompra.CodMov "
         xSql = xSql + "         LEFT JOIN StMovSaida "
         xSql = xSql + "            ON StMovSaida.CodPed = StMovPedCompra.SeqReg AND "
         xSql = xSql + "               StMovSaida.TipMov = 'E'  "
         xSql = xSql + "         LEFT JOIN stCadPro  "
         xSql = xSql + "            ON stCadPro.CodPrd = StMovItemPed.CodMat "
         xSql = xSql + "         LEFT JOIN StMovItemSol "
         xSql = xSql + "            ON StMovItemSol.SeqEmp = StMovSaida.SeqEmp AND "
         xSql = xSql + "               StMovItemSol.CodLoj = StMovSaida.CodLoj AND "
         xSql = xSql + "               StMovItemSol.CodMov = StMovSaida.CodMov AND "
         xSql = xSql + "               StMovItemSol.CodMat = StMovItemPed.CodMat AND "
         ' This CASE decides whether the variant must match. Normally the entry line's CodVar has
         ' to equal the order item's CodVar. When gParLoteAuto is 1, gParSubProdutoLote is
         ' non-zero and the product has FlaLote 1, the left side becomes the item's own CodVar, so
         ' any variant of the material counts. Example: for an item of variant L1 with entries of
         ' 3 under L1 and 2 under L2, the sum is 3 normally and 5 under the lot rule.
         xSql = xSql + "               CASE WHEN @ParLoteAuto = 1 AND @ParSubProdutoLote <> 0 AND COALESCE(stCadPro.FlaLote,0) = 1 THEN StMovItemPed.CodVar ELSE StMovItemSol.CodVar END = StMovItemPed.CodVar "
         xSql = xSql + "      WHERE "
         xSql = xSql + "         StMovPedCompra.SeqReg = @SeqReg "
         xSql = xSql + "      Group By "
         xSql = xSql + "         StMovItemPed.SeqEmp, "
         xSql = xSql + "         StMovItemPed.CodLoj, "
         xSql = xSql + "         StMovItemPed.CodMov, "
         xSql = xSql + "         StMovItemPed.CodMat, "
         xSql = xSql + "         StMovItemPed.CodVar, "
         xSql = xSql + "         COALESCE(stCadPro.FlaLote,0) "
         xSql = xSql + "OPEN DelMovItemPed  "
         xSql = xSql + "FETCH NEXT FROM DelMovItemPed INTO @SeqEmp, @CodLoj, @CodMov, @CodMat, @CodVar, @FlaLote, @Qtde "
         ' @@FETCH_STATUS becomes -1 once the cursor passes its last row. Each fetched row
         ' overwrites QtdeAte on the matching COMP lines instead of adding to it, so running the
         ' procedure again for the same order gives the same result.
         xSql = xSql + "   WHILE (@@FETCH_STATUS <> -1)  "
         xSql = xSql + "      BEGIN  "
         xSql = xSql + "      UPDATE  "
         xSql = xSql + "         StMovItemPed "
         xSql = xSql + "      SET  "
         xSql = xSql + "         QtdeAte  = @Qtde "
         xSql = xSql + "      WHERE  "
         xSql = xSql + "         TipMov = 'COMP' AND  "
         xSql = xSql + "         SeqEmp = @SeqEmp AND  "
         xSql = xSql + "         CodLoj = @CodLoj AND "
         xSql = xSql + "         CodMov = @CodMov AND "
         xSql = xSql + "         CodMat = @CodMat AND "
         xSql = xSql + "         CodVar = @CodVar "
         xSql = xSql + "      FETCH NEXT FROM DelMovItemPed INTO @SeqEmp, @CodLoj, @CodMov, @CodMat, @CodVar, @FlaLote, @Qtde "
         xSql = xSql + "      END  "
         xSql = xSql + "DEALLOCATE DelMovItemPed "
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100753"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Faixas de comissão no funcionário
         xSql = gFunSQLCriaCampo("SysFuncionario", "SeqFaixaCom", "integer NULL")
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100754"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         ' Step 100754 gives StMovSaida.CodNotStr, added in step 100752, the collation that
         ' gFunVerificaColletion reports for StMovSaida.CodDoc in gdbsys, so the two columns can
         ' be compared without a COLLATE clause. When no name comes back, the column is altered
         ' without COLLATE and takes the database default.
         xName = gFunVerificaColletion(gdbsys, "StMovSaida", "CodDoc")
         If xName <> "" Then
            xSql = "ALTER TABLE StMovSaida ALTER COLUMN CodNotStr varchar(10) COLLATE " & xName & "  "
            Call ExecutaSQL(xSql)
         Else
            xSql = "ALTER TABLE StMovSaida ALTER COLUMN CodNotStr varchar(10) "
            Call ExecutaSQL(xSql)
         End If

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100757"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         xSql = ""
         ' Step 100757 creates four numbering functions without dropping them first, so on a
         ' database that already has them each CREATE fails and the existing body stays in place.
         ' gFunPedVendaCodMov returns one more than the highest CodMov in stMovPedVenda for the
         ' company and store. It returns 1 when there is none, because COALESCE turns the NULL MAX
         ' of an empty set into 0.
         xSql = xSql + "CREATE FUNCTION [dbo].[gFunPedVendaCodMov] ( @SeqEmp integer, @CodLoj integer) "
         xSql = xSql + "RETURNS integer "
         xSql = xSql + "AS "
         xSql = xSql + "BEGIN "
         xSql = xSql + "   DECLARE @CodMov integer "
         xSql = xSql + "   "
         xSql = xSql + "   SELECT @CodMov = "
         xSql = xSql + "      COALESCE("
         xSql = xSql + "         (SELECT max(CodMov) FROM stMovPedVenda WHERE SeqEmp = @SeqEmp AND CodLoj = @CodLoj ) "
         xSql = xSql + "      ,0) + 1"
         xSql = xSql + "   RETURN(@CodMov) "
         xSql = xSql + "END "
         Call ExecutaSQL(xSql)

         'Coloca Código do Pedido nas outras dependências
         xSql = ""
         ' gFunPedVendaCodPed1 converts every CodPed of the company and store to INT before taking
         ' the MAX, so each of them must be numeric text or the call raises a conversion error.
         ' The next number, for example 57 after a highest code of 56, is passed to
         ' dbo.gFunPreencheZero with @QtdDig, and the result is returned as char(10).
         xSql = xSql + "CREATE FUNCTION [dbo].[gFunPedVendaCodPed1] ( @SeqEmp integer, @CodLoj integer, @QtdDig integer) "
         xSql = xSql + "RETURNS char(10) "
         xSql = xSql + "AS "
         xSql = xSql + "BEGIN "
         xSql = xSql + "   DECLARE @CodPed char(10) "
         xSql = xSql + "   SELECT @CodPed = dbo.gFunPreencheZero(    "
         xSql = xSql + "         COALESCE(       "
         xSql = xSql + "            (SELECT "
         xSql = xSql + "                max(CONVERT(INT, CodPed))          "
         xSql = xSql + "             FROM             "
         xSql = xSql + "                 stMovPedVenda          "
         xSql = xSql + "             WHERE             "
         xSql = xSql + "                 SeqEmp = @SeqEmp And  "
         xSql = xSql + "                 CodLoj = @CodLoj )    "
         xSql = xSql + "         ,0) + 1 "
         xSql = xSql + "      , @QtdDig) "
         xSql = xSql + "   RETURN(@CodPed) "
         xSql = xSql + "END         "
         Call ExecutaSQL(xSql)

         'Coloca Código do Pedido nas outras dependências
         xSql = ""
         ' gFunPedVendaCodOrc1 repeats the same computation over CodOrc; the result variable keeps
         ' the name @CodPed.
         xSql = xSql + "CREATE FUNCTION [dbo].[gFunPedVendaCodOrc1] ( @SeqEmp integer, @CodLoj integer, @QtdDig integer) "
         xSql = xSql + "RETURNS char(10) "
         xSql = xSql + "AS "
         xSql = xSql + "BEGIN "
         xSql = xSql + "   DECLARE @CodPed char(10) "
         xSql = xSql + "   SELECT @CodPed = dbo.gFunPreencheZero(    "
         xSql = xSql + "         COALESCE(       "
         xSql = xSql + "            (SELECT "
         xSql = xSql + "                max(CONVERT(INT, CodOrc))          "
         xSql = xSql + "             FROM             "
         xSql = xSql + "                 stMovPedVenda          "
         xSql = xSql + "             WHERE             "
         xSql = xSql + "                 SeqEmp = @SeqEmp And  "
         xSql = xSql + "                 CodLoj = @CodLoj )    "
         xSql = xSql + "         ,0) + 1 "
         xSql = xSql + "      , @QtdDig) "
         xSql = xSql + "   RETURN(@CodPed) "
         xSql = xSql + "END         "
         Call ExecutaSQL(xSql)

         'Coloca Código do Pedido nas outras dependências
         xSql = ""
         ' gFunPedVendaCodOrc2 numbers codes per department. The first part is
         ' dbo.gFunPreencheZero(@CodDep, 4), trimmed on the right. The second part takes the
         ' highest value of characters 5 to 10 of CodOrc among rows with IdeDep = @CodDep, adds 1,
         ' passes the result through dbo.gFunPreencheZero with 6 and trims it on the left.
         ' Example: if the highest suffix for department 3 reads 000041, the number 42 is
         ' formatted. Characters 5 to 10 of every CodOrc in that scope must convert to INT.
         xSql = xSql + "CREATE FUNCTION [dbo].[gFunPedVendaCodOrc2] ( @SeqEmp integer, @CodLoj integer, @CodDep integer) "
         xSql = xSql + "RETURNS char(10) "
         xSql = xSql + "AS "
         xSql = xSql + "BEGIN "
         xSql = xSql + "   DECLARE @CodPed char(10) "
         xSql = xSql + "   SELECT @CodPed = rtrim(dbo.gFunPreencheZero(@CodDep,4)) + ltrim(dbo.gFunPreencheZero(    "
         xSql = xSql + "         COALESCE( "
         xSql = xSql + "            (SELECT "
         xSql = xSql + "                max(CONVERT(INT, SUBSTRING(CodOrc,5,6)))          "
         xSql = xSql + "             FROM             "
         xSql = xSql + "                 stMovPedVenda          "
         xSql = xSql + "             WHERE             "
         xSql = xSql + "                 SeqEmp = @SeqEmp And  "
         xSql = xSql + "                 CodLoj = @CodLoj And "
         xSql = xSql + "                 IdeDep = @CodDep "
         xSql = xSql + "           )    "
         xSql = xSql + "         ,0) + 1 "
         xSql = xSql + "      , 6)) "
         xSql = xSql + "   RETURN(@CodPed) "
         xSql = xSql + "END         "
         Call ExecutaSQL(xSql)

         'Coloca Código do Pedido nas outras dependências
         xSql = ""
         ' gFunPedVendaCodPed2 applies the same rule to CodPed, so the order codes and quote codes
         ' of one department are numbered independently of each other.
         xSql = xSql + "CREATE FUNCTION [dbo].[gFunPedVendaCodPed2] ( @SeqEmp integer, @CodLoj integer, @CodDep integer) "
         xSql = xSql + "RETURNS char(10) "
         xSql = xSql + "AS "
         xSql = xSql + "BEGIN "
         xSql = xSql + "   DECLARE @CodPed char(10) "
         xSql = xSql + "   SELECT @CodPed = rtrim(dbo.gFunPreencheZero(@CodDep,4)) + ltrim(dbo.gFunPreencheZero(    "
         xSql = xSql + "         COALESCE( "
         xSql = xSql + "            (SELECT "
         xSql = xSql + "                max(CONVERT(INT, SUBSTRING(CodPed,5,6)))          "
         xSql = xSql + "             FROM             "
         xSql = xSql + "                 stMovPedVenda          "
         xSql = xSql + "             WHERE             "
         xSql = xSql + "                 SeqEmp = @SeqEmp And  "
         xSql = xSql + "                 CodLoj = @CodLoj And "
         xSql = xSql + "                 IdeDep = @CodDep "
         xSql = xSql + "           )    "
         xSql = xSql + "         ,0) + 1 "
         xSql = xSql + "      , 6)) "
         xSql = xSql + "   RETURN(@CodPed) "
         xSql = xSql + "END         "
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100777"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Gera movimento em stMovNotaCapa
         xSql = ""
         ' Step 100777 adds gFunNotaCpaCodMov and columns on StMovNotaCpa, StMovItemVda,
         ' StMovItemSol, StMovPedCompra and FinMovItem. It creates StCadProRef, TmpItemNotaCpa and
         ' StMovNotaCpaNFe with five indexes, and replaces AcertaPagtoPedCpa. The function uses
         ' the same MAX + 1 rule as gFunPedVendaCodMov and returns 1 for a company and store with
         ' no notes.
         xSql = xSql + "CREATE FUNCTION [dbo].[gFunNotaCpaCodMov] ( @SeqEmp integer, @CodLoj integer) "
         xSql = xSql + "RETURNS integer "
         xSql = xSql + "AS "
         xSql = xSql + "BEGIN "
         xSql = xSql + "   DECLARE @CodMov integer "
         xSql = xSql + "   "
         xSql = xSql + "   SELECT @CodMov = "
         xSql = xSql + "      COALESCE("
         xSql = xSql + "         (SELECT max(CodMov) FROM stMovNotaCpa WHERE SeqEmp = @SeqEmp AND CodLoj = @CodLoj ) "
         xSql = xSql + "      ,0) + 1"
         xSql = xSql + "   RETURN(@CodMov) "
         xSql = xSql + "END "
         Call ExecutaSQL(xSql)

         '***************************** StMovNotaCpa é igual ao StMovNotaVda

         xSql = ""
         ' The twenty-one column definitions are joined and sent as one batch. The twelve
         ' character columns from NOMFOR to CodInscEst then get their collation adjusted below.
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "NOMFOR", "char(30) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "RAZSOC", "varchar(80) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "ENDNOM", "varchar(40) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "ENDBAI", "varchar(30) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "ENDCID", "varchar(30) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "ENDUF", "char(2) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "ENDCEP", "varchar(8) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "NUMTEL", "varchar(50) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "NUMFAX", "varchar(50) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "NOMRES", "varchar(50) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "CodCgcCpf", "char(14) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "CodInscEst", "char(20) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "CodSerie", "char(3) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "NatOperacao", "varchar(256) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "ChaveAcesso", "varchar(50) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "vnProt", "varchar(255) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "VlrBaseICMS", "money NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "FlaImpXML", "smallint NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "DtaSai", "datetime NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "FlaCanc", "smallint NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovNotaCpa", "FlaNFComp", "smallint NULL")
         Call ExecutaSQL(xSql)

         ' The collation of StFornec.NomFor is applied to the twelve columns just added, all in
         ' one batch, and only when a name comes back; otherwise no ALTER runs. Each ALTER
         ' restates the column's type, which has to stay equal to the definition above or the
         ' ALTER also changes the type.
         xName = gFunVerificaColletion(gdbsys, "StFornec", "NomFor")
         If xName <> "" Then
            xSql = ""
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN NOMFOR char(30) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN NOMFOR char(30) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN RAZSOC varchar(80) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN ENDNOM varchar(40) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN ENDBAI varchar(30) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN ENDCID varchar(30) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN ENDUF char(2) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN ENDCEP varchar(8) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN NUMTEL varchar(50) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN NUMFAX varchar(50) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN NOMRES varchar(50) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN CodCgcCpf char(14) COLLATE " & xName & "  "
            xSql = xSql + "ALTER TABLE StMovNotaCpa ALTER COLUMN CodInscEst char(20) COLLATE " & xName & "  "
            Call ExecutaSQL(xSql)
         End If

         xSql = ""
         ' StMovItemVda.SeqRegPedCpa is the column AcertaPagtoPedCpa groups on to link each note
         ' item to its purchase order.
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "EnqIPI", "varchar(10) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "CstIPI", "varchar(10) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "CstPIS", "varchar(10) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "CstCOF", "varchar(10) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "BasIPI", "money NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "BasPIS", "varchar(10) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "BasCOF", "varchar(10) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "CodRef", "varchar(40) NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "SeqRegPedCpa", "integer NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "SeqRegIteCpa", "integer NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovItemVda", "ClaFisExt", "varchar(10) NULL")
         Call ExecutaSQL(xSql)

         xSql = ""
         ' StMovItemSol.SeqRegNotCpaIte gets its own index, NDX_SeqRegNotCpaIte, further down in
         ' this step.
         xSql = xSql + gFunSQLCriaCampo("StMovItemSol", "SeqRegNotCpaIte", "integer NULL")
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = xSql + gFunSQLCriaCampo("StMovPedCompra", "VlrICMSSub", "money NULL")
         xSql = xSql + gFunSQLCriaCampo("StMovPedCompra", "VlrTotalPed", "money NULL")
         Call ExecutaSQL(xSql)

         xSql = ""
         ' FinMovItem gains TipMov, SeqDoc and NumPar. AcertaPagtoPedCpa reads them as TipMov
         ' 'ENTR' with SeqDoc equal to the purchase order's SeqReg, and NDX_SeqDoc below indexes
         ' the same three columns in that order.
         xSql = xSql + gFunSQLCriaCampo("FinMovItem", "TipMov", "char(4)")
         xSql = xSql + gFunSQLCriaCampo("FinMovItem", "SeqDoc", "integer NULL")
         xSql = xSql + gFunSQLCriaCampo("FinMovItem", "NumPar", "integer NULL")
         Call ExecutaSQL(xSql)


         xSql = ""
         ' CodRef alone is the primary key, so one reference code maps to exactly one product and
         ' variant, and the assignment SELECT in FindItemPedCompra meets at most one row per
         ' @CodRef. CodPrd and CodVar receive the collations of StCadpro.CodPrd and
         ' StTabQtde.CodVar below.
         xSql = xSql + "CREATE TABLE StCadProRef "
         xSql = xSql + "( "
         xSql = xSql + "   CodPrd char(10) not null, "
         xSql = xSql + "   CodVar char(10) not null, "
         xSql = xSql + "   CodRef char(80) not null, "
         xSql = xSql + "   CONSTRAINT [PK_StCadProRef] PRIMARY KEY  "
         xSql = xSql + "   ( "
         xSql = xSql + "     CodRef ASC "
         xSql = xSql + "   ) "
         xSql = xSql + ") "
         Call ExecutaSQL(xSql)

         xSql = ""
         ' TmpItemNotaCpa pairs a connection number with an order item. FindItemPedCompra leaves
         ' out every StMovItemPed row whose SeqReg is stored here under SessionID = @@SPID, so an
         ' item recorded here is not offered again to the same connection. Rows under other
         ' SessionID values do not affect the search.
         xSql = xSql + "CREATE TABLE TmpItemNotaCpa ( "
         xSql = xSql + "   SessionID integer not null, "
         xSql = xSql + "   SeqRegIte integer not null, "
         xSql = xSql + "   CONSTRAINT PK_TmpItemNotaCpa PRIMARY KEY "
         xSql = xSql + "   ( "
         xSql = xSql + "      SessionID ASC, "
         xSql = xSql + "      SeqRegIte ASC "
         xSql = xSql + "   ) "
         xSql = xSql + ") "
         Call ExecutaSQL(xSql)

         xName = gFunVerificaColletion(gdbsys, "StCadpro", "CodPrd")
         If xName <> "" Then
            xSql = "ALTER TABLE StCadProRef ALTER COLUMN CodPrd char(10) COLLATE " & xName & "  "
            Call ExecutaSQL(xSql)
         Else
            xSql = "ALTER TABLE StCadProRef ALTER COLUMN CodPrd char(10) "
            Call ExecutaSQL(xSql)
         End If

         xName = gFunVerificaColletion(gdbsys, "StTabQtde", "CodVar")
         If xName <> "" Then
            xSql = "ALTER TABLE StCadProRef ALTER COLUMN CodVar char(10) COLLATE " & xName & "  "
            Call ExecutaSQL(xSql)
         Else
            xSql = "ALTER TABLE StCadProRef ALTER COLUMN CodVar char(10) "
            Call ExecutaSQL(xSql)
         End If

         ' The two indexes hold the same seven StMovItemPed columns. After company, store and
         ' type, NDX_VlrUnit continues with VlrUnit and Qtde, while NDX_VlrUnit2 continues with
         ' CodMat and CodVar.
         xSql = "CREATE INDEX NDX_VlrUnit ON StMovItemPed (SeqEmp, CodLoj, TipMov, VlrUnit, Qtde, CodMat, CodVar )"
         Call ExecutaSQL(xSql)

         xSql = "CREATE INDEX NDX_VlrUnit2 ON StMovItemPed (SeqEmp, CodLoj, TipMov, CodMat, CodVar, VlrUnit, Qtde)"
         Call ExecutaSQL(xSql)

         xSql = "CREATE INDEX NDX_SeqRegNotCpaIte ON StMovItemSol (SeqRegNotCpaIte)"
         Call ExecutaSQL(xSql)

         ' NDX_CodPed covers StMovSaida lookups by TipMov and CodPed, the condition that
         ' RecalcQtdePedCpa, RecalcQtdePed and PegaStatusPed all use to find an order's movements.
         xSql = "CREATE INDEX NDX_CodPed ON StMovSaida (TipMov, CodPed)"
         Call ExecutaSQL(xSql)

         xSql = "CREATE INDEX NDX_SeqDoc ON FinMovItem (TipMov, SeqDoc, NumPar)"
         Call ExecutaSQL(xSql)

         xSql = ""
         ' StMovNotaCpaNFe holds one row per SeqReg, with a file name and the file contents in
         ' ArqNFe, a text column.
         xSql = xSql + "CREATE TABLE [StMovNotaCpaNFe] ( "
         xSql = xSql + " [SeqReg] [int] NOT NULL , "
         xSql = xSql + " [FileName] [varchar] (255)  NULL , "
         xSql = xSql + " [ArqNFe] [text] NULL , "
         xSql = xSql + " CONSTRAINT [PK_StMovNotaCpaNFe2] PRIMARY KEY  CLUSTERED  "
         xSql = xSql + " ( "
         xSql = xSql + "    [SeqReg] "
         xSql = xSql + " )  ON [PRIMARY]  "
         xSql = xSql + ") ON [PRIMARY] "
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = xSql + "DROP PROCEDURE AcertaPagtoPedCpa" + vbCrLf
         Call ExecutaSQL(xSql)

         xSql = ""
         ' AcertaPagtoPedCpa reconciles the payment schedule of every purchase order linked to the
         ' items of purchase note @SeqRegNFe and returns one row with an Obs column of warnings.
         ' Open payments are FinMovPagamento rows with TipMov 'ENTR', SeqDoc equal to the order's
         ' SeqReg and FlaPag 0 or NULL; confirmed payments have a non-zero FlaPag. Unlike
         ' RecalcQtdePedCpa, this body keeps its line breaks.
         xSql = xSql + "CREATE PROCEDURE AcertaPagtoPedCpa" + vbCrLf
         xSql = xSql + "   @SeqRegNFe     integer" + vbCrLf
         xSql = xSql + "AS " + vbCrLf
         xSql = xSql + "DECLARE " + vbCrLf
         xSql = xSql + "   @Obs           varchar(2500), " + vbCrLf
         xSql = xSql + "   @SeqRegPedCpa  integer,  /* Registro do Pedido de Compra */" + vbCrLf
         xSql = xSql + "   @CodPed        char(10), /* Código do PedCpa */" + vbCrLf
         xSql = xSql + "   @CodNot        char(10), /* Código do PedCpa */   " + vbCrLf
         xSql = xSql + "   @VlrPed        money,    /* Valor do PedCpa */" + vbCrLf
         xSql = xSql + "   @VlrPend       money,    /* Valor Pendente no PedCpa */" + vbCrLf
         xSql = xSql + "   @VlrPagNF      money,    /* Valor Pago pela NFe */" + vbCrLf
         xSql = xSql + "   @VlrPagPed     money,    /* Valor Pago pelo PedCpa*/" + vbCrLf
         xSql = xSql + "   @VlrPagPedConf money,    /* Pagto Confirmado no PedCpa*/" + vbCrLf
         xSql = xSql + "   @QtdPagRat     integer   /* Quantidade de pagtos que vai ser rateado */" + vbCrLf
         xSql = xSql + "   " + vbCrLf
         ' SET NOCOUNT ON suppresses the row-count messages of the DELETE and UPDATE statements,
         ' leaving the final SELECT of @Obs as what the caller reads.
         xSql = xSql + "SET NOCOUNT ON" + vbCrLf
         xSql = xSql + "SELECT @Obs = '' "
         xSql = xSql + vbCrLf
         ' The note's items, meaning StMovItemVda rows with TipMov 'COMP' and the note's company,
         ' store and movement, are grouped by SeqRegPedCpa, so each order is handled once however
         ' many items it has. The order's columns repeat on every item row, so MAX simply picks
         ' that single value. VlrPed adds VlrTotal, VlrIPI, VlrICMSSub, VlrFrete and VlrOutros and
         ' subtracts VlrDesc, with NULL parts counted as 0. Items without an order drop out
         ' through C.SeqReg IS NOT NULL.
         xSql = xSql + "DECLARE Cur_AcePagtoPedCpa CURSOR FOR " + vbCrLf
         xSql = xSql + "    SELECT " + vbCrLf
         xSql = xSql + "       B.SeqRegPedCpa," + vbCrLf
         xSql = xSql + "       MAX(A.CodNot)," + vbCrLf
         xSql = xSql + "       MAX(C.CodDoc)," + vbCrLf
         ' The sums and the count are correlated subqueries on the order, not on the note. A SUM
         ' over no rows is NULL, which decides several branches below.
         xSql = xSql + "       (SELECT SUM(VlrTotal) FROM FinMovItem WHERE TipMov = 'ENTR' and SeqDoc = B.SeqRegPedCpa) AS VlrPagNF," + vbCrLf
         xSql = xSql + "       (SELECT SUM(VlrTotal) FROM FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = B.SeqRegPedCpa) AS VlrPagPed," + vbCrLf
         xSql = xSql + "       (SELECT COUNT(*) FROM FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = B.SeqRegPedCpa and coalesce(FlaPag,0) = 0) AS QtdPagRat," + vbCrLf
         xSql = xSql + "       (SELECT SUM(VlrTotal) FROM FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = B.SeqRegPedCpa and coalesce(FlaPag,0) <> 0 ) AS VlrPagPedConf," + vbCrLf
         xSql = xSql + "       MAX(COALESCE(C.VlrTotal,0)) + MAX(COALESCE(C.VlrIPI,0)) + MAX(COALESCE(C.VlrICMSSub,0)) + MAX(COALESCE(C.VlrFrete,0)) + MAX(COALESCE(C.VlrOutros,0)) - MAX(COALESCE(C.VlrDesc,0)) AS VlrPed" + vbCrLf
         xSql = xSql + "    from " + vbCrLf
         xSql = xSql + "       StMovNotaCpa A" + vbCrLf
         xSql = xSql + "       left join StMovItemVda B on B.TipMov = 'COMP' and B.SeqEmp = A.SeqEmp and B.CodLoj = A.CodLoj and B.CodMov = A.CodMov    " + vbCrLf
         xSql = xSql + "       left join StMovPedCompra C on C.SeqReg = B.SeqRegPedCpa " + vbCrLf
         xSql = xSql + "    where " + vbCrLf
         xSql = xSql + "       A.SeqReg = @SeqRegNFe and " + vbCrLf
         xSql = xSql + "       C.SeqReg IS NOT NULL " + vbCrLf
         xSql = xSql + "    group by " + vbCrLf
         xSql = xSql + "       B.SeqRegPedCpa " + vbCrLf
         xSql = xSql + "OPEN Cur_AcePagtoPedCpa " + vbCrLf
         xSql = xSql + "FETCH NEXT FROM Cur_AcePagtoPedCpa INTO @SeqRegPedCpa, @CodNot, @CodPed, @VlrPagNF, @VlrPagPed, @QtdPagRat, @VlrPagPedConf, @VlrPed" + vbCrLf
         xSql = xSql + "WHILE (@@FETCH_STATUS <> -1)" + vbCrLf
         xSql = xSql + "   BEGIN" + vbCrLf
         ' For example, order value 1000 and payments already recorded in FinMovItem 400 give a
         ' pending value of 600. A value of zero or less means the note covers the whole order, so
         ' open payments are deleted. When no FinMovItem rows exist, @VlrPagNF counts as 0 and
         ' the whole order value is pending.
         xSql = xSql + "   SELECT @VlrPend = @VlrPed - COALESCE(@VlrPagNF, 0)" + vbCrLf
         xSql = xSql + "    /* Se o Valor Pago é menor que o valor do Pedido */" + vbCrLf
         ' First branch, nothing left to pay: open payments are always deleted. If confirmed
         ' payments exist, a warning naming the order's CodDoc is added to @Obs, and the rows with
         ' FlaPag 1 get an ObsComp naming the note's CodNot. When no payment is confirmed,
         ' @VlrPagPedConf is NULL, the test > 0 is not true, and only the deletion runs.
         xSql = xSql + "   IF @VlrPend <= 0 " + vbCrLf
         xSql = xSql + "       BEGIN" + vbCrLf
         xSql = xSql + "       IF @VlrPagPedConf > 0 " + vbCrLf
         xSql = xSql + "          BEGIN" + vbCrLf
         xSql = xSql + "          /* Mensagem de pagament já efetuado para este Ped de Compra */" + vbCrLf
         xSql = xSql + "          SELECT @Obs = @Obs + 'Já foi efetuado o pagamento no Pedido de compra '+@CodPed+', será gerado um movimento duplicado, favor acertar' + CHAR(13) + CHAR(10)" + vbCrLf
         xSql = xSql + "          DELETE FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 0" + vbCrLf
         xSql = xSql + "          UPDATE FinMovPagamento SET ObsComp = 'Pagto Duplicado NFe de compra ' + @CodNot WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 1" + vbCrLf
         xSql = xsql + "          END" + vbCrLf
         xSql = xsql + "       ELSE" + vbCrLf
         xSql = xsql + "          BEGIN" + vbCrLf
         xSql = xsql + "          /* Apaga os pagamentos */" + vbCrLf
         xSql = xsql + "          DELETE FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 0" + vbCrLf
         xSql = xsql + "          END" + vbCrLf
         xSql = xsql + "       END" + vbCrLf
         xSql = xsql + "    ELSE " + vbCrLf
         xSql = xsql + "       BEGIN" + vbCrLf
         ' Second branch, money still pending: if the amount not yet confirmed, @VlrPed -
         ' @VlrPagPedConf, is below @VlrPend, the warning path repeats. Example: VlrPed 1000,
         ' VlrPagNF 400 and confirmed 500 give 1000 - 500 = 500, which is less than 600, so open
         ' payments are deleted and confirmed ones are marked. With nothing confirmed the
         ' subtraction is NULL, the test is not true, and the split below runs.
         xSql = xsql + "       IF @VlrPed - @VlrPagPedConf < @VlrPend " + vbCrLf
         xSql = xSql + "          BEGIN" + vbCrLf
         xSql = xSql + "          /* Mensagem de pagament já efetuado para este Ped de Compra */" + vbCrLf
         xSql = xSql + "          SELECT @Obs = @Obs + 'Já foi efetuado o pagamento no Pedido de compra '+@CodPed+', será gerado um movimento duplicado, favor acertar' + CHAR(13) + CHAR(10)" + vbCrLf
         xSql = xSql + "          /* Apaga os pagamentos */" + vbCrLf
         xSql = xSql + "          DELETE FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 0" + vbCrLf
         xSql = xsql + "          UPDATE FinMovPagamento SET ObsComp = 'Pagto Duplicado NFe de compra ' + @CodNot WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 1" + vbCrLf
         xSql = xsql + "          END" + vbCrLf
         xSql = xsql + "       ELSE " + vbCrLf
         xSql = xsql + "          BEGIN" + vbCrLf
         xSql = xsql + "          /* Rateia os pagamentos */" + vbCrLf
         ' The pending amount is divided evenly over the open payments: 600 over three gives 200
         ' each, and ObsComp names the note. With no open payments @QtdPagRat is 0 and the UPDATE
         ' is skipped, so no division by zero takes place.
         xSql = xsql + "          IF @QtdPagRat > 0" + vbCrLf
         xSql = xsql + "             UPDATE FinMovPagamento SET VlrTotal = @VlrPend / @QtdPagRat, ObsComp = 'Alterado pela NFe de compra ' + @CodNot WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 0" + vbCrLf
         xSql = xsql + "          END" + vbCrLf
         xSql = xsql + "       END" + vbCrLf
         xSql = xSql + "   FETCH NEXT FROM Cur_AcePagtoPedCpa INTO @SeqRegPedCpa, @CodNot, @CodPed, @VlrPagNF, @VlrPagPed, @QtdPagRat, @VlrPagPedConf, @VlrPed" + vbCrLf
         xSql = xSql + "   END " + vbCrLf
         xSql = xSql + "DEALLOCATE Cur_AcePagtoPedCpa" + vbCrLf
         xSql = xSql + vbCrLf
         ' @Obs starts as '' and gains one line, ending in CHAR(13) + CHAR(10), for each order
         ' that took a warning path. It comes back as the single-column result Obs.
         xSql = xSql + "SELECT @Obs as Obs " + vbCrLf
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100783"
      ' Step 100783 only replaces FindItemPedCompra, dropping it first so that the new body is
      ' used.
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Arruma FindItemPedCompra
         xSql = ""
         xSql = xSql + "DROP PROCEDURE FindItemPedCompra" + vbCrLf
         Call ExecutaSQL(xSql)

         xSql = ""
         ' FindItemPedCompra looks for the purchase order item that matches one line of an
         ' incoming note, given its reference @CodRef, unit price @VlrUnit and quantity @Qtde. It
         ' returns one row: FlaAchou, the winning rank Rotina, how many candidates share that
         ' rank, and the order, item, product, variant and CodInt those candidates agree on. It
         ' first maps @CodRef through StCadProRef, then fills #TmpFindItemCompra with ranked
         ' candidates from one of three searches, or from the catalogue when there is no order.
         xSql = xSql + "CREATE PROCEDURE FindItemPedCompra" + vbCrLf
         xSql = xSql + "   @SeqEmp    integer , " + vbCrLf
         xSql = xSql + "   @CodLoj    integer ," + vbCrLf
         xSql = xSql + "   @CodFor    integer ," + vbCrLf
         xSql = xSql + "   @TemPed    integer , " + vbCrLf
         xSql = xSql + "   @CodPed    char(8) ," + vbCrLf
         xSql = xSql + "   @CodRef    char(40)," + vbCrLf
         xSql = xSql + "   @VlrUnit   money," + vbCrLf
         xSql = xSql + "   @Qtde      money," + vbCrLf
         xSql = xSql + "   @DtaIni    datetime," + vbCrLf
         xSql = xSql + "   @DtaFim    datetime" + vbCrLf
         xSql = xSql + "AS" + vbCrLf
         xSql = xSql + "DECLARE " + vbCrLf
         xSql = xSql + "   @Rotina     integer ," + vbCrLf
         xSql = xSql + "   @CodPrd     char(10), " + vbCrLf
         xSql = xSql + "   @CodVar     char(10)," + vbCrLf
         xSql = xSql + "   @CodVarAlt  char(10)," + vbCrLf
         xSql = xSql + "   @SeqRegPed  integer," + vbCrLf
         xSql = xSql + "   @SeqRegIte  integer," + vbCrLf
         xSql = xSql + "   @CodInt     char(20), " + vbCrLf
         xSql = xSql + "   @FlaAchou   integer ," + vbCrLf
         xSql = xSql + "   @CodPedRet  char(8)" + vbCrLf
         xSql = xSql + vbCrLf
         ' With ANSI_WARNINGS OFF, the aggregates below skip NULLs without a warning message, and
         ' a value too long for a column of the temporary table is cut to size instead of raising
         ' an error.
         xSql = xSql + "SET ANSI_WARNINGS OFF" + vbCrLf
         xSql = xSql + "SET NOCOUNT ON" + vbCrLf
         ' If @CodRef is not in StCadProRef, the SELECT assigns nothing and @CodPrd, @CodVar and
         ' @CodInt stay NULL. The branches below test COALESCE(@CodPrd,'') so that this case is
         ' handled like a blank product.
         xSql = xSql + "SELECT " + vbCrLf
         xSql = xSql + "   @CodPrd = A.CodPrd," + vbCrLf
         xSql = xSql + "   @CodVar = A.CodVar," + vbCrLf
         xSql = xSql + "   @CodInt = B.CodInt" + vbCrLf
         xSql = xSql + "FROM " + vbCrLf
         xSql = xSql + "   StCadProRef A left join StCadpro B on B.CodPrd = A.CodPrd " + vbCrLf
         xSql = xSql + "WHERE " + vbCrLf
         xSql = xSql + "   A.CodRef = @CodRef" + vbCrLf
         xSql = xSql + "   " + vbCrLf
         xSql = xSql + "CREATE TABLE #TmpFindItemCompra" + vbCrLf
         xSql = xSql + "( " + vbCrLf
         xSql = xSql + "   Rotina integer NULL, " + vbCrLf
         xSql = xSql + "   SeqRegIte integer NULL ," + vbCrLf
         xSql = xSql + "   SeqRegped integer NULL ," + vbCrLf
         xSql = xSql + "   CodPed char(10) NULL, " + vbCrLf
         xSql = xSql + "   CodPrd char(10) null, " + vbCrLf
         xSql = xSql + "   CodVar char(10) null," + vbCrLf
         xSql = xSql + "   CodInt char(20) null" + vbCrLf
         xSql = xSql + ") " + vbCrLf
         xSql = xSql + vbCrLf
         ' @TemPed = 1 with a non-blank @CodPed runs Seek001. @TemPed = 1 without an order code
         ' runs Seek002 when the product is known and Seek003 when only the reference is. Any
         ' other @TemPed writes one catalogue row and searches no orders. Each search is a
         ' labelled block reached by GOTO that jumps back to the Ret label placed in its branch.
         xSql = xSql + "IF @TemPed = 1" + vbCrLf
         xSql = xSql + "   /* TEM PEDIDO DE COMPRA */" + vbCrLf
         xSql = xSql + "   BEGIN " + vbCrLf
         xSql = xSql + "   IF @CodPed <> '' " + vbCrLf
         xSql = xSql + "       /* TEM CÓDIGO DE PEDIDO DE COMPRA */" + vbCrLf
         xSql = xSql + "      BEGIN" + vbCrLf
         xSql = xSql + "      goto Seek001" + vbCrLf
         xSql = xSql + "      RetSeek001:" + vbCrLf
         xSql = xSql + "      END " + vbCrLf
         xSql = xSql + "   ELSE " + vbCrLf
         xSql = xSql + "       /* NÃO TEM CÓDIGO PEDIDO DE COMPRA */   " + vbCrLf
         xSql = xSql + "       BEGIN" + vbCrLf
         xSql = xSql + "       IF COALESCE(@CodPrd,'') <> '' " + vbCrLf
         xSql = xSql + "          /* COM CÓDIGO DO PRODUTO */" + vbCrLf
         xSql = xSql + "          BEGIN" + vbCrLf
         xSql = xSql + "          goto Seek002" + vbCrLf
         xSql = xSql + "          RetSeek002:" + vbCrLf
         xSql = xSql + "          END " + vbCrLf
         xSql = xSql + "       ELSE" + vbCrLf
         xSql = xSql + "          /* SEM CÓDIGO DO PRODUTO */" + vbCrLf
         xSql = xSql + "          BEGIN " + vbCrLf
         xSql = xSql + "          goto Seek003" + vbCrLf
         xSql = xSql + "          RetSeek003:" + vbCrLf
         xSql = xSql + "          END " + vbCrLf
         xSql = xSql + "       END " + vbCrLf
         xSql = xSql + "   END" + vbCrLf
         xSql = xSql + "ELSE " + vbCrLf
         xSql = xSql + "   /* NÃO TEM PEDIDO DE COMPRA */" + vbCrLf
         xSql = xSql + "   BEGIN" + vbCrLf
         ' Without an order and without a mapped product, the catalogue is searched with the same
         ' reference rule the seeks use, and the result becomes one row of rank 7. Each code is
         ' kept only when MAX equals MIN, that is, when every matching product agrees, and is NULL
         ' otherwise. An aggregate without GROUP BY returns one row even when nothing matches, so
         ' rank 7 is also written with NULL codes in that case.
         xSql = xSql + "   IF COALESCE(@CodPrd,'') = '' " + vbCrLf
         xSql = xSql + "      /* SEM CÓDIGO DO PRODUTO */" + vbCrLf
         xSql = xSql + "      BEGIN" + vbCrLf
         xSql = xSql + "      INSERT INTO #TmpFindItemCompra" + vbCrLf
         xSql = xSql + "        ( Rotina, SeqRegIte, SeqRegped, CodPrd, CodVar, CodInt)       " + vbCrLf
         xSql = xSql + "      SELECT " + vbCrLf
         xSql = xSql + "         7," + vbCrLf
         xSql = xSql + "         0," + vbCrLf
         xSql = xSql + "         0," + vbCrLf
         xSql = xSql + "         CASE WHEN MAX(B.CodPrd) = MIN(B.CodPrd) THEN MAX(B.CodPrd) ELSE NULL END, " + vbCrLf
         xSql = xSql + "         CASE WHEN MAX(D.CodVar) = MIN(D.CodVar) THEN MAX(D.CodVar) ELSE NULL END, " + vbCrLf
         xSql = xSql + "         CASE WHEN MAX(B.CodInt) = MIN(B.CodInt) THEN MAX(B.CodInt) ELSE NULL END " + vbCrLf
         xSql = xSql + "      FROM " + vbCrLf
         xSql = xSql + "         StCadpro B " + vbCrLf
         xSql = xSql + "         left join StTabQtde D on D.CodPrd = B.CodPrd " + vbCrLf
         xSql = xSql + "      WHERE " + vbCrLf
         xSql = xSql + "         ( " + vbCrLf
         xSql = xSql + "            B.CodRef = @CodRef OR " + vbCrLf
         xSql = xSql + "            B.CodInt = @CodRef OR " + vbCrLf
         ' The reference rule used by every search: the product's CodRef or CodInt equals @CodRef,
         ' or the trimmed CodInt occurs inside @CodRef when CodInt is at least 4 bytes and @CodRef
         ' at least 12. Example: CodInt 'A123' matches the 12-character reference 'XX-A123-0000'
         ' but not 'A123-00', which is too short for the substring test and does not equal it.
         xSql = xSql + "            (PATINDEX('%' + rtrim(B.CodInt) + '%', @CodRef) > 0 and datalength(rtrim(B.CodInt)) >= 4 and datalength(rtrim(@CodRef)) >= 12)" + vbCrLf
         xSql = xSql + "         ) " + vbCrLf
         xSql = xSql + "      END " + vbCrLf
         xSql = xSql + "   ELSE" + vbCrLf
         xSql = xSql + "      /* COM CÓDIGO DO PRODUTO */" + vbCrLf
         xSql = xSql + "      BEGIN " + vbCrLf
         xSql = xSql + "      INSERT INTO #TmpFindItemCompra" + vbCrLf
         xSql = xSql + "        ( Rotina, SeqRegIte, SeqRegped, CodPrd, CodVar, CodInt) " + vbCrLf
         xSql = xSql + "      SELECT " + vbCrLf
         ' With a product already mapped from StCadProRef and no order, that mapping itself is the
         ' answer and is stored as rank 8.
         xSql = xSql + "         8, 0, 0, @CodPrd, @CodVar, @CodInt" + vbCrLf
         xSql = xSql + "      END    " + vbCrLf
         xSql = xSql + "   END " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "SELECT " + vbCrLf
         ' Only candidates at the lowest rank count: MIN(Rotina) finds that rank, and the next
         ' SELECT reads only those rows. From here on, @Qtde no longer holds the note quantity but
         ' the number of rows at that rank, and this count is what the result returns as Qtde.
         ' With no candidates at all, @Rotina is NULL, no row matches, and the count is 0.
         xSql = xSql + "   @Rotina = MIN(Rotina)" + vbCrLf
         xSql = xSql + "FROM " + vbCrLf
         xSql = xSql + "   #TmpFindItemCompra" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "SELECT " + vbCrLf
         xSql = xSql + "   @Qtde = COUNT(*)," + vbCrLf
         ' Each output keeps a value only when every row at the winning rank carries it, tested
         ' through MAX = MIN. Two candidate items at rank 1 give a count of 2 and a NULL
         ' SeqRegIte, so the caller gets the count but no item.
         xSql = xSql + "   @SeqRegped = CASE WHEN MAX(SeqRegped) = MIN(SeqRegped) THEN MAX(SeqRegped) ELSE NULL END, " + vbCrLf
         xSql = xSql + "   @SeqRegIte = CASE WHEN MAX(SeqRegIte) = MIN(SeqRegIte) THEN MAX(SeqRegIte) ELSE NULL END, " + vbCrLf
         xSql = xSql + "   @CodPedRet = CASE WHEN MAX(CodPed) = MIN(CodPed) THEN MAX(CodPed) ELSE NULL END, " + vbCrLf
         xSql = xSql + "   @CodPrd = CASE WHEN MAX(CodPrd) = MIN(CodPrd) THEN MAX(CodPrd) ELSE NULL END, " + vbCrLf
         xSql = xSql + "   @CodVar = CASE WHEN MAX(CodVar) = MIN(CodVar) THEN MAX(CodVar) ELSE NULL END, " + vbCrLf
         xSql = xSql + "   @CodInt = CASE WHEN MAX(CodInt) = MIN(CodInt) THEN MAX(CodInt) ELSE NULL END " + vbCrLf
         xSql = xSql + "FROM " + vbCrLf
         xSql = xSql + "   #TmpFindItemCompra " + vbCrLf
         xSql = xSql + "WHERE " + vbCrLf
         xSql = xSql + "   Rotina = @Rotina " + vbCrLf
         xSql = xSql + vbCrLf
         ' @FlaAchou is set to 0 for any count and then raised to 1, 2, 3 or 4 only for a single
         ' candidate, by the hundreds of its rank: below 100, 100 to 199, 200 to 299 and 300 to
         ' 399. A single candidate of rank 9999 keeps 0. GOTO FIM then skips the three search
         ' blocks, which would otherwise run again by falling through.
         xSql = xSql + "IF @Qtde > 0 OR @Rotina = 9999 SELECT @FlaAchou = 0" + vbCrLf
         xSql = xSql + "IF @Qtde = 0 SELECT @FlaAchou = 0" + vbCrLf
         xSql = xSql + "IF @Qtde = 1 AND @Rotina < 100 SELECT @FlaAchou = 1" + vbCrLf
         xSql = xSql + "IF @Qtde = 1 AND @Rotina >= 100 AND @Rotina < 200 SELECT @FlaAchou = 2" + vbCrLf
         xSql = xSql + "IF @Qtde = 1 AND @Rotina >= 200 AND @Rotina < 300 SELECT @FlaAchou = 3" + vbCrLf
         xSql = xSql + "IF @Qtde = 1 AND @Rotina >= 300 AND @Rotina < 400 SELECT @FlaAchou = 4" + vbCrLf
         xSql = xSql + "GOTO FIM" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "/************************************************/" + vbCrLf
         xSql = xSql + "/* TEM CÓDIGO DE PEDIDO DE COMPRA               */" + vbCrLf
         xSql = xSql + "/************************************************/" + vbCrLf
         ' Seek001 ranks every COMP item of the order whose CodDoc is @CodPed, in the given
         ' company and store, and skips items already recorded in TmpItemNotaCpa. The CASE takes
         ' the first rule that holds. Ranks 1 to 5 need the open balance Qtde - QtdeAte to equal
         ' the note quantity, 6 to 10 need a balance from @Qtde up to 10% above it, and 11 to 16
         ' accept any larger balance. Ranks 201 to 205 look only at the ordered Qtde within that
         ' 10% band, and anything else gets 9999.
         xSql = xSql + "Seek001:" + vbCrLf
         xSql = xSql + "INSERT INTO #TmpFindItemCompra" + vbCrLf
         xSql = xSql + "    ( Rotina, SeqRegIte, SeqRegped, CodPed, CodPrd, CodVar, CodInt)" + vbCrLf
         xSql = xSql + "SELECT " + vbCrLf
         xSql = xSql + "    CASE " + vbCrLf
         xSql = xSql + "       /* Região de certeza pois o saldo bate com a qtde da NFe */ " + vbCrLf
         ' Within each group the rules run from strongest to weakest: same product and variant,
         ' same product, and the reference rule at the exact price, then product and variant, and
         ' product alone, within 5% of the price. Example: note quantity 10 at 5.00 and an item of
         ' the same product and variant priced 5.10 with balance 10.5 fail ranks 1 to 8 and get
         ' rank 9. When @CodPrd is NULL, only the reference rules can hold.
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "             A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte = @Qtde THEN 1 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "             A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte = @Qtde THEN 2  " + vbCrLf
         xSql = xSql + "       WHEN ( B.CodRef = @CodRef OR B.CodInt = @CodRef OR (PATINDEX('%' + rtrim(B.CodInt) + '%', @CodRef) > 0 and datalength(rtrim(B.CodInt)) >= 4 and datalength(rtrim(@CodRef)) >= 12) ) AND " + vbCrLf
         xSql = xSql + "             A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte = @Qtde THEN 3 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "             A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte = @Qtde THEN 4  " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "             A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte = @Qtde THEN 5 " + vbCrLf
         xSql = xSql + "       " + vbCrLf
         xSql = xSql + "       /* Região de quase certeza pois o saldo bate com a qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 6 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 7 " + vbCrLf
         xSql = xSql + "       WHEN ( B.CodRef = @CodRef OR B.CodInt = @CodRef OR (PATINDEX('%' + rtrim(B.CodInt) + '%', @CodRef) > 0 and datalength(rtrim(B.CodInt)) >= 4 and datalength(rtrim(@CodRef)) >= 12) ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 8 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 9 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 10 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       /* Região de quase certeza pois o saldo é maior que qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte > @Qtde THEN 11 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte > @Qtde THEN 12 " + vbCrLf
         xSql = xSql + "       WHEN ( B.CodRef = @CodRef OR B.CodInt = @CodRef OR (PATINDEX('%' + rtrim(B.CodInt) + '%', @CodRef) > 0 and datalength(rtrim(B.CodInt)) >= 4 and datalength(rtrim(@CodRef)) >= 12) ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte > @Qtde THEN 14  " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte > @Qtde THEN 15 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte > @Qtde THEN 16 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       /* Região de iccerteza pois a quantidade bate com a qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 201 " + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 202" + vbCrLf
         xSql = xSql + "       WHEN ( B.CodRef = @CodRef OR B.CodInt = @CodRef OR (PATINDEX('%' + rtrim(B.CodInt) + '%', @CodRef) > 0 and datalength(rtrim(B.CodInt)) >= 4 and datalength(rtrim(@CodRef)) >= 12) ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit = @VlrUnit AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 203" + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd AND A.CodVar = @CodVar ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 204" + vbCrLf
         xSql = xSql + "       WHEN ( A.CodMat = @CodPrd ) AND " + vbCrLf
         xSql = xSql + "              A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 205 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       ELSE 9999" + vbCrLf
         xSql = xSql + "    END," + vbCrLf
         xSql = xSql + "    A.SeqReg, " + vbCrLf
         xSql = xSql + "    C.SeqReg, " + vbCrLf
         xSql = xSql + "    C.CodDoc, " + vbCrLf
         xSql = xSql + "    A.CodMat, " + vbCrLf
         xSql = xSql + "    A.CodVar, " + vbCrLf
         xSql = xSql + "    B.CodInt" + vbCrLf
         xSql = xSql + "FROM " + vbCrLf
         xSql = xSql + "    StMovItemPed A " + vbCrLf
         xSql = xSql + "    left join StCadpro B on B.CodPrd = A.CodMat " + vbCrLf
         xSql = xSql + "    left join StMovPedCompra C on C.SeqEmp = A.SeqEmp and C.CodLoj = A.CodLoj and C.CodMov = A.CodMov " + vbCrLf
         xSql = xSql + "    left join StTabQtde D on D.CodPrd = A.CodMat and D.CodVar = A.CodVar " + vbCrLf
         xSql = xSql + " WHERE " + vbCrLf
         xSql = xSql + "    A.SeqEmp = @SeqEmp and " + vbCrLf
         xSql = xSql + "    A.CodLoj = @CodLoj and " + vbCrLf
         xSql = xSql + "    C.CodDoc = @CodPed and " + vbCrLf
         xSql = xSql + "    A.TipMov = 'COMP' and " + vbCrLf
         ' @@SPID is the current connection's number, so entries that other connections put in
         ' TmpItemNotaCpa do not hide items here.
         xSql = xSql + "    NOT EXISTS (SELECT * FROM TmpItemNotaCpa Y WHERE Y.SessionID = @@SPID AND Y.SeqRegIte = A.SeqReg) " + vbCrLf
         xSql = xSql + "GOTO RetSeek001" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "/********************************************/" + vbCrLf
         xSql = xSql + "/* SEM PEDIDO COM CÓDIGO DO PRODUTO         */" + vbCrLf
         xSql = xSql + "/********************************************/" + vbCrLf
         ' Seek002 searches COMP items of the known product @CodPrd in orders of supplier @CodFor,
         ' or of any supplier when @CodFor is 0, whose DtaEnt lies between @DtaIni and @DtaFim
         ' inclusive. Ranks 101 to 112 follow the balance bands of Seek001 with variant and price
         ' or with price only, and 201 to 204 use the ordered quantity, so a single hit here
         ' reports FlaAchou 2 or 3, never 1.
         xSql = xSql + "Seek002:" + vbCrLf
         xSql = xSql + "INSERT INTO #TmpFindItemCompra" + vbCrLf
         xSql = xSql + "    ( Rotina, SeqRegIte, SeqRegped, CodPed, CodPrd, CodVar, CodInt)" + vbCrLf
         xSql = xSql + "SELECT " + vbCrLf
         xSql = xSql + "    CASE " + vbCrLf
         xSql = xSql + "       /* Região de certeza pois o saldo bate com a qtde da NFe */ " + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte = @Qtde THEN 101 " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte = @Qtde THEN 102 " + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte = @Qtde THEN 103  " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte = @Qtde THEN 104  " + vbCrLf
         xSql = xSql + "       " + vbCrLf
         xSql = xSql + "       /* Região de quase certeza pois o saldo bate com a qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 105 " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 106 " + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 107 " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 108 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       /* Região de quase certeza pois o saldo é maior que qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte > @Qtde THEN 109" + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte > @Qtde THEN 110" + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte > @Qtde THEN 111 " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte > @Qtde THEN 112" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       /* Região de iccerteza pois a quantidade bate com a qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit = @VlrUnit AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 201 " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 202 " + vbCrLf
         xSql = xSql + "       WHEN A.CodVar = @CodVar AND " + vbCrLf
         xSql = xSql + "            A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 203" + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 204" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       ELSE 9999" + vbCrLf
         xSql = xSql + "    END ," + vbCrLf
         xSql = xSql + "    A.SeqReg, " + vbCrLf
         xSql = xSql + "    C.SeqReg, " + vbCrLf
         xSql = xSql + "    C.CodDoc, " + vbCrLf
         xSql = xSql + "    A.CodMat, " + vbCrLf
         xSql = xSql + "    A.CodVar, " + vbCrLf
         xSql = xSql + "    B.CodInt" + vbCrLf
         xSql = xSql + "FROM " + vbCrLf
         xSql = xSql + "    StMovItemPed A " + vbCrLf
         xSql = xSql + "    left join StCadpro B on B.CodPrd = A.CodMat " + vbCrLf
         xSql = xSql + "    left join StMovPedCompra C on C.SeqEmp = A.SeqEmp and C.CodLoj = A.CodLoj and C.CodMov = A.CodMov " + vbCrLf
         xSql = xSql + "    left join StTabQtde D on D.CodPrd = A.CodMat and D.CodVar = A.CodVar " + vbCrLf
         xSql = xSql + " WHERE " + vbCrLf
         xSql = xSql + "    A.SeqEmp = @SeqEmp and " + vbCrLf
         xSql = xSql + "    A.CodLoj = @CodLoj and " + vbCrLf
         xSql = xSql + "    A.TipMov = 'COMP' and " + vbCrLf
         xSql = xSql + "    (C.SeqFor = @CodFor OR @CodFor = 0) and " + vbCrLf
         xSql = xSql + "    C.DtaEnt >= @DtaIni and " + vbCrLf
         xSql = xSql + "    C.DtaEnt <= @DtaFim and " + vbCrLf
         xSql = xSql + "    A.CodMat = @CodPrd and " + vbCrLf
         xSql = xSql + "    NOT EXISTS (SELECT * FROM TmpItemNotaCpa Y WHERE Y.SessionID = @@SPID AND Y.SeqRegIte = A.SeqReg) " + vbCrLf
         xSql = xSql + "GOTO RetSeek002 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "/********************************************/" + vbCrLf
         xSql = xSql + "/* SEM PEDIDO SEM CÓDIGO DO PRODUTO         */" + vbCrLf
         xSql = xSql + "/********************************************/" + vbCrLf
         ' Seek003 runs when no product could be mapped. It picks items by the reference rule
         ' within the same supplier and date window and ranks them by price and balance only, 101
         ' to 106 and 201 to 202, since there is no product or variant to compare.
         xSql = xSql + "Seek003:" + vbCrLf
         xSql = xSql + "INSERT INTO #TmpFindItemCompra" + vbCrLf
         xSql = xSql + "    ( Rotina, SeqRegIte, SeqRegped, CodPed, CodPrd, CodVar, CodInt)" + vbCrLf
         xSql = xSql + "SELECT " + vbCrLf
         xSql = xSql + "    CASE " + vbCrLf
         xSql = xSql + "       /* Região de certeza pois o saldo bate com a qtde da NFe */ " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte = @Qtde THEN 101 " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte = @Qtde THEN 102  " + vbCrLf
         xSql = xSql + "       " + vbCrLf
         xSql = xSql + "       /* Região de quase certeza pois o saldo bate com a qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 103  " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte >= @Qtde AND A.Qtde - A.QtdeAte <= @Qtde * 1.1 THEN 104 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       /* Região de quase certeza pois o saldo é maior que qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde - A.QtdeAte > @Qtde THEN 105" + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde - A.QtdeAte > @Qtde THEN 106 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       /* Região de iccerteza pois a quantidade bate com a qtde da NFe com margem de 10% */ " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit = @VlrUnit AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 201 " + vbCrLf
         xSql = xSql + "       WHEN A.VlrUnit >= @VlrUnit * 0.95 AND A.VlrUnit <= @VlrUnit * 1.05 AND A.Qtde >= @Qtde AND A.Qtde <= @Qtde * 1.1 THEN 202" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "       ELSE 9999" + vbCrLf
         xSql = xSql + "    END," + vbCrLf
         xSql = xSql + "    A.SeqReg, " + vbCrLf
         xSql = xSql + "    C.SeqReg, " + vbCrLf
         xSql = xSql + "    C.CodDoc, " + vbCrLf
         xSql = xSql + "    A.CodMat, " + vbCrLf
         xSql = xSql + "    A.CodVar, " + vbCrLf
         xSql = xSql + "    B.CodInt" + vbCrLf
         xSql = xSql + "FROM " + vbCrLf
         xSql = xSql + "    StMovItemPed A " + vbCrLf
         xSql = xSql + "    left join StCadpro B on B.CodPrd = A.CodMat " + vbCrLf
         xSql = xSql + "    left join StMovPedCompra C on C.SeqEmp = A.SeqEmp and C.CodLoj = A.CodLoj and C.CodMov = A.CodMov " + vbCrLf
         xSql = xSql + "    left join StTabQtde D on D.CodPrd = A.CodMat and D.CodVar = A.CodVar " + vbCrLf
         xSql = xSql + " WHERE " + vbCrLf
         xSql = xSql + "    A.SeqEmp = @SeqEmp and " + vbCrLf
         xSql = xSql + "    A.CodLoj = @CodLoj and " + vbCrLf
         xSql = xSql + "    A.TipMov = 'COMP' and " + vbCrLf
         xSql = xSql + "    (C.SeqFor = @CodFor OR @CodFor = 0) and " + vbCrLf
         xSql = xSql + "    C.DtaEnt >= @DtaIni and " + vbCrLf
         xSql = xSql + "    C.DtaEnt <= @DtaFim and " + vbCrLf
         xSql = xSql + "    ( B.CodRef = @CodRef OR B.CodInt = @CodRef OR (PATINDEX('%' + rtrim(B.CodInt) + '%', @CodRef) > 0 and datalength(rtrim(B.CodInt)) >= 4 and datalength(rtrim(@CodRef)) >= 12) ) and " + vbCrLf
         xSql = xSql + "    NOT EXISTS (SELECT * FROM TmpItemNotaCpa Y WHERE Y.SessionID = @@SPID AND Y.SeqRegIte = A.SeqReg) " + vbCrLf
         xSql = xSql + "GOTO RetSeek003 " + vbCrLf
         xSql = xSql + vbCrLf
         ' The result is always a single row. When nothing matched, FlaAchou is 0, Rotina is NULL,
         ' Qtde is 0 and the codes are NULL.
         xSql = xSql + "FIM:" + vbCrLf
         xSql = xSql + "SELECT " + vbCrLf
         xSql = xSql + "   @FlaAchou AS FlaAchou," + vbCrLf
         xSql = xSql + "   @Rotina AS Rotina, " + vbCrLf
         xSql = xSql + "   @Qtde AS Qtde, " + vbCrLf
         xSql = xSql + "   @SeqRegped AS SeqRegped, " + vbCrLf
         xSql = xSql + "   @SeqRegIte AS SeqRegIte, " + vbCrLf
         xSql = xSql + "   @CodPedRet AS CodPed, " + vbCrLf
         xSql = xSql + "   @CodPrd AS CodPrd, " + vbCrLf
         xSql = xSql + "   @CodVar AS CodVar, " + vbCrLf
         xSql = xSql + "   @CodInt AS CodInt " + vbCrLf

         Call ExecutaSQL(xSql)


         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100788"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         ' Step 100788 first runs mSubAtualizaViewSPEDFISCAL and then adds unit, product, supplier
         ' and company columns in one batch.
         Call mSubAtualizaViewSPEDFISCAL()

         xsql = ""
         xsql = xsql + gFunSQLCriaCampo("SysUnidade", "FAT_CONV", "MONEY NULL")
         xsql = xsql + gFunSQLCriaCampo("StCadPro", "TIPO_ITEM", "char(2) NULL")
         xsql = xsql + gFunSQLCriaCampo("StFornec", "CodPais", "char(10) NULL")
         xsql = xsql + gFunSQLCriaCampo("StFornec", "SUFRAMA", "varchar(20) NULL")
         xsql = xsql + gFunSQLCriaCampo("SysEmpresa", "IM", "varchar(20) NULL")
         xsql = xsql + gFunSQLCriaCampo("SysEmpresa", "IND_PERFIL", "char(1) NULL")
         xsql = xsql + gFunSQLCriaCampo("SysEmpresa", "IND_ATIV", "char(1) NULL")
         xsql = xsql + gFunSQLCriaCampo("SysEmpresa", "IND_ATIV_PIS_COFINS", "char(1) NULL")
         xsql = xsql + gFunSQLCriaCampo("SysEmpresa", "IND_NAT_PJ", "char(2) NULL")
         Call ExecutaSQL(xsql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100789"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         ' Step 100789 only runs mSubAtualizaViewCtb02 before its version update.
         Call mSubAtualizaViewCtb02()

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100793"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         xSql = ""
         ' Step 100793 adds FinOprRecCobr.VlrDevol and then replaces both FinOprRecCobr triggers;
         ' the update trigger posts that value under its own movement type, 'CBDV'.
         xSql = xSql + gFunSQLCriaCampo("FinOprRecCobr", "VlrDevol", "money NULL")
         xSql = xSql + gFunSQLCriaCampo("StCadPro", "FlaDefeito", "smallint NULL")
         xSql = xSql + gFunSQLCriaCampo("LogOperacao", "ProgNam", "varchar(40) NULL")
         xSql = xSql + gFunSQLCriaCampo("LogOperacao", "ProgVer", "varchar(10) NULL")
         Call ExecutaSQL(xSql)

         xSql = "DROP TRIGGER FinOprRecCobrUpd "
         Call ExecutaSQL(xSql)

         'Trigger Update
         xSql = ""
         ' After an insert or update of FinOprRecCobr, the trigger keeps the SysMovItem postings
         ' for the row's CodMov in line with its state through GravaMovItem. The three states are
         ' advance (FlaTipo 1), open collection without a deposit date, and deposited. Each path
         ' writes its own types and deletes the types of the other paths. The values come from
         ' Inserted joined to FinOprRecibo, stCliente and SysContas.
         xSql = xSql + "CREATE TRIGGER FinOprRecCobrUpd ON dbo.FinOprRecCobr " + vbCrLf
         xSql = xSql + "FOR INSERT, UPDATE " + vbCrLf
         xSql = xSql + "AS " + vbCrLf
         xSql = xSql + "DECLARE  " + vbCrLf
         xSql = xSql + "   @SeqEmp        integer,  " + vbCrLf
         xSql = xSql + "   @CodMov        integer, " + vbCrLf
         xSql = xSql + "   @CodCli        integer, " + vbCrLf
         xSql = xSql + "   @Valor         money, " + vbCrLf
         xSql = xSql + "   @VlrTaxa       money,   " + vbCrLf
         xSql = xSql + "   @VlrMora       money,    " + vbCrLf
         xSql = xSql + "   @VlrMulta      money,    " + vbCrLf
         xSql = xSql + "   @VlrDesc       money,    " + vbCrLf
         xSql = xSql + "   @VlrDevol      money,    " + vbCrLf
         xSql = xSql + "   @Descricao     varchar(255), " + vbCrLf
         xSql = xSql + "   @DtaDep        datetime, " + vbCrLf
         xSql = xSql + "   @Data          datetime, " + vbCrLf
         xSql = xSql + "   @DataAdi       datetime, " + vbCrLf
         xSql = xSql + "   @FlaAdt        integer, " + vbCrLf
         xSql = xSql + "   @CodSeuNum     char(20),   " + vbCrLf
         xSql = xSql + "   @TipDocDep     char(4)," + vbCrLf
         xSql = xSql + "   @CodDocDep     char(10)," + vbCrLf
         xSql = xSql + "   @SeqEmpDep     integer," + vbCrLf
         xSql = xSql + "   @TipCtaDep     char(2)," + vbCrLf
         xSql = xSql + "   @CodGrpDep     char(2)," + vbCrLf
         xSql = xSql + "   @CodCtaDep     integer," + vbCrLf
         xSql = xSql + "   @TipCtaCR      char(2)," + vbCrLf
         xSql = xSql + "   @CodCtaCR      integer," + vbCrLf
         xSql = xSql + "   " + vbCrLf
         xSql = xSql + "   @SeqHisDB      integer," + vbCrLf
         xSql = xSql + "   @SeqHisCR      integer," + vbCrLf
         xSql = xSql + "   @SeqHisAdt     integer  " + vbCrLf
         xSql = xSql + "    " + vbCrLf
         xSql = xSql + "SELECT  " + vbCrLf
         xSql = xSql + "   @SeqEmp     = Inserted.SeqEmp, " + vbCrLf
         xSql = xSql + "   @CodMov     = Inserted.CodMov,  " + vbCrLf
         xSql = xSql + "   @CodSeuNum  = Inserted.SeuNum, " + vbCrLf
         xSql = xSql + "   @CodCli     = Inserted.CodCli, " + vbCrLf
         xSql = xSql + "   @SeqEmpDep  = SysContasDB.SeqEmp,  " + vbCrLf
         xSql = xSql + "   @TipCtaDep  = Inserted.TipCtaDep,  " + vbCrLf
         xSql = xSql + "   @CodGrpDep  = Inserted.CodGrpDep, " + vbCrLf
         xSql = xSql + "   @CodCtaDep  = Inserted.CodCtaDep, " + vbCrLf
         xSql = xSql + "   @TipDocDep  = Inserted.TipDocDep, " + vbCrLf
         xSql = xSql + "   @CodDocDep  = Inserted.CodDocDep, " + vbCrLf
         xSql = xSql + "   @Valor      = Inserted.Valor, " + vbCrLf
         ' The five adjustment values are COALESCEd to 0, so a NULL adjustment leads to its
         ' posting being deleted below rather than written.
         xSql = xSql + "   @VlrTaxa    = COALESCE(Inserted.VlrTaxa , 0) , " + vbCrLf
         xSql = xSql + "   @VlrMora    = COALESCE(Inserted.VlrMora , 0) , " + vbCrLf
         xSql = xSql + "   @VlrMulta   = COALESCE(Inserted.VlrMulta, 0),    " + vbCrLf
         xSql = xSql + "   @VlrDesc    = COALESCE(Inserted.VlrDesc, 0),    " + vbCrLf
         xSql = xSql + "   @VlrDevol   = COALESCE(Inserted.VlrDevol, 0),    " + vbCrLf
         xSql = xSql + "   @DtaDep     = Inserted.DtaDep, " + vbCrLf
         ' @DataAdi is the row's own Data and serves as the posting date for advances. @Data is
         ' the receipt's DtaPag from FinOprRecibo and serves as the date for open collections; a
         ' receipt that is not found leaves it NULL.
         xSql = xSql + "   @DataAdi    = Inserted.Data, " + vbCrLf
         xSql = xSql + "   @Data       = FinOprRecibo.DtaPag, " + vbCrLf
         xSql = xSql + "   @FlaAdt     = Inserted.FlaTipo, " + vbCrLf
         xSql = xSql + "/************* " + vbCrLf
         xSql = xSql + "@FlaAdt = 0 - Cobranca em carteira " + vbCrLf
         xSql = xSql + "@FlaAdt = 1 - Adiantamento " + vbCrLf
         xSql = xSql + "@FlaAdt = 2 - Cobranca em banco " + vbCrLf
         xSql = xSql + "*************/ " + vbCrLf
         xSql = xSql + "   @SeqHisDB   = SysContasDB.SeqHis, " + vbCrLf
         xSql = xSql + "   @TipCtaCR   = FinOprRecibo.TipDoc, " + vbCrLf
         xSql = xSql + "   @CodCtaCR   = FinOprRecibo.CodDoc, " + vbCrLf
         xSql = xSql + "   @SeqHisCR   = stCliente.SeqHis " + vbCrLf
         xSql = xSql + "FROM  " + vbCrLf
         xSql = xSql + "   Inserted " + vbCrLf
         xSql = xSql + "   LEFT JOIN FinOprRecibo  " + vbCrLf
         xSql = xSql + "      ON FinOprRecibo.SeqEmp = Inserted.SeqEmp AND " + vbCrLf
         xSql = xSql + "         FinOprRecibo.CodLoj = Inserted.CodLoj AND " + vbCrLf
         xSql = xSql + "         FinOprRecibo.CodRec = Inserted.CodRec  " + vbCrLf
         xSql = xSql + "   LEFT JOIN stCliente " + vbCrLf
         xSql = xSql + "      ON stCliente.SeqReg = Inserted.CodCli  " + vbCrLf
         xSql = xSql + "   LEFT JOIN SysContas SysContasDB " + vbCrLf
         xSql = xSql + "      ON SysContasDB.CodGrp = Inserted.CodGrpDep AND  " + vbCrLf
         xSql = xSql + "         SysContasDB.CodCta = Inserted.CodCtaDep  " + vbCrLf
         xSql = xSql + " " + vbCrLf
         ' No row in Inserted leaves @CodMov NULL, and the trigger does nothing. For an advance,
         ' the 'ADT' row of SysMovConfigura supplies SeqCtbCR as the debit history. If that row is
         ' missing it is inserted, and @SeqHisAdt stays NULL for this run. The ELSE belongs to the
         ' inner IF EXISTS, not to IF @FlaAdt = 1.
         xSql = xSql + "IF @CodMov IS NOT NULL  " + vbCrLf
         xSql = xSql + "   BEGIN  " + vbCrLf
         xSql = xSql + " IF @FlaAdt = 1  " + vbCrLf
         xSql = xSql + "    IF EXISTS (SELECT SeqHis FROM SysMovConfigura WHERE CodMov = 'ADT' )  " + vbCrLf
         xSql = xSql + "       SELECT @SeqHisAdt = SeqCtbCR FROM SysMovConfigura WHERE CodMov = 'ADT' " + vbCrLf
         xSql = xSql + "    ELSE    " + vbCrLf
         xSql = xSql + "       INSERT INTO SysMovConfigura (CodMov) VALUES ('ADT') " + vbCrLf
         xSql = xSql + "         " + vbCrLf
         xSql = xSql + " SELECT @Descricao = 'Fatura : ' + rtrim(@CodSeuNum) " + vbCrLf
         xSql = xSql + " IF @FlaAdt = 1  " + vbCrLf
         xSql = xSql + "    BEGIN " + vbCrLf
         ' The advance is posted as 'COBP' with both sides on the client account (type 'RS', group
         ' '09', code @CodCli), so only the history numbers differ. The collection types of the
         ' other two paths are then removed for this CodMov.
         xSql = xSql + "    EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "    /*Parametros */ " + vbCrLf
         xSql = xSql + "        @TipMov = 'COBP', " + vbCrLf
         xSql = xSql + "        @CodMov = @CodMov, " + vbCrLf
         xSql = xSql + "        @TipDoc = 'FC', " + vbCrLf
         xSql = xSql + "        @CodDoc = @CodSeuNum, " + vbCrLf
         xSql = xSql + "        @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "        @DtaOpr = @DataAdi, " + vbCrLf
         xSql = xSql + "        @CodMoe = 'R', " + vbCrLf
         xSql = xSql + "        @ValorMoe = @Valor, " + vbCrLf
         xSql = xSql + "        @CodEmpCR = @SeqEmp, " + vbCrLf
         xSql = xSql + "        @TipCtaCR = 'RS', " + vbCrLf
         xSql = xSql + "        @CodGrpCR = '09', " + vbCrLf
         xSql = xSql + "        @CodCtaCR = @CodCli, " + vbCrLf
         xSql = xSql + "        @SeqHisCR = @SeqHisCR, " + vbCrLf
         xSql = xSql + "        @CodEmpDB = @SeqEmp, " + vbCrLf
         xSql = xSql + "        @TipCtaDB = 'RS', " + vbCrLf
         xSql = xSql + "        @CodGrpDB = '09', " + vbCrLf
         xSql = xSql + "        @CodCtaDB = @CodCli, " + vbCrLf
         xSql = xSql + "        @SeqHisDB = @SeqHisAdt " + vbCrLf
         xSql = xSql + "    DELETE SysMovItem WHERE TipMov = 'COBR' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "    DELETE SysMovItem WHERE TipMov = 'CODP' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "    DELETE SysMovItem WHERE TipMov = 'COBM' AND CodMov = @CodMov       " + vbCrLf
         xSql = xSql + "    DELETE SysMovItem WHERE TipMov = 'COBD' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "    DELETE SysMovItem WHERE TipMov = 'CBDV' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "    DELETE SysMovItem WHERE TipMov = 'COBJ' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "    DELETE SysMovItem WHERE TipMov = 'CBTX' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "    END " + vbCrLf
         xSql = xSql + " ELSE " + vbCrLf
         ' Without a deposit date, the collection is posted as 'COBR'. The credit goes to the
         ' receipt's account, type 'OP' with the group taken from FinOprRecibo.TipDoc, and the
         ' debit goes to the client under type 'CR', group '09'. The delete trigger below refuses
         ' a delete when the 'COBR' debit type it finds is anything other than 'CR'.
         xSql = xSql + "    IF @DtaDep IS NULL " + vbCrLf
         xSql = xSql + "       BEGIN " + vbCrLf
         xSql = xSql + "       EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "       /*Parametros */ " + vbCrLf
         xSql = xSql + "           @TipMov    = 'COBR', " + vbCrLf
         xSql = xSql + "           @CodMov    = @CodMov, " + vbCrLf
         xSql = xSql + "           @TipDoc    = 'CB', " + vbCrLf
         xSql = xSql + "           @CodDoc    = @CodSeuNum, " + vbCrLf
         xSql = xSql + "           @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "           @DtaOpr    = @Data, " + vbCrLf
         xSql = xSql + "           @CodMoe    = 'R', " + vbCrLf
         xSql = xSql + "           @ValorMoe  = @Valor, " + vbCrLf
         xSql = xSql + "           /* CONTA CREDITO  */ " + vbCrLf
         xSql = xSql + "           @CodEmpCR  = @SeqEmp, " + vbCrLf
         xSql = xSql + "           @TipCtaCR  = 'OP', " + vbCrLf
         xSql = xSql + "           @CodGrpCR  = @TipCtaCR, " + vbCrLf
         xSql = xSql + "           @CodCtaCR  = @CodCtaCR, " + vbCrLf
         xSql = xSql + "           /* CONTA DEBITO   */ " + vbCrLf
         xSql = xSql + "           @CodEmpDB  = @SeqEmp, " + vbCrLf
         xSql = xSql + "           @TipCtaDB  = 'CR', " + vbCrLf
         xSql = xSql + "           @CodGrpDB  = '09', " + vbCrLf
         xSql = xSql + "           @CodCtaDB  = @CodCli " + vbCrLf
         xSql = xSql + "     " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'CODP' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'COBP' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'COBM' AND CodMov = @CodMov       " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'COBD' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'CBDV' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'COBJ' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'CBTX' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       END " + vbCrLf
         xSql = xSql + "    ELSE " + vbCrLf
         ' Once the collection is deposited, the main amount is posted as 'CODP' on the deposit
         ' date against the deposit account. Discount, return, mora, fine and bank fee are then
         ' each posted under their own type when non-zero and deleted when zero. Mora ('COBJ') and
         ' fine ('COBM') swap the sides, with the cash account on the credit side. Example:
         ' VlrDesc 0 and VlrMora 3 write 'CODP' and 'COBJ' and delete 'COBD'.
         xSql = xSql + "       BEGIN " + vbCrLf
         xSql = xSql + "       EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "       /*Parametros */ " + vbCrLf
         xSql = xSql + "           @TipMov    = 'CODP', " + vbCrLf
         xSql = xSql + "           @CodMov    = @CodMov, " + vbCrLf
         xSql = xSql + "           @TipDoc    = 'CB', " + vbCrLf
         xSql = xSql + "           @CodDoc    = @CodSeuNum, " + vbCrLf
         xSql = xSql + "           @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "           @DtaEfet   = @DtaDep, " + vbCrLf
         xSql = xSql + "           @DtaOpr    = @DtaDep, " + vbCrLf
         xSql = xSql + "           @CodMoe    = 'R', " + vbCrLf
         xSql = xSql + "           @ValorMoe  = @Valor, " + vbCrLf
         xSql = xSql + "           /* CONTA CREDITO  */ " + vbCrLf
         xSql = xSql + "           @CodEmpCR  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "           @TipCtaCR  = 'OP', " + vbCrLf
         xSql = xSql + "           @CodGrpCR  = @TipCtaCR, " + vbCrLf
         xSql = xSql + "           @CodCtaCR  = @CodCtaCR, " + vbCrLf
         xSql = xSql + "           /* CONTA DEBITO   */ " + vbCrLf
         xSql = xSql + "           @TipDocDB  = @TipDocDep, " + vbCrLf
         xSql = xSql + "           @CodDocDB  = @CodDocDep, " + vbCrLf
         xSql = xSql + "           @CodEmpDB  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "           @TipCtaDB  = 'CX', " + vbCrLf
         xSql = xSql + "           @CodGrpDB  = @CodGrpDep, " + vbCrLf
         xSql = xSql + "           @CodCtaDB  = @CodCtaDep, " + vbCrLf
         xSql = xSql + "           @SeqHisDB  = @SeqHisDB " + vbCrLf
         ' @Descricao is reassigned before each optional posting, so each type carries its own
         ' label followed by the trimmed @CodSeuNum.
         xSql = xSql + "       SELECT @Descricao = 'DESCONTO SOBRE FATURA : ' + rtrim(@CodSeuNum) " + vbCrLf
         xSql = xSql + "        " + vbCrLf
         xSql = xSql + "       IF @VlrDesc <> 0   " + vbCrLf
         xSql = xSql + "          EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "          /*Parametros */ " + vbCrLf
         xSql = xSql + "              @TipMov    = 'COBD', " + vbCrLf
         xSql = xSql + "              @CodMov    = @CodMov, " + vbCrLf
         xSql = xSql + "              @TipDoc    = 'CB', " + vbCrLf
         xSql = xSql + "              @CodDoc    = @CodSeuNum, " + vbCrLf
         xSql = xSql + "              @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "              @DtaEfet   = @DtaDep, " + vbCrLf
         xSql = xSql + "              @DtaOpr    = @DtaDep, " + vbCrLf
         xSql = xSql + "              @CodMoe    = 'R', " + vbCrLf
         xSql = xSql + "              @ValorMoe  = @VlrDesc, " + vbCrLf
         xSql = xSql + "              /* CONTA CREDITO  */ " + vbCrLf
         xSql = xSql + "              @CodEmpCR  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaCR  = 'OP', " + vbCrLf
         xSql = xSql + "              @CodGrpCR  = @TipCtaCR, " + vbCrLf
         xSql = xSql + "              @CodCtaCR  = @CodCtaCR, " + vbCrLf
         xSql = xSql + "                 /* CONTA DEBITO   */ " + vbCrLf
         xSql = xSql + "              @TipDocDB  = @TipDocDep, " + vbCrLf
         xSql = xSql + "              @CodDocDB  = @CodDocDep, " + vbCrLf
         xSql = xSql + "              @CodEmpDB  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaDB  = 'CX', " + vbCrLf
         xSql = xSql + "              @CodGrpDB  = @CodGrpDep, " + vbCrLf
         xSql = xSql + "              @CodCtaDB  = @CodCtaDep " + vbCrLf
         xSql = xSql + "       ELSE       " + vbCrLf
         xSql = xSql + "          DELETE SysMovItem WHERE TipMov = 'COBD' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "        " + vbCrLf
         xSql = xSql + "       SELECT @Descricao = 'DEVOLUÇÃO SOBRE FATURA : ' + rtrim(@CodSeuNum) " + vbCrLf
         xSql = xSql + "       IF @VlrDevol <> 0   " + vbCrLf
         xSql = xSql + "          EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "          /*Parametros */ " + vbCrLf
         xSql = xSql + "              @TipMov    = 'CBDV', " + vbCrLf
         xSql = xSql + "              @CodMov    = @CodMov, " + vbCrLf
         xSql = xSql + "              @TipDoc    = 'CB', " + vbCrLf
         xSql = xSql + "              @CodDoc    = @CodSeuNum, " + vbCrLf
         xSql = xSql + "              @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "              @DtaEfet   = @DtaDep, " + vbCrLf
         xSql = xSql + "              @DtaOpr    = @DtaDep, " + vbCrLf
         xSql = xSql + "              @CodMoe    = 'R', " + vbCrLf
         xSql = xSql + "              @ValorMoe  = @VlrDevol, " + vbCrLf
         xSql = xSql + "              /* CONTA CREDITO  */ " + vbCrLf
         xSql = xSql + "              @CodEmpCR  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaCR  = 'OP', " + vbCrLf
         xSql = xSql + "              @CodGrpCR  = @TipCtaCR, " + vbCrLf
         xSql = xSql + "              @CodCtaCR  = @CodCtaCR, " + vbCrLf
         xSql = xSql + "                 /* CONTA DEBITO   */ " + vbCrLf
         xSql = xSql + "              @TipDocDB  = @TipDocDep, " + vbCrLf
         xSql = xSql + "              @CodDocDB  = @CodDocDep, " + vbCrLf
         xSql = xSql + "              @CodEmpDB  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaDB  = 'CX', " + vbCrLf
         xSql = xSql + "              @CodGrpDB  = @CodGrpDep, " + vbCrLf
         xSql = xSql + "              @CodCtaDB  = @CodCtaDep " + vbCrLf
         xSql = xSql + "       ELSE       " + vbCrLf
         xSql = xSql + "          DELETE SysMovItem WHERE TipMov = 'CBDV' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "        " + vbCrLf
         xSql = xSql + "       SELECT @Descricao = 'MORA SOBRE FATURA : ' + rtrim(@CodSeuNum) " + vbCrLf
         xSql = xSql + "       IF @VlrMora <> 0   " + vbCrLf
         xSql = xSql + "          EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "          /*Parametros */ " + vbCrLf
         xSql = xSql + "              @TipMov    = 'COBJ', " + vbCrLf
         xSql = xSql + "              @CodMov    = @CodMov, " + vbCrLf
         xSql = xSql + "              @TipDoc    = 'CB', " + vbCrLf
         xSql = xSql + "              @CodDoc    = @CodSeuNum, " + vbCrLf
         xSql = xSql + "              @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "              @DtaEfet   = @DtaDep, " + vbCrLf
         xSql = xSql + "              @DtaOpr    = @DtaDep, " + vbCrLf
         xSql = xSql + "              @CodMoe    = 'R', " + vbCrLf
         xSql = xSql + "              @ValorMoe  = @VlrMora, " + vbCrLf
         xSql = xSql + "              /* CONTA CREDITO  */ " + vbCrLf
         xSql = xSql + "              @TipDocCR  = @TipDocDep, " + vbCrLf
         xSql = xSql + "              @CodDocCR  = @CodDocDep, " + vbCrLf
         xSql = xSql + "              @CodEmpCR  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaCR  = 'CX', " + vbCrLf
         xSql = xSql + "              @CodGrpCR  = @CodGrpDep, " + vbCrLf
         xSql = xSql + "              @CodCtaCR  = @CodCtaDep, " + vbCrLf
         xSql = xSql + "              /* CONTA DEBITO   */ " + vbCrLf
         xSql = xSql + "              @CodEmpDB  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaDB  = 'OP', " + vbCrLf
         xSql = xSql + "              @CodGrpDB  = @TipCtaCR, " + vbCrLf
         xSql = xSql + "              @CodCtaDB  = @CodCtaCR " + vbCrLf
         xSql = xSql + "       ELSE       " + vbCrLf
         xSql = xSql + "          DELETE SysMovItem WHERE TipMov = 'COBJ' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       SELECT @Descricao = 'MULTA SOBRE FATURA : ' + rtrim(@CodSeuNum) " + vbCrLf
         xSql = xSql + "       IF @VlrMulta <> 0   " + vbCrLf
         xSql = xSql + "          EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "          /*Parametros */ " + vbCrLf
         xSql = xSql + "              @TipMov    = 'COBM', " + vbCrLf
         xSql = xSql + "              @CodMov    = @CodMov, " + vbCrLf
         xSql = xSql + "              @TipDoc    = 'CB', " + vbCrLf
         xSql = xSql + "              @CodDoc    = @CodSeuNum, " + vbCrLf
         xSql = xSql + "              @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "              @DtaEfet   = @DtaDep, " + vbCrLf
         xSql = xSql + "              @DtaOpr    = @DtaDep, " + vbCrLf
         xSql = xSql + "              @CodMoe    = 'R', " + vbCrLf
         xSql = xSql + "              @ValorMoe  = @VlrMulta, " + vbCrLf
         xSql = xSql + "              /* CONTA CREDITO  */ " + vbCrLf
         xSql = xSql + "              @TipDocCR  = @TipDocDep, " + vbCrLf
         xSql = xSql + "              @CodDocCR  = @CodDocDep, " + vbCrLf
         xSql = xSql + "              @CodEmpCR  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaCR  = 'CX', " + vbCrLf
         xSql = xSql + "              @CodGrpCR  = @CodGrpDep, " + vbCrLf
         xSql = xSql + "              @CodCtaCR  = @CodCtaDep, " + vbCrLf
         xSql = xSql + "              /* CONTA DEBITO   */ " + vbCrLf
         xSql = xSql + "              @CodEmpDB  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaDB  = 'OP', " + vbCrLf
         xSql = xSql + "              @CodGrpDB  = @TipCtaCR, " + vbCrLf
         xSql = xSql + "              @CodCtaDB  = @CodCtaCR " + vbCrLf
         xSql = xSql + "       ELSE       " + vbCrLf
         xSql = xSql + "          DELETE SysMovItem WHERE TipMov = 'COBM' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + " " + vbCrLf
         xSql = xSql + "       SELECT @Descricao = 'TAXA BANCARIA SOBRE FATURA : ' + rtrim(@CodSeuNum) " + vbCrLf
         xSql = xSql + "       IF @VlrTaxa <> 0   " + vbCrLf
         xSql = xSql + "          EXECUTE GravaMovItem  " + vbCrLf
         xSql = xSql + "          /*Parametros */ " + vbCrLf
         xSql = xSql + "              @TipMov    = 'CBTX', " + vbCrLf
         xSql = xSql + "              @CodMov    = @CodMov, " + vbCrLf
         xSql = xSql + "              @TipDoc    = 'CB', " + vbCrLf
         xSql = xSql + "              @CodDoc    = @CodSeuNum, " + vbCrLf
         xSql = xSql + "              @Descricao = @Descricao, " + vbCrLf
         xSql = xSql + "              @DtaEfet   = @DtaDep, " + vbCrLf
         xSql = xSql + "              @DtaOpr    = @DtaDep, " + vbCrLf
         xSql = xSql + "              @CodMoe    = 'R', " + vbCrLf
         xSql = xSql + "              @ValorMoe  = @VlrTaxa, " + vbCrLf
         xSql = xSql + "              /* CONTA CREDITO  */ " + vbCrLf
         xSql = xSql + "              @CodEmpCR  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaCR  = 'OP', " + vbCrLf
         xSql = xSql + "              @CodGrpCR  = @TipCtaCR, " + vbCrLf
         xSql = xSql + "              @CodCtaCR  = @CodCtaCR, " + vbCrLf
         xSql = xSql + "                 /* CONTA DEBITO   */ " + vbCrLf
         xSql = xSql + "              @TipDocDB  = @TipDocDep, " + vbCrLf
         xSql = xSql + "              @CodDocDB  = @CodDocDep, " + vbCrLf
         xSql = xSql + "              @CodEmpDB  = @SeqEmpDep, " + vbCrLf
         xSql = xSql + "              @TipCtaDB  = 'CX', " + vbCrLf
         xSql = xSql + "              @CodGrpDB  = @CodGrpDep, " + vbCrLf
         xSql = xSql + "              @CodCtaDB  = @CodCtaDep " + vbCrLf
         xSql = xSql + "       ELSE       " + vbCrLf
         xSql = xSql + "          DELETE SysMovItem WHERE TipMov = 'CBTX' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "                 " + vbCrLf
         ' The types of the other two paths, 'COBR' and 'COBP', are removed last, after the
         ' deposit postings are written.
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'COBR' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       DELETE SysMovItem WHERE TipMov = 'COBP' AND CodMov = @CodMov " + vbCrLf
         xSql = xSql + "       END " + vbCrLf
         xSql = xSql + "   END " + vbCrLf
         Call ExecutaSQL(xSql)


         'Trigger Delete
         xSql = "DROP TRIGGER FinOprRecCobrDel "
         Call ExecutaSQL(xSql)

         xSql = ""
         ' The delete trigger handles one row per statement. If the SELECT from Deleted reads more
         ' than one row, @@ROWCOUNT is above 1, the transaction is rolled back and an error of
         ' severity 16 is raised. For a single row it checks the debit side of the 'COBR' posting
         ' in SysMovCta; a type other than 'CR' refuses the delete with a message naming the
         ' account, document and date.
         xSql = xSql + "CREATE TRIGGER FinOprRecCobrDel ON dbo.FinOprRecCobr  " + vbCrLf
         xSql = xSql + "FOR DELETE  " + vbCrLf
         xSql = xSql + "AS " + vbCrLf
         xSql = xSql + " DECLARE @CodMov integer, " + vbCrLf
         xSql = xSql + "         @Obs  varchar(255), " + vbCrLf
         xSql = xSql + "         @CodTemp1 integer, " + vbCrLf
         xSql = xSql + "         @CodTemp2 char(10) " + vbCrLf
         xSql = xSql + " SELECT @CodMov = CodMov  " + vbCrLf
         xSql = xSql + "        FROM Deleted " + vbCrLf
         xSql = xSql + " IF @@ROWCOUNT > 1 " + vbCrLf
         xSql = xSql + "    BEGIN  " + vbCrLf
         xSql = xSql + "    ROLLBACK TRANSACTION " + vbCrLf
         xSql = xSql + "    RAISERROR('Nao e permitido multipla exclusao',16,1) " + vbCrLf
         xSql = xSql + "    END " + vbCrLf
         xSql = xSql + " ELSE  " + vbCrLf
         ' When no 'COBR' debit row exists, the subquery gives NULL, so NULL <> 'CR' is not true
         ' and the ELSE branch deletes all seven posting types for the CodMov. The date in the
         ' message uses CONVERT style 3, dd/mm/yy.
         xSql = xSql + " IF ( SELECT TipCta FROM SysMovCta WHERE TipMov = 'COBR' AND CodMov = @CodMov AND FlaDC = 'D' ) <> 'CR'  " + vbCrLf
         xSql = xSql + "    BEGIN  " + vbCrLf
         xSql = xSql + "    SELECT @Obs = 'Este movimento tem um cobranca depositado na conta: ' + SysContas.DescCta + ' Documento: ' + FinMovFinanceiro.CodDoc + ' Data: ' + CONVERT(char(8), FinMovFinanceiro.DtaOpr, 3) " + vbCrLf
         xSql = xSql + "    FROM SysContas, SysMovCta, FinMovFinanceiro  " + vbCrLf
         xSql = xSql + "    WHERE SysMovCta.TipMov = 'COBR' AND  " + vbCrLf
         xSql = xSql + "          SysMovCta.CodMov = @CodMov AND  " + vbCrLf
         xSql = xSql + "          SysMovCta.FlaDC = 'D' AND " + vbCrLf
         xSql = xSql + "          SysContas.CodGrp = SysMovCta.CodGrpCta AND " + vbCrLf
         xSql = xSql + "          SysContas.CodCta = SysMovCta.CodCta AND " + vbCrLf
         xSql = xSql + "          FinMovFinanceiro.SeqReg = CONVERT( integer, SysMovCta.CodDoc) " + vbCrLf
         xSql = xSql + "           " + vbCrLf
         xSql = xSql + "    ROLLBACK TRANSACTION " + vbCrLf
         xSql = xSql + "    RAISERROR( @Obs ,16,1) " + vbCrLf
         xSql = xSql + "    END " + vbCrLf
         xSql = xSql + " ELSE  " + vbCrLf
         xSql = xSql + "     BEGIN " + vbCrLf
         xSql = xSql + "     Delete FROM SysMovItem WHERE TipMov='COBR' AND CodMov=@CodMov " + vbCrLf
         xSql = xSql + "     Delete FROM SysMovItem WHERE TipMov='CODP' AND CodMov=@CodMov " + vbCrLf
         xSql = xSql + "     Delete FROM SysMovItem WHERE TipMov='COBM' AND CodMov=@CodMov " + vbCrLf
         xSql = xSql + "     Delete FROM SysMovItem WHERE TipMov='COBD' AND CodMov=@CodMov " + vbCrLf
         xSql = xSql + "     Delete FROM SysMovItem WHERE TipMov='CBDV' AND CodMov=@CodMov " + vbCrLf
         xSql = xSql + "     Delete FROM SysMovItem WHERE TipMov='COBJ' AND CodMov=@CodMov " + vbCrLf
         xSql = xSql + "     Delete FROM SysMovItem WHERE TipMov='CBTX' AND CodMov=@CodMov " + vbCrLf
         xSql = xSql + "     END " + vbCrLf
         xSql = xSql + "FIM: " + vbCrLf
         Call ExecutaSQL(xSql)
         '******************

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100799"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         xSql = ""
         xSql = xSql + gFunSQLCriaCampo("StMovSaida", "CodNotVda", "integer NULL")

         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100805"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         ' Step 100805 runs mSubAtualizaViewCtb01, creates StMovNotaVdaNFeRef and
         ' StMovItemPedGradeVer with an index, adds SegAtividade entry 4166, and widens
         ' SysCondicoes.Descricao to varchar(8000), the largest fixed varchar size.
         Call mSubAtualizaViewCtb01()

         ' **************************** ARQUIVO REF DE NF-E
         xSql = ""
         ' The key (SeqRegNFe, SeqInc) allows several rows per note. SeqInc is not an IDENTITY
         ' column, so whoever inserts rows has to supply it.
         xSql = xSql + "CREATE TABLE [StMovNotaVdaNFeRef] ( "
         xSql = xSql + " SeqRegNFe integer NOT NULL , "   'Sequencia da notaoriginal
         xSql = xSql + " SeqInc    integer NOT NULL , "
         xSql = xSql + " cUF       varchar(2) NULL , "
         xSql = xSql + " AAMM      varchar(4) NULL , "
         xSql = xSql + " CodCgcCpf varchar(14) NULL , "
         xSql = xSql + " InscEst   varchar(14) NULL, "
         xSql = xSql + " mod       varchar(2) NULL, "
         xSql = xSql + " serie     varchar(3) NULL, "
         xSql = xSql + " nNF       varchar(9) NULL, "
         xSql = xSql + " refCTe    varchar(44) NULL, "
         xSql = xSql + " CONSTRAINT PK_StMovNotaVdaNFeRef PRIMARY KEY  CLUSTERED  "
         xSql = xSql + " ( "
         xSql = xSql + "    SeqRegNFe, "
         xSql = xSql + "    SeqInc "
         xSql = xSql + " )  "
         xSql = xSql + ") "
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = xSql + "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4166,'     Código 9999','PDV999',NULL) " + vbCrLf
         Call ExecutaSQL(xSql)

         'Grava dados de grade em histórico de pedido de venda
         xSql = ""
         ' StMovItemPedGradeVer numbers its rows through the IDENTITY SeqReg. SeqRegGra has no
         ' unique constraint, so one SeqRegGra can have many rows, and NDX_SeqRegGra finds them
         ' without a scan.
         xSql = xSql + "CREATE TABLE [StMovItemPedGradeVer] ( "
         xSql = xSql + " SeqReg    integer IDENTITY (1, 1) NOT NULL , "    'Sequencia automatica
         xSql = xSql + " SeqRegGra int NOT NULL , "
         xSql = xSql + " DtaAdt    datetime NULL , "
         xSql = xSql + " UserAdt   varchar(20) NULL, "
         xSql = xSql + " CONSTRAINT PK_StMovItemPedVer PRIMARY KEY  CLUSTERED  "
         xSql = xSql + " ( "
         xSql = xSql + "    SeqReg "
         xSql = xSql + " )  "
         xSql = xSql + ") "
         Call ExecutaSQL(xSql)

         'Cria chave pra acelerar exclusão e inserção de pedido de venda
         xSql = "CREATE INDEX NDX_SeqRegGra ON StMovItemPedGradeVer (SeqRegGra)"
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = xSql + "ALTER TABLE SysCondicoes ALTER COLUMN Descricao varchar(8000) NULL  " + vbCrLf
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100807"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         ' Step 100807 first gives StMovNotaVdaNFeRef.cUF, created in step 100805, the collation
         ' of SysEstado.UF. It then adds StmovPedVenda and FinCtaCedente columns and SegAtividade
         ' entry 4060.
         xName = gFunVerificaColletion(gdbsys, "SysEstado", "UF")
         If xName <> "" Then
            xSql = "ALTER TABLE StMovNotaVdaNFeRef ALTER COLUMN cUF varchar(2) COLLATE " & xName & "  "
            Call ExecutaSQL(xSql)
         Else
            xSql = "ALTER TABLE StMovNotaVdaNFeRef ALTER COLUMN cUF varchar(2) "
            Call ExecutaSQL(xSql)
         End If

         'Novos campos
         xSql = ""
         xSql = xSql + gFunSQLCriaCampo("FinCtaCedente", "PerMulta", "money NULL")
         xSql = xSql + gFunSQLCriaCampo("FinCtaCedente", "PerMora", "money NULL")
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "FlaConf", "integer NULL")
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "DtaConf", "datetime NULL")
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "UsuConf", "varchar(20) NULL")
         Call ExecutaSQL(xSql)

         'Inserindo campo de conferência de pedido
         xSql = ""
         xSql = xSql + "INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4060,'Confere PV','STQCHK',NULL) " + vbCrLf
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100809"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Permite valor de Fator de multiplicação com mais dígitos como 0.91228070
         xSql = "ALTER TABLE StPreco DROP CONSTRAINT DF_StPreco_FatorMult_1__10"
         Call ExecutaSQL(xSql)

         xSql = "ALTER TABLE StPreco ALTER COLUMN FatorMult decimal(12,8)"
         Call ExecutaSQL(xSql)

         xSql = "ALTER TABLE StPreco ADD  CONSTRAINT DF_StPreco_FatorMult_1__10 DEFAULT (1) FOR FatorMult"
         Call ExecutaSQL(xSql)

         '*********************   DROP VIEW [dbo].[vw_procproduto] 

         xSql = "DROP VIEW [dbo].[vw_procproduto] "
         ' The view is dropped and then recreated, since CREATE VIEW fails on an existing name and
         ' must start its own batch.
         Call ExecutaSQL(xSql)

         xSql = ""
         ' vw_procproduto returns one row per active StTabQtde variant that has a non-blank CodVar
         ' and a product with FlaInt 0 or NULL, repeated for each general price list, meaning each
         ' StPreco row with both CodPrd and CodFam NULL. For that list, the factor comes from the
         ' product's own row, else the family's row, else the general row. The WHERE requires
         ' A.CodPrd, so variants without a StCadPro product are left out.
         xSql = xSql + "CREATE VIEW [dbo].[vw_procproduto] AS "
         xSql = xSql + "SELECT "
         xSql = xSql + "   B.SeqEmp, "
         xSql = xSql + "   B.SeqLoj, "
         xSql = xSql + "   StPrecoGen.SeqPre, "
         xSql = xSql + "   rtrim(A.CodPrd) + rtrim(B.CodVar) as Codigo, "
         xSql = xSql + "   CASE "
         xSql = xSql + "      WHEN COALESCE(A.NovoCodigo,'') <> '' THEN rtrim(B.Descricao) + '[' + A.NovoCodigo + ']' "
         xSql = xSql + "      Else RTrim (B.Descricao) "
         xSql = xSql + "    END AS Descricao, "
         xSql = xSql + "    B.Descricao AS DescricaoPlain, "
         xSql = xSql + "    B.DesVar , "
         xSql = xSql + "    A.CodInt, "
         ' Qtde is stock less QtdePedSai. The base price is the variant's Preco_Vend, else the
         ' product's, else 0.
         xSql = xSql + "    B.Qtde - B.QtdePedSai as Qtde, "
         xSql = xSql + "    CASE "
         ' A factor of 0, or no factor at all, shows the base price unchanged. Otherwise the price
         ' is factor times base, and PercDesc is (1 - factor) times 100 rounded to two decimals.
         ' Example: factor 0.90 on a base of 50.00 gives 45.00 and PercDesc 10.00, while 1.1 gives
         ' 55.00 and -10.00. DtaVal is dd/mm/yyyy (style 103), or '-x-' when no level has a date.
         xSql = xSql + "       WHEN COALESCE(StPrecoPro.FatorMult, StPrecoFam.FatorMult, StPrecoGen.FatorMult, 0) = 0 THEN COALESCE(B.Preco_Vend, A.Preco_Vend,0) "
         xSql = xSql + "       ELSE COALESCE(StPrecoPro.FatorMult, StPrecoFam.FatorMult, StPrecoGen.FatorMult, 0) * COALESCE(B.Preco_Vend, A.Preco_Vend,0) "
         xSql = xSql + "    END AS Preco_Vend, "
         xSql = xSql + "    CASE "
         xSql = xSql + "       WHEN COALESCE(StPrecoPro.DtaVal, StPrecoFam.DtaVal, StPrecoGen.DtaVal) IS NOT NULL THEN convert(char(10), COALESCE(StPrecoPro.DtaVal, StPrecoFam.DtaVal, StPrecoGen.DtaVal), 103) "
         xSql = xSql + "       Else '-x-' "
         xSql = xSql + "    END AS DtaVal, "
         xSql = xSql + "    CASE "
         xSql = xSql + "       WHEN COALESCE(StPrecoPro.FatorMult, StPrecoFam.FatorMult, StPrecoGen.FatorMult,0) = 0 THEN '-x-' "
         xSql = xSql + "       ELSE convert(char(10), convert(numeric(12,2), ((1 - COALESCE(StPrecoPro.FatorMult, StPrecoFam.FatorMult, StPrecoGen.FatorMult)) * 100) )) "
         xSql = xSql + "    END As PercDesc "
         xSql = xSql + "From "
         xSql = xSql + "   StTabQtde B "
         xSql = xSql + "   LEFT JOIN StCadPro A ON B.CodPrd = A.CodPrd "
         ' With no general price list at all, StPrecoGen is NULL and the family and product joins
         ' compare SeqPre with NULL, which matches nothing. Each variant then comes back once,
         ' with SeqPre NULL and the base price.
         xSql = xSql + "   LEFT JOIN StPreco StPrecoGen ON StPrecoGen.CodPrd is null AND StPrecoGen.CodFam is null "
         xSql = xSql + "   LEFT JOIN StPreco StPrecoFam ON StPrecoFam.CodPrd is null AND StPrecoFam.CodFam = A.CodFam AND StPrecoFam.SeqPre = StPrecoGen.SeqPre "
         xSql = xSql + "   LEFT JOIN StPreco StPrecoPro ON StPrecoPro.CodPrd = A.CodPrd AND StPrecoPro.SeqPre = StPrecoGen.SeqPre "
         xSql = xSql + "Where "
         xSql = xSql + "   B.FlaDesativo = 0 AND "
         xSql = xSql + "   COALESCE(A.FlaInt,0) = 0 AND "
         xSql = xSql + "   B.CodPrd IS NOT NULL AND "
         xSql = xSql + "   A.CodPrd IS NOT NULL AND "
         xSql = xSql + "   COALESCE(B.CodVar,'') <> '' "
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100814"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Inserindo campo em StmovPedVenda
         xSql = ""
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "DtaSep", "datetime NULL")
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "UsuSep", "varchar(20) NULL")
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "UrgenteSep", "integer NULL")
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "FlaMarcaSep", "integer NULL")
         Call ExecutaSQL(xSql)

         '      Apos Rodar os comandos atualiza a versao do banco
         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100815"
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Inserindo campo em StmovPedVenda
         xSql = ""
         ' Step 100815 adds FlaSep and FlaWeb before recreating PegaStatusPed, which reads both
         ' columns.
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "FlaSep", "integer NULL")
         xSql = xSql + gFunSQLCriaCampo("StmovPedVenda", "FlaWeb", "integer NULL")
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = xSql + "DROP PROCEDURE PegaStatusPed "
         Call ExecutaSQL(xSql)

         xSql = ""
         ' PegaStatusPed works out a situation code for sales order @SeqReg from its flags and
         ' related rows and stores it in SeqSitPed, moving SeqStaPed only under the rule at the
         ' end. gParCheckPV is converted to int and counts as 0 when absent; only the value -1
         ' enables codes 911 and 611.
         xSql = xSql + "CREATE PROCEDURE PegaStatusPed ( @SeqReg integer) " + vbCrLf
         xSql = xSql + "AS " + vbCrLf
         xSql = xSql + "BEGIN " + vbCrLf
         xSql = xSql + "   DECLARE " + vbCrLf
         xSql = xSql + "      @SeqSit integer," + vbCrLf
         xSql = xSql + "      @SeqSta integer," + vbCrLf
         xSql = xSql + "      @FlaCan integer, /* Cancelado */" + vbCrLf
         xSql = xSql + "      @FlaIte integer, /* Itens */" + vbCrLf
         xSql = xSql + "      @FlaAdt integer, /* Adicionado */" + vbCrLf
         xSql = xSql + "      @FlaAut integer, /* Autorizado */" + vbCrLf
         xSql = xSql + "      @FlaRes integer, /* Restrição */" + vbCrLf
         xSql = xSql + "      @FlaSai integer, /* Saida (0 não tem, 1 Parcial, 2 Total) */" + vbCrLf
         xSql = xSql + "      @FlaFat integer, /* Faturado */" + vbCrLf
         xSql = xSql + "      @Flaweb integer, /* Pedido Web */" + vbCrLf
         xSql = xSql + "      @FlaSep integer, /* Em separação */" + vbCrLf
         xSql = xSql + "      @FlaConf integer, /* Conferido */" + vbCrLf
         xSql = xSql + "      @SeqSitAnt integer," + vbCrLf
         xSql = xSql + "      @SeqStaAnt integer,  " + vbCrLf
         xSql = xSql + "      @ParCheckPV integer   /* Se tem Conferência de Pedido */" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "   SELECT @ParCheckPV = CONVERT(INT, Valor) FROM SysParametro WHERE Parametro = 'gParCheckPV' " + vbCrLf
         xSql = xSql + "   IF @ParCheckPV IS NULL " + vbCrLf
         xSql = xSql + "      SELECT @ParCheckPV = 0 " + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "   SELECT " + vbCrLf
         xSql = xSql + "      @SeqSitAnt = COALESCE(SeqSitPed,0)," + vbCrLf
         xSql = xSql + "      @SeqStaAnt = COALESCE(SeqStaPed,0)," + vbCrLf
         xSql = xSql + "      @FlaCan = COALESCE(FlaCancelado,0)," + vbCrLf
         xSql = xSql + "      @FlaAdt = COALESCE(FlaAdt,0)," + vbCrLf
         xSql = xSql + "      @FlaAut = COALESCE(FlaAutz,0)," + vbCrLf
         xSql = xSql + "      @FlaRes = COALESCE(FlaRest,0)," + vbCrLf
         xSql = xSql + "      @Flaweb = COALESCE(FlaWeb,0)," + vbCrLf
         xSql = xSql + "      @FlaSep = COALESCE(FlaSep,0)," + vbCrLf
         xSql = xSql + "      @FlaConf = COALESCE(FlaConf,0)," + vbCrLf
         ' @FlaIte is 1 when the order has any VEND item. @FlaSai is 0 when there is no 'S'
         ' movement for the order, 2 when Qtde - QtdeAte summed over the items is 0, and 1
         ' otherwise. @FlaFat is 1 when SeqNF points at a StMovNotaVda row that is not cancelled.
         ' An order that is not found assigns nothing, and every flag stays NULL.
         xSql = xSql + "      @FlaIte = CASE " + vbCrLf
         xSql = xSql + "                   WHEN NOT EXISTS (SELECT * FROM StMovItemPed Y WHERE Y.TipMov = 'VEND' AND Y.SeqEmp = A.SeqEmp AND CodLoj = A.CodLoj AND CodMov = A.CodMov) THEN 0" + vbCrLf
         xSql = xSql + "                   ELSE 1" + vbCrLf
         xSql = xSql + "                END," + vbCrLf
         xSql = xSql + "      @FlaSai = CASE " + vbCrLf
         xSql = xSql + "                   WHEN NOT EXISTS (SELECT * FROM StMovSaida Y WHERE Y.TipMov = 'S' AND Y.CodPed = A.SeqReg) THEN 0" + vbCrLf
         xSql = xSql + "                   WHEN (SELECT SUM(COALESCE(Y.Qtde,0)-COALESCE(Y.QtdeAte,0)) from StMovItemPed Y WHERE Y.TipMov = 'VEND' AND Y.SeqEmp = A.SeqEmp AND CodLoj = A.CodLoj AND CodMov = A.CodMov) = 0 THEN 2" + vbCrLf
         xSql = xSql + "                   ELSE 1" + vbCrLf
         xSql = xSql + "                END," + vbCrLf
         xSql = xSql + "      @FlaFat = CASE " + vbCrLf
         xSql = xSql + "                  WHEN EXISTS (SELECT * FROM StMovNotaVda Y WHERE Y.SeqReg = A.SeqNF AND COALESCE(Y.FlaCanc,0) = 0) THEN 1 " + vbCrLf
         xSql = xSql + "                  ELSE 0" + vbCrLf
         xSql = xSql + "              END" + vbCrLf
         xSql = xSql + "   FROM " + vbCrLf
         xSql = xSql + "      StMovPedVenda A" + vbCrLf
         xSql = xSql + "   WHERE " + vbCrLf
         xSql = xSql + "      A.SeqReg = @SeqReg" + vbCrLf
         xSql = xSql + vbCrLf
         xSql = xSql + "   SELECT " + vbCrLf
         ' The CASE stops at the first true WHEN, so its order sets the priority: cancelled 999999
         ' first, then no items 101, then the billed codes 911, 900, 901 and 902, then 611, 600
         ' and 601, then 500, 510, 501, 200, 100 and 110. Example: @FlaAdt 0, @FlaFat 1,
         ' @ParCheckPV 0 and @FlaSai 1 give 901. When no WHEN holds, as with NULL flags, @SeqSit
         ' is NULL and no update runs.
         xSql = xSql + "       @SeqSit = CASE " + vbCrLf
         xSql = xSql + "          WHEN @FlaCan = 1 THEN 999999                                   /* Cancelado */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaIte = 0 THEN 101                      /* Sem Item lançado */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaFat = 1 AND @ParCheckPV = -1 AND @FlaConf = 1 THEN 911      /* Faturado e conferido */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaFat = 1 AND @FlaSai = 0 THEN 900      /* Faturado Sem Saida */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaFat = 1 AND @FlaSai = 1 THEN 901      /* Faturado Saida Parcial*/" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaFat = 1 AND @FlaSai = 2 THEN 902      /* Faturado Saida Total*/" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaFat = 0 AND @ParCheckPV = -1 AND @FlaConf = 1 THEN 611      /* Não Faturado e conferido */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaFat = 0 AND @FlaSai = 1 THEN 600      /* Não Faturado Saida Parcial */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaFat = 0 AND @FlaSai = 2 THEN 601      /* Não Faturado Saida Total */" + vbCrLf
         xSql = xSql + "          WHEN @FlaWeb = 0 AND @FlaAdt = 0 AND @FlaRes = 0 THEN 500      /* Lançado OK */" + vbCrLf
         xSql = xSql + "          WHEN @FlaWeb = 1 AND @FlaAdt = 0 AND @FlaRes = 0 THEN 510      /* Web - Lançado OK */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaAut = 1 THEN 501                      /* Autorizado */" + vbCrLf
         xSql = xSql + "          WHEN @FlaAdt = 0 AND @FlaRes <> 0 THEN 200                     /* Não Autorizado */" + vbCrLf
         xSql = xSql + "          WHEN @FlaWeb = 0 AND @FlaAdt = 1 THEN 100                      /* Não Finalizado */" + vbCrLf
         xSql = xSql + "          WHEN @FlaWeb = 1 AND @FlaAdt = 1 THEN 110                      /* Web - Não Finalizado */" + vbCrLf
         xSql = xSql + "        END" + vbCrLf
         xSql = xSql + "     " + vbCrLf
         xSql = xSql + "     IF ( @SeqSit <> @SeqSitAnt ) " + vbCrLf
         xSql = xSql + "        BEGIN" + vbCrLf
         ' Nothing is written when the situation is unchanged. SeqStaPed moves too in two cases:
         ' when the stored status is below the new code, or when its hundreds group is higher and
         ' the new code lies strictly between 100 and 999999. It then becomes the smallest
         ' SysStatusPed.SeqReg not below the code. Example: with stored status 900 and a new
         ' situation of 600, 900 < 600 fails but 9 > 6, so the status moves back.
         xSql = xSql + "        IF @SeqStaAnt < @SeqSit or (@SeqStaAnt / 100 > @SeqSit / 100 and @SeqSit > 100 and @SeqSit < 999999 )" + vbCrLf
         xSql = xSql + "           UPDATE " + vbCrLf
         xSql = xSql + "              StMovPedVenda" + vbCrLf
         xSql = xSql + "           SET  " + vbCrLf
         xSql = xSql + "              SeqSitPed = @SeqSit," + vbCrLf
         xSql = xSql + "              SeqStaPed = (SELECT MIN(SeqReg) FROM SysStatusPed WHERE SeqReg >= @SeqSit)" + vbCrLf
         xSql = xSql + "           WHERE " + vbCrLf
         xSql = xSql + "              SeqReg = @SeqReg" + vbCrLf
         xSql = xSql + "        ELSE " + vbCrLf
         xSql = xSql + "           UPDATE " + vbCrLf
         xSql = xSql + "              StMovPedVenda" + vbCrLf
         xSql = xSql + "           SET  " + vbCrLf
         xSql = xSql + "              SeqSitPed = @SeqSit" + vbCrLf
         xSql = xSql + "           WHERE " + vbCrLf
         xSql = xSql + "              SeqReg = @SeqReg             " + vbCrLf
         xSql = xSql + "        END" + vbCrLf
         xSql = xSql + "END " + vbCrLf
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

      xSql = ""
      xVer = "100824"
      ' Step 100824 adds StmovItemSol.SeqRegPedVda and then replaces RecalcQtdePed with a body
      ' that reads it.
      If gFunPegaParametro("gVersaoDB", "000000") < xVer Then
         'Novos Campos
         xSql = ""
         xSql = xSql + gFunSQLCriaCampo("StmovItemSol", "SeqRegPedVda", "INTEGER NULL")
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = xSql + "DROP PROCEDURE RecalcQtdePed "
         Call ExecutaSQL(xSql)

         'RecalcQtdePed
         'Esta PROCEDURE ajusta QtdeAte dos Itens de Pedido baseado 
         'na soma de itens de NOtas de Saida
         xSql = ""
         xSql = xSql + "CREATE PROCEDURE [dbo].[RecalcQtdePed] " + vbCrLf
         xSql = xSql + "   @SeqReg integer " + vbCrLf
         xSql = xSql + "AS " + vbCrLf
         xSql = xSql + "declare  " + vbCrLf
         xSql = xSql + "   @SeqEmp     integer,  " + vbCrLf
         xSql = xSql + "   @TipMov     char(4),  " + vbCrLf
         xSql = xSql + "   @CodLoj     integer, " + vbCrLf
         xSql = xSql + "   @CodMov     integer, " + vbCrLf
         xSql = xSql + "   @CodMovSeq  integer, " + vbCrLf
         xSql = xSql + "   @CodMat     char(10), " + vbCrLf
         xSql = xSql + "   @CodVar     char(10), " + vbCrLf
         xSql = xSql + "   @CodMatSeq  integer, " + vbCrLf
         xSql = xSql + "   @Qtde       money , " + vbCrLf
         xSql = xSql + "   @QtdeAte    money , " + vbCrLf
         xSql = xSql + "   @QtdeVen    money , " + vbCrLf
         xSql = xSql + "   @QtdeTmp    money ," + vbCrLf
         xSql = xSql + "   @ParLoteAuto integer, " + vbCrLf
         xSql = xSql + "   @ParSubProdutoLote integer, " + vbCrLf
         xSql = xSql + "   @FlaLote integer " + vbCrLf
         xSql = xSql + "   " + vbCrLf
         xSql = xSql + "SELECT @ParLoteAuto = CONVERT(int, valor) FROM SysParametro WHERE parametro = 'gParLoteAuto'" + vbCrLf
         xSql = xSql + "SELECT @ParSubProdutoLote = CONVERT(int, valor) FROM SysParametro WHERE parametro = 'gParSubProdutoLote'" + vbCrLf
         xSql = xSql + "IF @ParLoteAuto IS NULL" + vbCrLf
         xSql = xSql + "   SELECT @ParLoteAuto = 0  " + vbCrLf
         xSql = xSql + "IF @ParSubProdutoLote IS NULL " + vbCrLf
         xSql = xSql + "   SELECT @ParSubProdutoLote = 0 " + vbCrLf
         xSql = xSql + " " + vbCrLf
         ' The cursor gives one row per VEND item of order @SeqReg, also keyed by CodMovSeq and
         ' CodMatSeq. Each row carries the summed quantity of the lines that match on CodMovSeq,
         ' CodMat, CodMatSeq and, outside the lot rule, CodVar. The lot rule is the same CASE as
         ' in RecalcQtdePedCpa.
         xSql = xSql + "DECLARE DelMovItemPed CURSOR  " + vbCrLf
         xSql = xSql + "FOR  " + vbCrLf
         xSql = xSql + "   SELECT" + vbCrLf
         xSql = xSql + "      StMovItemPed.SeqEmp," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodLoj," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMov," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMovSeq," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMat," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodVar," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMatSeq," + vbCrLf
         xSql = xSql + "      COALESCE(stCadPro.FlaLote,0)," + vbCrLf
         xSql = xSql + "      COALESCE(Sum(StMovItemSol.Qtde), 0) As Qtde" + vbCrLf
         xSql = xSql + "   From" + vbCrLf
         xSql = xSql + "      StMovPedVenda" + vbCrLf
         xSql = xSql + "      LEFT JOIN StMovItemPed" + vbCrLf
         xSql = xSql + "         ON StMovItemPed.TipMov = 'VEND' AND" + vbCrLf
         xSql = xSql + "            StMovItemPed.SeqEmp = StMovPedVenda.SeqEmp AND" + vbCrLf
         xSql = xSql + "            StMovItemPed.CodLoj = StMovPedVenda.CodLoj AND" + vbCrLf
         xSql = xSql + "            StMovItemPed.CodMov = StMovPedVenda.CodMov" + vbCrLf
         xSql = xSql + "      LEFT JOIN stCadPro  " + vbCrLf
         xSql = xSql + "         ON stCadPro.CodPrd = StMovItemPed.CodMat  " + vbCrLf
         xSql = xSql + "      LEFT JOIN StMovSaida" + vbCrLf
         xSql = xSql + "         ON StMovSaida.CodPed = StMovPedVenda.SeqReg AND " + vbCrLf
         xSql = xSql + "            StMovSaida.TipMov = 'S' " + vbCrLf
         xSql = xSql + "      LEFT JOIN StMovItemSol" + vbCrLf
         ' A StMovItemSol line counts for the order in one of two ways: it belongs to an 'S'
         ' movement whose CodPed is the order, or it carries SeqRegPedVda = @SeqReg without
         ' belonging to such a movement. The second NOT EXISTS keeps a line of the second kind
         ' only on the join row of the first 'S' movement, ordered by SeqEmp, CodLoj and CodMov.
         ' Example: with exits of CodMov 10 and 11, a direct line of 4 adds 4, not 8.
         xSql = xSql + "             ON ((" + vbCrLf
         xSql = xSql + "                   StMovItemSol.SeqEmp    = StMovSaida.SeqEmp AND" + vbCrLf
         xSql = xSql + "                   StMovItemSol.CodLoj    = StMovSaida.CodLoj AND" + vbCrLf
         xSql = xSql + "                   StMovItemSol.CodMov = StMovSaida.CodMov" + vbCrLf
         xSql = xSql + "                ) OR (" + vbCrLf
         xSql = xSql + "                   StMovItemSol.SeqRegPedVda = @SeqReg AND" + vbCrLf
         xSql = xSql + "                   NOT EXISTS (SELECT * FROM StMovSaida Y WHERE Y.CodPed = @SeqReg AND Y.TipMov = 'S' AND Y.SeqEmp = StMovItemSol.SeqEmp AND Y.CodLoj = StMovItemSol.CodLoj AND Y.CodMov = StMovItemSol.CodMov) AND" + vbCrLf
         xSql = xSql + "                   NOT EXISTS (SELECT * FROM StMovSaida Y WHERE Y.CodPed = @SeqReg AND Y.TipMov = 'S' AND (Y.SeqEmp < StMovSaida.SeqEmp OR (Y.SeqEmp = StMovSaida.SeqEmp AND (Y.CodLoj < StMovSaida.CodLoj OR (Y.CodLoj = StMovSaida.CodLoj AND Y.CodMov < StMovSaida.CodMov)))))" + vbCrLf
         xSql = xSql + "                )) AND" + vbCrLf
         xSql = xSql + "            StMovItemSol.CodMovSeq = StMovItemPed.CodMovSeq AND" + vbCrLf
         xSql = xSql + "            StMovItemSol.CodMat    = StMovItemPed.CodMat AND" + vbCrLf
         xSql = xSql + "            StMovItemSol.CodMatSeq = StMovItemPed.CodMatSeq AND " + vbCrLf
         xSql = xSql + "            CASE WHEN @ParLoteAuto = 1 AND @ParSubProdutoLote <> 0 AND COALESCE(stCadPro.FlaLote,0) = 1 THEN StMovItemPed.CodVar ELSE StMovItemSol.CodVar END = StMovItemPed.CodVar" + vbCrLf
         xSql = xSql + "   Where" + vbCrLf
         xSql = xSql + "      StMovPedVenda.SeqReg = @SeqReg" + vbCrLf
         xSql = xSql + "   Group By" + vbCrLf
         xSql = xSql + "      StMovItemPed.SeqEmp," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodLoj," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMov," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMovSeq," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMat," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodVar," + vbCrLf
         xSql = xSql + "      StMovItemPed.CodMatSeq," + vbCrLf
         xSql = xSql + "      COALESCE(stCadPro.FlaLote,0)" + vbCrLf
         xSql = xSql + " " + vbCrLf
         xSql = xSql + "OPEN DelMovItemPed  " + vbCrLf
         xSql = xSql + "FETCH NEXT FROM DelMovItemPed INTO @SeqEmp, @CodLoj, @CodMov, @CodMovSeq, @CodMat, @CodVar, @CodMatSeq, @FlaLote, @Qtde " + vbCrLf
         xSql = xSql + "   WHILE (@@FETCH_STATUS <> -1)  " + vbCrLf
         xSql = xSql + "      BEGIN  " + vbCrLf
         xSql = xSql + " " + vbCrLf
         ' QtdeAte is overwritten with the sum for the exact item key, including CodMovSeq and
         ' CodMatSeq, so two lines of the same material in one order stay apart. An item with no
         ' matching lines gets 0.
         xSql = xSql + "      UPDATE  " + vbCrLf
         xSql = xSql + "         StMovItemPed " + vbCrLf
         xSql = xSql + "      SET  " + vbCrLf
         xSql = xSql + "         QtdeAte  = @Qtde " + vbCrLf
         xSql = xSql + "      WHERE  " + vbCrLf
         xSql = xSql + "         TipMov      = 'VEND' AND  " + vbCrLf
         xSql = xSql + "         SeqEmp      = @SeqEmp AND  " + vbCrLf
         xSql = xSql + "         CodLoj      = @CodLoj AND " + vbCrLf
         xSql = xSql + "         CodMov      = @CodMov AND" + vbCrLf
         xSql = xSql + "         CodMovSeq   = @CodMovSeq AND" + vbCrLf
         xSql = xSql + "         CodMat      = @CodMat AND " + vbCrLf
         xSql = xSql + "         CodVar      = @CodVar AND " + vbCrLf
         xSql = xSql + "         CodMatSeq   = @CodMatSeq " + vbCrLf
         xSql = xSql + "       " + vbCrLf
         xSql = xSql + "      FETCH NEXT FROM DelMovItemPed INTO @SeqEmp, @CodLoj, @CodMov, @CodMovSeq, @CodMat, @CodVar, @CodMatSeq, @FlaLote, @Qtde " + vbCrLf
         xSql = xSql + "      END  " + vbCrLf
         xSql = xSql + "DEALLOCATE DelMovItemPed " + vbCrLf
         Call ExecutaSQL(xSql)

         xSql = ""
         xSql = "UPDATE SysParametro   SET Valor = '" & xVer & "' WHERE Parametro = 'gVersaoDB' "
         If Not gFlaErroAtualiza Then Call ExecutaSQL(xSql)
      End If

   End Sub

End Module
