' Sets up the client registration form when it loads. It opens one SQL Server connection and
' reuses it for several queries. Permission checks and configuration flags decide which controls
' are shown, hidden, enabled or disabled. Lookup controls get their connections and queries, combo
' boxes are filled from the database, and sort expressions are stored for the event and quote
' lists. The contacts grid's column definitions are built last, and the connection is then closed.
' A recursive helper attaches focus, enter and mouse-up handlers to the editable controls. Load
' calls it before any tab page is moved into tabHidden, so controls on parked pages are wired as
' well.
Imports System.Data.SqlClient

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form
#Region "Controles"
#Region "frmCliCadastraMDI_Load"
    ''' <summary>
    ''' Besides the setup, this stores SQL expressions in vCondicao(0) and vCondOrca that turn each
    ''' row into one sortable text key. The date is written as yyyymmdd (style 112), and events add
    ''' the time in style 114. SeqReg is left-padded to 8 digits, so 42 becomes '00000042'. Quotes
    ''' add 999 minus SeqOrdDoc padded to 3 digits: SeqOrdDoc 1 gives '998' and null gives '999', so
    ''' higher item numbers give smaller keys. vOrderAsc and vOrderAscOrca order by the same columns
    ''' newest first. vOrderDes and vOrderDesOrca order them oldest first.
    ''' </summary>
    Private Sub frmCLICadastraMDI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim vDb As SqlConnection = New SqlConnection
        Dim vRs As SqlDataReader
        Dim vSQL As String
        Dim vCont As Integer
        Dim vLista As ArrayList
        Dim intTotCpo As Integer
        '
        'Movido para esta routina para melhorar a perfomance das transações
        '
        Try
            ' Every query in this method runs on this one connection. It is closed only after the
            ' contacts grid has been built.
            vDb = New SqlClient.SqlConnection(gConnectSys)
            vDb.Open()
        Catch exc1 As Exception
            ' A failed open shows the error and leaves before any control is configured, so the
            ' form stays exactly as the designer left it.
            MsgBox(exc1.Message)
            Exit Sub
        End Try
        '
        '
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
        cmdSair.Image = My.Resources.ico_sair_16
        cmdAltera.Image = My.Resources.ico_edit_16
        cmdEdtIt_0.Image = My.Resources.ico_edit_16
        cmdEdtIt_1.Image = My.Resources.ico_edit_16
        cmdEdtOrc.Image = My.Resources.ico_edit_16
        cmdAdiciona.Image = My.Resources.cmd_add_16
        cmdAddIt_0.Image = My.Resources.cmd_add_16
        cmdAddIt_1.Image = My.Resources.cmd_add_16
        cmdAddIt_2.Image = My.Resources.cmd_add_16
        cmdAddIt_3.Image = My.Resources.cmd_add_16
        cmdExcluir.Image = My.Resources.btn_delete_16
        cmdDelIt_0.Image = My.Resources.btn_delete_16
        cmdDelIt_1.Image = My.Resources.btn_delete_16
        cmdImprime.Image = My.Resources.btn_print_16
        cmdSaidaMat.Image = My.Resources.btn_lista_16
        cmdDetObs.Image = My.Resources.btn_detail_16
        cmdAddIt_4.Image = My.Resources.BtnT_EMail
        cmdAddIt_5.Image = My.Resources.BtnT_Contato
        cmdEdtProc.Image = My.Resources.btn_detail_16
        cmdListaProc.Image = My.Resources.btn_dropDown_11
        cmdContato.Image = My.Resources.BtnT_Contato
        cmdDetCli.Image = My.Resources.btnUsuLst
        cmdCursorOrc_4.Image = My.Resources.scrollHome
        cmdCursorOrc_0.Image = My.Resources.scrollPgUp
        cmdCursorOrc_1.Image = My.Resources.scrollUp
        cmdCursorOrc_3.Image = My.Resources.scrollDown
        cmdCursorOrc_2.Image = My.Resources.scrollPgDown
        cmdCursorOrc_5.Image = My.Resources.scrollEnd
        cmdRefaz_0.Image = My.Resources.btn_refresh_16
        cmdRefaz_1.Image = My.Resources.btn_refresh_16
        cmdRecalc.Image = My.Resources.btn_recalc_16
        cmdCursor_0.Image = My.Resources.scrollUp
        cmdCursor_2.Image = My.Resources.scrollPgUp
        cmdCursor_3.Image = My.Resources.scrollPgDown
        cmdCursor_1.Image = My.Resources.scrollDown
        cmdRefaz_2.Image = My.Resources.btn_refresh_16
        cmdConsulta.Image = My.Resources.BtnF_Rapido
        cmdEditaFiltro.Image = My.Resources.BtnF_Editar
        cmdCancProc.Image = My.Resources.BtnF_Cancelar
        cmdLogOper.Image = My.Resources.BtnListEve
        '
        mNumMaxLinha = 5
        mNumMaxLinOrc = 9
        '
        ' Carrega dados iniciais dos objetos
        '
        mSub_AddHandlerGotFocus(Me)
        '
        txtDtaIniVda_0.Value = DateAdd("m", -1, Now)
        ' Both sales date ranges start one calendar month before now and end now. DateAdd clamps
        ' to the last valid day, so on the 31st the start falls on the previous month's last day.
        txtDtaFimVda_0.Value = Now
        '
        txtDtaIniVda_1.Value = DateAdd("m", -1, Now)
        txtDtaFimVda_1.Value = Now
        '
        '=================================================================================
        'Para visualizar o campo limite de credito, a gente testa se o direito esta habilitado.
        'Caso nao esteja, torna o campo invisivel
        vRs = Nothing
        ' gFunPegaHabilitacao(code, 0) acts as a permission test everywhere in this method: True
        ' shows or enables the related control, False hides or disables it.
        If gFunPegaHabilitacao("CLILIM", 0) Then
            lblLimite.Visible = True
            txtVlrLimite.Visible = True
            txtVlrLimite.Tag = ""
        Else
            lblLimite.Visible = False
            txtVlrLimite.Visible = False
            ' For the input fields this method hides, Tag is set to "Invisivel" alongside Visible
            ' = False. Tag is set to "" when the field is shown.
            txtVlrLimite.Tag = "Invisivel"
        End If
        '=================================================================================
        '-----------------------------------------------------------------------------------------
        ' tipo de pagamento para credito para poder vender como default
        '-----------------------------------------------------------------------------------------
        cboTipoPagto.SelectedIndex = 0
        '-----------------------------------------------------------------------------------------
        ' Caso o parametro ParContaCliAuto esteja ativo, torna o campo visivel.
        '-----------------------------------------------------------------------------------------
        If gParContaCliAuto Then
            lblVlrDesCta.Visible = True
            txtVlrDesCta.Visible = True
        Else
            lblVlrDesCta.Visible = False
            txtVlrDesCta.Visible = False
        End If
        'para nao dar erro na hora de vender os tipos de venda não tinham essas propiedades
        lblVendedor_0.Text = ""
        lblVendedor_1.Text = ""
        lblVendedor_2.Text = ""
        txtCodVend_0.Visible = False
        txtCodVend_0.Tag = "Invisivel"
        txtCodVend_1.Visible = False
        txtCodVend_1.Tag = "Invisivel"
        txtNomVend_0.Visible = False
        txtNomVend_0.Tag = "Invisivel"
        txtNomVend_1.Visible = False
        txtNomVend_1.Tag = "Invisivel"
        'nao aparecera o tab de preco mas isso tambem evita o frme deller apresentar erros por necessidade de preenche-la
        lblGenerico_3.Text = ""
        cboTabPreco.Visible = False
        cboTabPreco.Tag = "Invisivel"
        '
        pnlEdicao.Height = lblGenerico_0.Top + 20 + 4
        pnlExtend.Top = pnlEdicao.Top + pnlEdicao.Height + 2
        pnlExtend.Height = pnlPrincipal.Height - pnlExtend.Top - 2
        '
        mnCodCli = 0
        '
        ' seta Conexao do controle de pesquisa de contatos
        '
        txtContatoPes.Connect = gConnectSys
        ' seta Conexao do controle de pesquisa
        '
        txtPesquisa.Connect = gConnectSys
        '
        txtEndPai.Connect = gConnectSys
        ' The country lookup reads TabExtend rows tagged 'PAIS'. It searches and displays
        ' Descricao and keeps SeqReg as the stored code.
        txtEndPai.SQL = "SELECT * FROM TabExtend WHERE NomCampo = 'PAIS' "
        txtEndPai.CampoPesquisa = "Descricao"
        txtEndPai.CampoCodigo = "SeqReg"
        txtEndPai.FlaNoMatch = True
        '
        If gFlaCep Then
            ' With gFlaCep the address lookups (state, city, district, street) use the CEP
            ' connection, and only the state lookup gets a query here.
            txtEndUF.Connect = gConnectCep
            txtEndUF.SQL = "SELECT DISTINCT UF_LOCAL FROM CEP_LOC ORDER BY UF_LOCAL"
            txtEndCid.Connect = gConnectCep
            txtEndBai.Connect = gConnectCep
            txtEndNom.Connect = gConnectCep
        Else
            txtEndUF.Connect = gConnectSys
            ' Without gFlaCep, states come from sysestado and the city lookup uses the nommun
            ' column as both code and search text. District and street lookups get no connection
            ' in this branch.
            txtEndUF.SQL = "SELECT UF FROM sysestado ORDER BY UF "
            txtEndUF.CampoCodigo = "UF"
            txtEndUF.CampoPesquisa = "UF"
            '
            txtEndCid.Connect = gConnectSys
            txtEndCid.CampoCodigo = "nommun"
            txtEndCid.CampoPesquisa = "nommun"
        End If
        '
        vSQL = ""
        ' The main search lists tmpNome rows ordered by name. It returns CodMov and SeqCon
        ' alongside the name for the search control.
        vSQL = vSQL & "SELECT  "
        vSQL = vSQL & "   tmpNome.CodMov , "
        vSQL = vSQL & "   tmpNome.SeqCon , "
        vSQL = vSQL & "   tmpNome.Nome "
        vSQL = vSQL & "FROM "
        vSQL = vSQL & "   tmpNome "
        vSQL = vSQL & "ORDER BY "
        vSQL = vSQL & "   tmpNome.Nome "
        '
        txtPesquisa.SQL = vSQL
        '
        ' Esconde ou não aba de eventos
        '
        vSQL = ""
        ' object_id returns a value only when a table named EveEvento exists, so this query yields
        ' one row if the events table is present and none otherwise.
        vSQL = vSQL & "SELECT "
        vSQL = vSQL & "   * "
        vSQL = vSQL & "FROM "
        vSQL = vSQL & "   SysObjects "
        vSQL = vSQL & "WHERE "
        vSQL = vSQL & "   id = object_id('EveEvento')  "
        ' Three outcomes follow. If the table exists and CLIEVE is granted, the events page stays.
        ' If either is missing, the page is parked in tabHidden. If the query cannot be opened,
        ' nothing is moved.
        If gSubOpenDynaset(vDb, vSQL, vRs, 0) Then
            If vRs.Read Then
                If gFunPegaHabilitacao("CLIEVE", 0) Then
                Else
                    tabHidden.TabPages.Add(TabExt_2) 'Ficha_evento
                    TabExtend.TabPages.Remove(TabExt_2) 'Ficha_evento
                End If
            Else
                tabHidden.TabPages.Add(TabExt_2) 'Ficha_evento
                TabExtend.TabPages.Remove(TabExt_2) 'Ficha_evento
            End If
            ' Each reader is closed before vRs is reused, because a SqlConnection without multiple
            ' active result sets allows only one open reader at a time.
            vRs.Close()
        End If
        '-------------------------------------------------------------------------------------
        '   SEMPRE esconde os endereços Entrega/Cobranca e movimentos via pedido pendente
        '-------------------------------------------------------------------------------------
        tabHidden.TabPages.Add(Tab_end_ent)
        ' Pages are parked in tabHidden instead of being discarded, so they keep their controls
        ' and can be put back into a visible tab control later.
        Tab_Endereco.TabPages.Remove(Tab_end_ent)
        '
        tabHidden.TabPages.Add(Tab_end_cob)
        Tab_Endereco.TabPages.Remove(Tab_end_cob)
        '
        tabHidden.TabPages.Add(TabExt_1) ' Ficha pedido pendente
        TabExtend.TabPages.Remove(TabExt_1) 'Ficha pedido pendente
        '
        tabHidden.TabPages.Add(TabExt_2) ' Ficha_evento
        TabExtend.TabPages.Remove(TabExt_2) 'Ficha_evento

        ' The quote page is parked here together with pages 5, 6 and 7, so the only pages left in
        ' TabExtend are those not moved. TabExt_4, the issued NFe page, is one of them.
        tabHidden.TabPages.Add(TabExt_3) ' Ficha Orçamento
        TabExtend.TabPages.Remove(TabExt_3) 'Ficha Orçamento
        'so sera exibida qunado clicar na aba
        tabHidden.TabPages.Add(TabExt_5) ' Ficha Orçamento
        TabExtend.TabPages.Remove(TabExt_5) 'Ficha Orçamento
        tabHidden.TabPages.Add(TabExt_6) ' Ficha Nota Pendente
        TabExtend.TabPages.Remove(TabExt_6) 'Ficha Nota Pendente
        tabHidden.TabPages.Add(TabExt_7) ' Ficha Bloqueada
        TabExtend.TabPages.Remove(TabExt_7) 'Ficha Bloqueada
        '
        '-----------------------------------------------------------------------------
        ' Aba de NF's( Emitidas)
        '-----------------------------------------------------------------------------
        TabExt_4.Text = "NFe Emitidos"
        ' Mono shows no page when the pages before the selected one are removed: it is selected again.
        TabExtend.SelectedIndex = -1
        TabExtend.SelectedIndex = 0
        '-----------------------------------------------------------------------------
        ' espaço para informações adicionais de cada cliente
        '----------------------------------------------------------------------------
        lblContato.Visible = False
        txtContatoPes.Visible = False
        txtContatoPes.Tag = "Invisivel"
        '-----------------------------------------------------------------------------
        ' espaço para selecionar origem ao cadastrar o cliente
        '----------------------------------------------------------------------------
        pnlGenericoOri.Visible = False
        ' The origin, activity, seller, history, credit limit, price table and branch fields are
        ' each hidden in the same way: the label is hidden, and each input gets Visible = False
        ' and Tag "Invisivel". Some are made visible again further down, depending on flags.
        txtCodOri.Visible = False
        txtCodOri.Tag = "Invisivel"
        txtDesOri.Visible = False
        txtDesOri.Tag = "Invisivel"
        '-----------------------------------------------------------------------------
        ' espaço para selecionar atividade ao cadastrar o cliente
        '----------------------------------------------------------------------------
        lblAtv.Visible = False
        txtCodAtv.Visible = False
        txtCodAtv.Tag = "Invisivel"
        txtNomAtv.Visible = False
        txtNomAtv.Tag = "Invisivel"
        '-----------------------------------------------------------------------------
        ' espaço para o botão de impressao
        '----------------------------------------------------------------------------
        cmdImprime.Visible = False
        ' The print button is hidden but keeps an empty Tag. Its Enabled state is still set later
        ' from the CLIPRT permission.
        cmdImprime.Tag = ""
        '-----------------------------------------------------------------------------
        ' espaço para escolher vendedor
        '----------------------------------------------------------------------------
        lblVendedor_1.Visible = False
        txtCodVend_1.Visible = False
        txtCodVend_1.Tag = "Invisivel"
        txtNomVend_1.Visible = False
        txtNomVend_1.Tag = "Invisivel"
        lblVendedor_2.Visible = False
        txtCodVend_2.Visible = False
        txtCodVend_2.Tag = "Invisivel"
        txtNomVend_2.Visible = False
        txtNomVend_2.Tag = "Invisivel"
        '-----------------------------------------------------------------------------
        ' espaço para escolher historico padrão para contabilidade
        '----------------------------------------------------------------------------
        lblHis.Visible = False
        txtColCodHis.Visible = False
        txtColCodHis.Tag = "Invisivel"
        txtColHisDesc.Visible = False
        txtColHisDesc.Tag = "Invisivel"
        '-----------------------------------------------------------------------------
        ' espaço para definir limite de credito
        '----------------------------------------------------------------------------
        lblLimite.Visible = False
        txtVlrLimite.Visible = False
        txtVlrLimite.Tag = "Invisivel"
        '-----------------------------------------------------------------------------
        ' espaço para definir a tabela de preço
        '----------------------------------------------------------------------------
        lblGenerico_3.Visible = False
        cboTabPreco.Visible = False
        cboTabPreco.Tag = "Invisivel"

        '-----------------------------------------------------------------------------
        ' espaço para definir a filial(StFilial) do cadastro
        '----------------------------------------------------------------------------
        lblGen_19.Visible = False
        cboFilial.Visible = False
        cboFilial.Tag = "Invisivel"
        '
        ReDim mCampoExt(0)
        ' ReDim without Preserve discards any earlier contents and leaves each array with a single
        ' slot at index 0.
        ReDim mCampoExtCon(0)
        '=======================================================
        txtNomAtv.Connect = gConnectSys
        '
        If gFunPegaHabilitacao("TABATV", 0) Then
            ' FlaNoMatch on the activity, origin and carrier lookups follows the TABATV, TABORI
            ' and TABTRA permissions respectively.
            txtNomAtv.FlaNoMatch = True
        Else
            txtNomAtv.FlaNoMatch = False
        End If
        '
        If gFunPegaHabilitacao("CLIPRT", 0) Then
            cmdImprime.Enabled = True
        Else
            cmdImprime.Enabled = False
        End If
        '
        '-----------------------------------------------------------------
        'Tratamento para verificar se a habilitacao da Origem esta ativa
        '-----------------------------------------------------------------
        txtDesOri.Connect = gConnectSys
        '
        If gFunPegaHabilitacao("TABORI", 0) Then
            txtDesOri.FlaNoMatch = True
        Else
            txtDesOri.FlaNoMatch = False
        End If
        '
        '--------------------------------------------------------------------
        'Tratamento para verificar se a habilitacao da TABTRA esta ativa
        '--------------------------------------------------------------------
        txtNomFreCli.Connect = gConnectSys
        '
        If gFunPegaHabilitacao("TABTRA", 0) Then
            txtNomFreCli.FlaNoMatch = True
        Else
            txtNomFreCli.FlaNoMatch = False
        End If
        '
        '------------------------------------------------------------------------
        txtNomVend_0.Connect = gConnectSys
        txtNomVend_1.Connect = gConnectSys
        txtNomVend_2.Connect = gConnectSys
        '------------------------------------------------------------------------
        'Tratamento para o botao de Direito Auditoria
        '------------------------------------------------------------------------
        If gFunPegaHabilitacao("LOGCLI", 0) Then
            ' From here on, four permissions set the main buttons: LOGCLI the operation log,
            ' CLIEXC delete, CLIALT alter and CLIINC add.
            cmdLogOper.Enabled = True
        Else
            cmdLogOper.Enabled = False
        End If
        If gFunPegaHabilitacao("CLIEXC", 0) Then
            cmdExcluir.Enabled = True
        Else
            cmdExcluir.Enabled = False
        End If
        If gFunPegaHabilitacao("CLIALT", 0) Then
            cmdAltera.Enabled = True
        Else
            cmdAltera.Enabled = False
        End If
        If gFunPegaHabilitacao("CLIINC", 0) Then
            cmdAdiciona.Enabled = True
        Else
            cmdAdiciona.Enabled = False
        End If
        '

        If gModoContaContabil Then
            ' In accounting-account mode the history lookup is given a query and its two fields
            ' are shown. Otherwise they are hidden and tagged "Invisivel".
            vSQL = ""
            vSQL = vSQL & "SELECT "
            vSQL = vSQL & "   SeqReg, "
            ' COALESCE keeps a null part from turning the whole text into null. DesHis 'VENDAS'
            ' with a null CodExt shows as 'VENDAS-'.
            vSQL = vSQL & "   COALESCE(DesHis,'') + '-' + COALESCE(CodExt,'') as DesHis, "
            vSQL = vSQL & "   CodHis "
            vSQL = vSQL & "FROM "
            vSQL = vSQL & "   SysHistorico "
            vSQL = vSQL & "WHERE "
            ' A null FlaDesativo counts as active. Only rows flagged for clients are listed,
            ' sorted by the combined description.
            vSQL = vSQL & "   COALESCE(SysHistorico.FlaDesativo,0) = 0 AND "
            vSQL = vSQL & "   FlaCliente = 1  "
            vSQL = vSQL & "ORDER BY "
            vSQL = vSQL & "   DesHis"

            txtColHisDesc.SQL = vSQL
            txtColHisDesc.Connect = gConnectSys
            lblHis.Visible = True
            txtColCodHis.Visible = True
            txtColCodHis.Tag = ""
            txtColHisDesc.Visible = True
            txtColHisDesc.Tag = ""
        Else
            lblHis.Visible = False
            txtColCodHis.Visible = False
            txtColCodHis.Tag = "Invisivel"
            txtColHisDesc.Visible = False
            txtColHisDesc.Tag = "Invisivel"
        End If
        '-------------------------------------------------------------------
        ' Se o parametro de autoincremento estiver ativo, devemos despreza
        ' a digitação na área de código
        '-------------------------------------------------------------------
        If gParCodigoClienteAutoInc Then
            ' Nothing here sets ReadOnly back to False, so the code field keeps its designer
            ' setting when auto-increment is off.
            txtCodCli.ReadOnly = True
        End If
        cboUsuEdt.Items.Add("<<TODOS>>")
        cboUsuAdt.Items.Add("<<TODOS>>")
        cboUsuEdt.Items.Add("sa")
        cboUsuAdt.Items.Add("sa")
        vSQL = "SELECT NomFunc FROM SysFuncionario"
        If gSubOpenDynaset(vDb, vSQL, vRs, 0) Then
            While vRs.Read
                cboUsuEdt.Items.Add(gFunMostra(vRs, "NomFunc", ""))
                cboUsuAdt.Items.Add(gFunMostra(vRs, "NomFunc", ""))
            End While
            vRs.Close()
        End If
        cboUsuAdt.SelectedIndex = 0
        cboUsuEdt.SelectedIndex = 0
        '-----------------------------------------------------------------------------------------
        '   limpa Combo de Gestão
        '-----------------------------------------------------------------------------------------
        cboTabPreco.Items.Clear()
        ' The price table list always starts with "NORMAL" mapped to 0, followed by each
        ' StTipPreco row by name with SeqReg as its value.
        vLista = New ArrayList
        '
        vLista.Add(New ListItem("NORMAL", 0))
        vSQL = "SELECT NomPre, SeqReg FROM StTipPreco ORDER BY NomPre"
        If gSubOpenDynaset(vDb, vSQL, vRs, 0) Then
            While vRs.Read
                vLista.Add(New ListItem(CStr(gFunMostra(vRs, "NomPre", "")), gFunMostra(vRs, "SeqReg", 0)))
            End While
            vRs.Close()
        End If
        ' Binding uses the "Tipo" and "Codigo" properties of ListItem for display text and value.
        cboTabPreco.DataSource = vLista
        cboTabPreco.DisplayMember = "Tipo"
        cboTabPreco.ValueMember = "Codigo"
        ' "NaoProcura" is in Tag only while index 0 is selected, so any handler that reads Tag
        ' during that selection change sees it. Tag is cleared right after.
        cboTabPreco.Tag = "NaoProcura"
        cboTabPreco.SelectedIndex = 0
        cboTabPreco.Tag = ""
        '------------------------------------------------------------------------------------
        If gParCodigoClienteCGC Then
            ' When the client code is the CGC/CPF number itself, the separate CGC/CPF field is
            ' hidden. txtCodCli then takes a 14-digit mask and the CodCgcCpf accessible name.
            lblCGCCPF.Visible = False
            txtCodCgcCpf.Visible = False
            txtCodCli.Mask = "99999999999999"
            txtCodCli.AccessibleName = "CodCgcCpf"
        Else
            lblCGCCPF.Visible = True
            txtCodCgcCpf.Visible = True
            txtCodCgcCpf.Mask = "99999999999999"
            ' Otherwise both fields are shown: CGC/CPF gets the 14-digit mask, and the client code
            ' uses the configured format with the CodCli accessible name.
            txtCodCli.Mask = gParCodigoClienteFormato
            txtCodCgcCpf.AccessibleName = "CodCgcCpf"
            txtCodCli.AccessibleName = "CodCli"
        End If
        '
        ' Conta quantidade de linhas do grid a cada dois segundos
        ' ( só faz pesquisa para ver se foi alterado número de linhas )
        '
        mSubRecount()
        'subirotina que entra na tabela de extensao
        EXT_LoadControls()
        '
        ' Desabilita os botões
        '
        mSubHabTela(False)
        '
        If gFunPegaHabilitacao("CLIPRE", 0) Then
            ' Habilitado botão tabela de preço
            mnFlaTabPre = True
        Else
            mnFlaTabPre = False
        End If
        '
        ' Condição para campo eventos
        '
        vCondicao(0) = "" & _
            "CONVERT(char(8), EveEvento.Data, 112) + " & _
            "' ' + CONVERT(char(12), EveEvento.Data, 114)" & _
            " + RIGHT('000000000', 8 - datalength(RTRIM(CONVERT(char(8), EveEvento.SeqReg)))) + " & _
            "RTRIM(CONVERT(char(8), EveEvento.SeqReg)) "
        '
        vOrderAsc(0) = "EveEvento.Data DESC, EveEvento.SeqReg DESC "
        '
        vOrderDes(0) = "EveEvento.Data ASC, EveEvento.SeqReg ASC "
        '
        ' Condição para campo Orçamentos
        '
        vCondOrca = "" & _
            "COALESCE(CONVERT(char(8), StMovpedVenda.DtaEnt, 112), '00000000') +  " & _
            "RIGHT('000000000', 8 - datalength(RTRIM(CONVERT(char(8), StMovpedVenda.SeqReg)))) + " & _
            "RTRIM(CONVERT(char(8), StMovpedVenda.SeqReg)) " & _
            "+ RIGHT('000', 3 - datalength(RTRIM(CONVERT(char(8), " & _
            "999 - COALESCE(StMovItemPed.SeqOrdDoc,0))))) " & _
            "+ RTRIM(CONVERT(char(8), " & _
            "999 - COALESCE(StMovItemPed.SeqOrdDoc,0))) "
        '
        vOrderAscOrca = _
           "StMovpedVenda.DtaEnt DESC,  StMovpedVenda.SeqReg DESC, " & _
           "999 - COALESCE(StMovItemPed.SeqOrdDoc,0) DESC"
        '
        vOrderDesOrca = _
           "StMovpedVenda.DtaEnt ASC,   StMovpedVenda.SeqReg ASC,  " & _
           "999 - COALESCE(StMovItemPed.SeqOrdDoc,0) ASC"
        '------------------------------------------------------------------------------------------
        ' Transação para trazer todos dados adicionais
        '------------------------------------------------------------------------------------------
        ' Verifica quantos campos do grid de contatos
        '------------------------------------------------------------------------------------------
        vSQL = "" & _
            "SELECT Count(*) AS Qtde FROM SysDadosAdic WHERE NomTab = " & _
                             "'StContato' AND Tipo <> 'Combo' "
        '
        If gSubOpenDynaset(vDb, vSQL, vRs, 0) Then
            If vRs.Read Then
                ' There are 13 fixed contact columns, plus one for each non-combo extra field of
                ' StContato. With 3 extra fields intTotCpo is 16, and ReDim gives slots 0 to 16: 0
                ' to 12 fixed, 13 to 15 extra.
                intTotCpo = 13 + gFunMostra(vRs, "Qtde", 0)
            End If
            vRs.Close()
        End If
        '
        ' relação de campos do grid de contatos
        '
        ReDim vCpoContato(intTotCpo)

        ' The fixed columns are filled in this order, from index 0 to 12. Tamanho is the column
        ' width, and Formato is set only where a format is needed.
        vCont = 0
        vCpoContato(vCont).Campo = "Trat"
        vCpoContato(vCont).Nome = "Trat"
        vCpoContato(vCont).Tamanho = 840

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "Nome"
        vCpoContato(vCont).Nome = "Contato"
        vCpoContato(vCont).Tamanho = 2040

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "Cargo"
        vCpoContato(vCont).Nome = "Cargo"
        vCpoContato(vCont).Tamanho = 1440

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "Depto"
        vCpoContato(vCont).Nome = "Depto"
        vCpoContato(vCont).Tamanho = 1440

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "Telefone"
        vCpoContato(vCont).Nome = "Telefone"
        vCpoContato(vCont).Tamanho = 2040

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "Fax"
        vCpoContato(vCont).Nome = "Fax"
        vCpoContato(vCont).Tamanho = 1560

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "EMail"
        vCpoContato(vCont).Nome = "EMail"
        vCpoContato(vCont).Tamanho = 1920

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "Obs"
        vCpoContato(vCont).Nome = "Obs"
        vCpoContato(vCont).Tamanho = 2400

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "UserIDAdd"
        vCpoContato(vCont).Nome = "Usu.Adic"
        vCpoContato(vCont).Tamanho = 960
        vCpoContato(vCont).Formato = "dd/MM/yy hh:mm"

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "DtaAdt"
        vCpoContato(vCont).Nome = "Dta.Adic"
        vCpoContato(vCont).Tamanho = 960
        vCpoContato(vCont).Formato = "dd/MM/yy hh:mm"

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "DtaEdt"
        vCpoContato(vCont).Nome = "Dta.Edit"
        vCpoContato(vCont).Tamanho = 960
        vCpoContato(vCont).Formato = "dd/MM/yy hh:mm"

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "UserID"
        vCpoContato(vCont).Nome = "Usu.Edit"
        vCpoContato(vCont).Tamanho = 960
        vCpoContato(vCont).Formato = "dd/MM/yy hh:mm"

        vCont = vCont + 1
        vCpoContato(vCont).Campo = "NomeRel"
        vCpoContato(vCont).Nome = "Ligado a"
        vCpoContato(vCont).Tamanho = 2400
        vCpoContato(vCont).Formato = ""
        ' After this step vCont is 13, the first slot for the extra fields read next.
        vCont = vCont + 1

        ' This query returns the same rows that were counted above, one per slot reserved after
        ' the fixed columns.
        vSQL = "" & _
            "SELECT * FROM SysDadosAdic WHERE NomTab = " & _
            "'StContato' AND Tipo <> 'Combo' "
        '
        If gSubOpenDynaset(vDb, vSQL, vRs, 0) Then
            While vRs.Read
                ' The column name is the table and field joined with a dot, such as StContato
                ' followed by the NomCampo value, trimmed on both sides.
                vCpoContato(vCont).Campo = _
                    Trim(CStr(gFunMostra(vRs, "NomTab", ""))) & "." & _
                    Trim(CStr(gFunMostra(vRs, "NomCampo", "")))
                '
                vCpoContato(vCont).Nome = _
                    Trim(CStr(gFunMostra(vRs, "Descricao", "")))
                '
                If gFunMostra(vRs, "Tipo", 0) = 0 Then '  Texto
                    ' Text fields get 120 width units per character of Comp, so Comp 15 gives
                    ' 1800. Types 1 to 6 get fixed widths and formats, and any other Tipo keeps
                    ' the defaults.
                    vCpoContato(vCont).Tamanho = _
                        120 * gFunMostra(vRs, "Comp", 0)
                ElseIf gFunMostra(vRs, "Tipo", 0) = 1 Then '  Data
                    vCpoContato(vCont).Tamanho = 960
                    vCpoContato(vCont).Formato = "dd/MM/yy"
                ElseIf gFunMostra(vRs, "Tipo", 0) = 2 Then ' Decimal
                    vCpoContato(vCont).Tamanho = 960
                    vCpoContato(vCont).Formato = "0.0000"
                ElseIf gFunMostra(vRs, "Tipo", 0) = 3 Then ' Inteiro
                    vCpoContato(vCont).Tamanho = 240
                    vCpoContato(vCont).Formato = "0"
                ElseIf gFunMostra(vRs, "Tipo", 0) = 4 Then ' Combo
                    vCpoContato(vCont).Tamanho = 2400
                    vCpoContato(vCont).Formato = "combo"
                ElseIf gFunMostra(vRs, "Tipo", 0) = 5 Then ' Telefone
                    vCpoContato(vCont).Tamanho = 600
                    vCpoContato(vCont).Formato = "@@/@@"
                ElseIf gFunMostra(vRs, "Tipo", 0) = 6 Then ' Celular
                    vCpoContato(vCont).Tamanho = 840
                    vCpoContato(vCont).Formato = "@@/@@@@"
                End If
                ' vCont advances for every row, so each extra field keeps its own slot whatever
                ' its type.
                vCont = vCont + 1
            End While
            vRs.Close()
        End If
        '
        ' Vetor contendo as colunas a serem exibidas (cuidado pois alguns
        ' campos podem conter mais de uma coluna do grid, ex: combos
        ' ou campos auxiliares do grid);
        '
        ReDim vColContato(7)

        ' vColContato has slots 0 to 7. Slots 0 to 6 take the fields shown in the grid, in this
        ' display order, found by name through mFunBuscaCampo. Slot 7 stays at its default.
        vColContato(0) = vCpoContato(mFunBuscaCampo("Nome", "ConCpo"))
        vColContato(1) = vCpoContato(mFunBuscaCampo("Telefone", "ConCpo"))
        vColContato(2) = vCpoContato(mFunBuscaCampo("Fax", "ConCpo"))
        vColContato(3) = vCpoContato(mFunBuscaCampo("Depto", "ConCpo"))
        vColContato(4) = vCpoContato(mFunBuscaCampo("Cargo", "ConCpo"))
        vColContato(5) = vCpoContato(mFunBuscaCampo("EMail", "ConCpo"))
        vColContato(6) = vCpoContato(mFunBuscaCampo("Obs", "ConCpo"))
        '
        '
        ' Monta o grid de contato
        '
        gSubMontaGridCont()
        ' The connection is closed only on this normal path, after the grid is built.
        vDb.Close()
    End Sub
#End Region
#Region "Tratamento de tecla entre controles"
#Region "Tratamento do objeto foco"
    ' Tratamento para todos objetos que podem  receber foco
    '  Rotinas executadas quando um objeto recebe Foco
    '  Monta o começo da Linha status com o nome do objeto
    '
    Public Sub mSub_AddHandlerGotFocus(ByVal vObj As Object)
        ' Walks the control tree depth first from the container passed in. The container is
        ' late-bound, so any object with a Controls collection can be passed. AddHandler adds a
        ' new subscription on every call, so each container should be processed once.
        Dim vCt1 As Control
        '
        For Each vCt1 In vObj.Controls
            ' Only text boxes, combo boxes, numeric up-downs, date pickers and masked text boxes
            ' get handlers. Every other control is treated as a possible container and searched.
            If TypeOf vCt1 Is TextBox Or TypeOf vCt1 Is ComboBox _
            Or TypeOf vCt1 Is NumericUpDown Or TypeOf vCt1 Is DateTimePicker _
            Or TypeOf vCt1 Is System.Windows.Forms.MaskedTextBox Then

                ' Every matching control reports focus to mSubControlFocus, so combo boxes get
                ' only this handler.
                AddHandler vCt1.GotFocus, AddressOf mSubControlFocus
                '
                If TypeOf vCt1 Is TextBox Then
                    ' Text, masked and numeric inputs also get Enter and MouseUp handlers. Date
                    ' pickers get Enter only.
                    AddHandler vCt1.Enter, AddressOf mSubControlEnter
                    AddHandler vCt1.MouseUp, AddressOf mSubControlMouseUP
                ElseIf TypeOf vCt1 Is System.Windows.Forms.MaskedTextBox Or TypeOf vCt1 Is NumericUpDown Then
                    AddHandler vCt1.Enter, AddressOf mSubControlEnter
                    AddHandler vCt1.MouseUp, AddressOf mSubControlMouseUP

                ElseIf TypeOf vCt1 Is Button Then
                    AddHandler vCt1.Enter, AddressOf mSubControlEnter
                ElseIf TypeOf vCt1 Is DateTimePicker Then
                    AddHandler vCt1.Enter, AddressOf mSubControlEnter
                End If
                '
            Else
                ' Panels, group boxes, tab controls and their pages are searched recursively.
                ' Controls that matched above are not searched for children.
                mSub_AddHandlerGotFocus(vCt1)
            End If
        Next vCt1
    End Sub
#End Region
#End Region
#End Region
End Class
