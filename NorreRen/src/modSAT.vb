''' <summary>
''' Exchange with the SAT (CF-e) middleware through files: the sale request is dropped as
''' &lt;Path&gt;\REQ\SATnnnnnn.REQ (gFunTransmiteSAT) and the middleware answers in
''' &lt;Path&gt;\RESP\SATnnnnnn.RES with the EnviarDadosVenda fields separated by "|":
''' numeroSessao|EEEEE|CCCC|mensagem|cod|mensagemSEFAZ|arquivoCFeSAT|timeStamp|chaveConsulta|
''' valorTotalCFe|CPFCNPJValue|assinaturaQRCODE. EEEEE 06000 means the CF-e was issued.
''' </summary>
Module modSAT

    ' Seconds to wait for the middleware's answer.
    Private Const mcSAT_Espera As Integer = 60

    Private mRandSessao As New Random

    ''' <summary>
    ''' A new six-digit session number for the next request.
    ''' </summary>
    Public Function SAT_GeraSessao() As String
        Return Format(mRandSessao.Next(100000, 1000000), "000000")
    End Function

    ''' <summary>
    ''' Waits for the answer file vArqRes of session vSessao and returns it in vResposta. True when
    ''' the CF-e was issued (06000); otherwise False with the meaning of the return code in vMsgErro.
    ''' Without an answer in time vResposta is "|ESYNC|" (middleware not running).
    ''' </summary>
    Public Function SAT_ReceberDadosVenda(ByVal vArqRes As String, ByRef vResposta As String, ByRef vMsgErro As String, ByVal vSessao As String) As Boolean
        Dim vLimite As Date = Now.AddSeconds(mcSAT_Espera)
        Dim vTexto As String = ""
        Dim vCampos() As String

        vResposta = ""
        Do While Not IO.File.Exists(vArqRes)
            If Now > vLimite Then
                vResposta = "|ESYNC|"
                vMsgErro = "SAT: sem resposta em " & mcSAT_Espera & " segundos"
                Return False
            End If
            Threading.Thread.Sleep(250)
            Application.DoEvents()
        Loop

        ' The middleware may still be writing the file: read it once it can be opened.
        Do
            Try
                vTexto = Trim(IO.File.ReadAllText(vArqRes))
                Exit Do
            Catch ex As IO.IOException
                If Now > vLimite Then
                    vMsgErro = "SAT: " & ex.Message
                    Return False
                End If
                Threading.Thread.Sleep(250)
            End Try
        Loop
        vTexto = Replace(Replace(vTexto, vbCr, ""), vbLf, "")

        vCampos = Split(vTexto, "|")
        vResposta = vTexto
        If vCampos.Length > 1 AndAlso Trim(vCampos(0)) = Trim(vSessao) AndAlso vCampos(1) = "06000" Then Return True

        If vCampos.Length > 1 Then vMsgErro = "SAT: " & SAT_MsgRejeicaoVenda(vCampos(1)) Else vMsgErro = "SAT: resposta inválida"
        Return False
    End Function

    ''' <summary>
    ''' Meaning of the EnviarDadosVenda return code (EEEEE) or of the CF-e rejection code (CCCC).
    ''' </summary>
    Public Function SAT_MsgRejeicaoVenda(ByVal vCodigo As String) As String
        Select Case Trim(vCodigo)
            Case "06000" : Return "Emitido com sucesso"
            Case "06001" : Return "Código de ativação inválido"
            Case "06002" : Return "SAT ainda não ativado"
            Case "06003" : Return "SAT não vinculado ao AC"
            Case "06004" : Return "Vinculação do AC não confere"
            Case "06005" : Return "Tamanho do CF-e-SAT superior a 1.500KB"
            Case "06006" : Return "SAT bloqueado pelo contribuinte"
            Case "06007" : Return "SAT bloqueado pela SEFAZ"
            Case "06008" : Return "SAT bloqueado por falta de comunicação"
            Case "06009" : Return "SAT bloqueado, código de ativação incorreto"
            Case "06010" : Return "Erro de validação do conteúdo"
            Case "06098" : Return "SAT em processamento. Tente novamente."
            Case "06099" : Return "Erro desconhecido na emissão"
            Case "1999" : Return "Rejeição: Erro não catalogado"
            Case Else : Return "Rejeição código " & Trim(vCodigo)
        End Select
    End Function

End Module
