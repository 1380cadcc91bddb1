Imports System.Data.SqlClient

''' <summary>
''' The customer registration panel is the same on the customer screen (frmCLICadastraMDI) and on
''' the invoice screen's customer tabs (frmMatCadNotaVenda): the same control names hold the same
''' StCliente / StClienteEnd columns. These routines fill, clear and log that panel on whichever
''' form is passed; each form calls them from its own mSubMostraTelaCliente, mSubLimpaTelaCliente
''' and mSubGravaLogCliente. A control a form does not have is skipped.
''' </summary>
Module modCliTela

    ''' <summary>
    ''' Control name and StCliente column of each field of the panel. txtCodCli is handled apart,
    ''' because it holds CodCli or, with gParCodigoClienteCGC, the CNPJ/CPF.
    ''' </summary>
    Private ReadOnly mCamposCliente(,) As String = { _
        {"txtNomCli", "NomCli"}, {"txtRazSoc", "RazSoc"}, {"txtCodCgcCpf", "CodCgcCpf"}, _
        {"txtEndLog", "EndLog"}, {"txtEndNom", "EndNom"}, {"txtEndNum", "EndNum"}, _
        {"txtEndBai", "EndBai"}, {"txtEndCid", "EndCid"}, {"txtEndUF", "EndUF"}, _
        {"txtEndCEP", "EndCEP"}, {"txtEndPai", "EndPai"}, {"txtCodPai", "CodPais"}, _
        {"txtDDD", "DDD"}, {"txtNumTel", "NumTel"}, {"txtNumFax", "NumFax"}, _
        {"txtCodReg", "CodReg"}, {"txtEMail", "Email"}, {"txtHomePage", "HomePage"}, _
        {"txtSuframa", "Suframa"}, {"txtObs", "Obs"}, {"txtObsCom", "ObsCom"}, _
        {"txtCodFre", "CodFre"}, {"txtCodFreCli", "CodFre"}, {"txtCodAtv", "CodAtv"}, _
        {"txtCodOri", "CodOri"}, {"txtVlrLimite", "VlrLimite"}, {"cboRegTrib", "FlaRegTrib"}, _
        {"chkFlaRest", "FlaRest"}}

    ''' <summary>
    ''' StClienteEnd columns of the delivery (EN, suffix _ent) and billing (CB, suffix _cob)
    ''' addresses.
    ''' </summary>
    Private ReadOnly mCamposEndereco(,) As String = { _
        {"txtRazSoc", "RazSoc"}, {"txtCodCgcCpf", "CodCgcCpf"}, {"txtEndLog", "EndLog"}, _
        {"txtEndNom", "EndNom"}, {"txtEndNum", "EndNum"}, {"txtEndBai", "EndBai"}, _
        {"txtEndCid", "EndCid"}, {"txtEndUF", "EndUF"}, {"txtEndCEP", "EndCEP"}, _
        {"txtNumTel", "NumTel"}, {"txtNumFax", "NumFax"}, {"txtCodReg", "CodInscEst"}}

    Private Function mFunControle(ByVal vForm As Form, ByVal vNome As String) As Control
        Dim vAchou() As Control = vForm.Controls.Find(vNome, True)
        If vAchou.Length = 0 Then Return Nothing
        Return vAchou(0)
    End Function

    ''' <summary>
    ''' Puts a column value in a control of the panel, by control type.
    ''' </summary>
    Private Sub mSubPoeValor(ByVal vCtl As Control, ByVal vValor As Object)
        If vCtl Is Nothing Then Exit Sub
        If TypeOf vCtl Is MaskedTextBox Then
            ' CNPJ/CPF boxes take the dynamic CNPJ/CPF mask; the others keep their own.
            gSubSetValor_masked(vCtl, vValor & "", InStr(vCtl.Name, "CgcCpf") > 0 Or (vCtl.Name = "txtCodCli" And gParCodigoClienteCGC))
        ElseIf TypeOf vCtl Is NumericUpDown Then
            CType(vCtl, NumericUpDown).Value = IIf(IsNumeric(vValor) And Not TypeOf vValor Is String, vValor, Val(vValor & ""))
        ElseIf TypeOf vCtl Is ComboBox Then
            CType(vCtl, ComboBox).SelectedIndex = IIf(Val(vValor & "") < CType(vCtl, ComboBox).Items.Count, Val(vValor & ""), -1)
        ElseIf TypeOf vCtl Is CheckBox Then
            CType(vCtl, CheckBox).Checked = (Val(vValor & "") <> 0)
        Else
            ' The lookups keep their search quiet while text is set from code.
            Dim vTag As Object = vCtl.Tag
            vCtl.Tag = "NaoProcura"
            vCtl.Text = vValor & ""
            vCtl.Tag = vTag
        End If
    End Sub

    ''' <summary>
    ''' The value of a control of the panel as it would be saved.
    ''' </summary>
    Private Function mFunPegaValor(ByVal vCtl As Control) As String
        If TypeOf vCtl Is MaskedTextBox Then
            Return Trim(gFunGetValor_masked(vCtl))
        ElseIf TypeOf vCtl Is NumericUpDown Then
            Return Trim(Str(CType(vCtl, NumericUpDown).Value))
        ElseIf TypeOf vCtl Is ComboBox Then
            Return Trim(Str(CType(vCtl, ComboBox).SelectedIndex))
        ElseIf TypeOf vCtl Is CheckBox Then
            Return IIf(CType(vCtl, CheckBox).Checked, "1", "0")
        End If
        Return Trim(vCtl.Text)
    End Function

    ''' <summary>
    ''' Shows customer vCodCli (StCliente.SeqReg) with its delivery and billing addresses on the
    ''' panel of vForm and returns its activity in vSeqAtv. A customer that is not found leaves
    ''' the panel cleared and vCodCli at 0.
    ''' </summary>
    Public Sub gSubMostraTelaCliente(ByVal vForm As Form, ByRef vCodCli As Integer, ByRef vSeqAtv As Integer)
        Dim cn As SqlConnection
        Dim rs As SqlDataReader
        Dim i As Integer
        Dim vAchou As Boolean = False

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        Dim cmd As New SqlCommand("SELECT StCliente.*, SysFrete.FreNom FROM StCliente LEFT JOIN SysFrete ON SysFrete.CodFre = StCliente.CodFre WHERE StCliente.SeqReg = @SeqCli", cn)
        cmd.Parameters.AddWithValue("@SeqCli", vCodCli)
        rs = cmd.ExecuteReader()
        If rs.Read Then
            vAchou = True
            For i = 0 To UBound(mCamposCliente, 1)
                mSubPoeValor(mFunControle(vForm, mCamposCliente(i, 0)), gFunMostra(rs, mCamposCliente(i, 1), ""))
            Next
            If gParCodigoClienteCGC Then
                mSubPoeValor(mFunControle(vForm, "txtCodCli"), gFunMostra(rs, "CodCgcCpf", ""))
            Else
                mSubPoeValor(mFunControle(vForm, "txtCodCli"), gFunMostra(rs, "CodCli", ""))
            End If
            mSubPoeValor(mFunControle(vForm, "txtNomFreCli"), gFunMostra(rs, "FreNom", ""))
            vSeqAtv = gFunMostra(rs, "SeqAtv", 0)
        End If
        rs.Close()

        If Not vAchou Then
            cn.Close()
            gSubLimpaTelaCliente(vForm, vCodCli, vSeqAtv, False)
            Exit Sub
        End If

        ' Addresses: a type with no row leaves its tab empty.
        For Each vTipo As String In New String() {"EN", "CB"}
            Dim vSufixo As String = IIf(vTipo = "EN", "_ent", "_cob")
            For i = 0 To UBound(mCamposEndereco, 1)
                mSubPoeValor(mFunControle(vForm, mCamposEndereco(i, 0) & vSufixo), "")
            Next
            cmd = New SqlCommand("SELECT * FROM StClienteEnd WHERE SeqCli = @SeqCli AND TipEnd = @TipEnd", cn)
            cmd.Parameters.AddWithValue("@SeqCli", vCodCli)
            cmd.Parameters.AddWithValue("@TipEnd", vTipo)
            rs = cmd.ExecuteReader()
            If rs.Read Then
                For i = 0 To UBound(mCamposEndereco, 1)
                    mSubPoeValor(mFunControle(vForm, mCamposEndereco(i, 0) & vSufixo), gFunMostra(rs, mCamposEndereco(i, 1), ""))
                Next
            End If
            rs.Close()
        Next
        cn.Close()
    End Sub

    ''' <summary>
    ''' Clears the panel of vForm (fields and both addresses) and zeroes vCodCli and vSeqAtv. With
    ''' vFlaMantemCodigo the customer code box keeps what was typed in it.
    ''' </summary>
    Public Sub gSubLimpaTelaCliente(ByVal vForm As Form, ByRef vCodCli As Integer, ByRef vSeqAtv As Integer, ByVal vFlaMantemCodigo As Boolean)
        Dim i As Integer

        For i = 0 To UBound(mCamposCliente, 1)
            mSubPoeValor(mFunControle(vForm, mCamposCliente(i, 0)), "")
        Next
        mSubPoeValor(mFunControle(vForm, "txtNomFreCli"), "")
        If Not vFlaMantemCodigo Then mSubPoeValor(mFunControle(vForm, "txtCodCli"), "")
        For i = 0 To UBound(mCamposEndereco, 1)
            mSubPoeValor(mFunControle(vForm, mCamposEndereco(i, 0) & "_ent"), "")
            mSubPoeValor(mFunControle(vForm, mCamposEndereco(i, 0) & "_cob"), "")
        Next
        vCodCli = 0
        vSeqAtv = 0
    End Sub

    ''' <summary>
    ''' Compares the panel of vForm with the stored customer vCodCli and writes one LogOperacao
    ''' line per changed field (old and new value). vFlaAlt becomes True when something changed;
    ''' it is left as it was otherwise.
    ''' </summary>
    Public Sub gSubGravaLogCliente(ByVal vForm As Form, ByVal vCodCli As Integer, ByRef vFlaAlt As Boolean)
        Dim cn As SqlConnection
        Dim rs As SqlDataReader
        Dim vCtl As Control
        Dim vOld As Object
        Dim vNew As String
        Dim vCodDoc As String
        Dim vDescr As String
        Dim i As Integer
        Dim vCampos As New List(Of String())

        If vCodCli <= 0 Then Exit Sub

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        Dim cmd As New SqlCommand("SELECT * FROM StCliente WHERE SeqReg = @SeqCli", cn)
        cmd.Parameters.AddWithValue("@SeqCli", vCodCli)
        rs = cmd.ExecuteReader()
        If rs.Read Then
            vCodDoc = gFunMostra(rs, IIf(gParCodigoClienteCGC, "CodCgcCpf", "CodCli"), "") & ""
            vDescr = "Alteração do Cliente " & gFunMostra(rs, "NomCli", "")
            For i = 0 To UBound(mCamposCliente, 1)
                vCtl = mFunControle(vForm, mCamposCliente(i, 0))
                ' With gParCodigoClienteCGC the CNPJ/CPF is typed in txtCodCli (its own box is hidden).
                If gParCodigoClienteCGC And mCamposCliente(i, 0) = "txtCodCgcCpf" Then vCtl = mFunControle(vForm, "txtCodCli")
                If vCtl IsNot Nothing Then
                    vOld = gFunMostra(rs, mCamposCliente(i, 1), "")
                    ' Stored numbers are written as Str writes the control's, with a point.
                    vOld = Trim(If(IsNumeric(vOld) And Not TypeOf vOld Is String, Str(vOld), vOld & ""))
                    vNew = mFunPegaValor(vCtl)
                    ' Numbers compare by value, so 10 and 10.00 are the same.
                    If IIf(IsNumeric(vOld) And IsNumeric(vNew) And (TypeOf vCtl Is NumericUpDown Or TypeOf vCtl Is ComboBox Or TypeOf vCtl Is CheckBox), Val(vOld) <> Val(vNew), vOld <> vNew) Then
                        vCampos.Add(New String() {mCamposCliente(i, 1), vOld, vNew})
                    End If
                End If
            Next
        End If
        rs.Close()
        cn.Close()

        For Each vCampo As String() In vCampos
            mSubGravaLog("StCliente", "ALT", vDescr, vCodDoc, vCodCli, vCampo(0), vCampo(1), vCampo(2))
            vFlaAlt = True
        Next
    End Sub

End Module
