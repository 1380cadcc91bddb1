' Sends electronic invoice documents by e-mail, one message per address in a ';'-separated list,
' using SMTP settings that gFunPegaRegistro reads for the company in gnSeqEmp. mSubEnviaEmail
' handles a sale note. For an active note it renders the PDF once, then attaches the authorized
' XML, any correction-event XMLs and the PDF. For a cancelled note it attaches only the
' cancellation XML. mSubEnviaEmailCCe sends the XML of a single correction event and reports the
' outcome as a Boolean. Both methods set gnSeqEmp and the connection globals, call
' gSubAbreDatabase and then query gDbSys, and the later lookups depend on that order. Option
' Compare Text makes every string test here case-insensitive.
Option Compare Text

Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Security
Imports Ionic.Zip.ZipFile
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Web.Services
Imports System.Net.Mail
Imports NorreRen.modNFE
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports NorreRen.modGlobal
Imports NorreRen.modDB
Imports NorreRen.modGL
Imports System.Drawing.Printing
Imports util

Partial Public Class modEnvia

#Region "Declaracoes"

#End Region


#Region "PDF"

    ''' <summary>
    ''' Checks the address and mail settings, opens the database with the given login, and loads the
    ''' issuer name and the note row for vSeqReg. It then branches on the note's cancelled flag. On
    ''' the first missing setting or file it shows a message box and returns. A failed send is shown
    ''' and the loop moves on to the next address.
    ''' </summary>
    Public Sub mSubEnviaEmail(ByVal vEMail As String, ByVal vServer As String, ByVal vDataBase As String, ByVal vLogin As String, ByVal vSenha As String, ByVal vSeqReg As Integer, Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0)

        ' gnSeqEmp decides whose settings and issuer name are read. It takes the store code when
        ' vSeqEmp_loja is nonzero and the company number otherwise, so arguments (1, 5) read store
        ' 5.
        If vSeqEmp_loja = 0 Then
            ' EMPRESA MATRIZ
            gnSeqEmp = vSeqEmp
        Else
            ' VERIFICA SE TEM LOJA
            gnSeqEmp = vSeqEmp_loja
        End If

        ' Under Option Compare Text a stored "s" counts the same as "S" in the tests against this
        ' flag.
        Dim FlaSmtpOutlook As String = gFunPegaRegistro("SMTP_Outlook", "", gnSeqEmp)
        Dim SMTP_SERVER As String = gFunPegaRegistro("SMTP_SERVER", "", gnSeqEmp)
        Dim SMTP_PORT As String = gFunPegaRegistro("SMTP_PORT", "", gnSeqEmp)
        Dim SMTP_LOGIN As String = gFunPegaRegistro("SMTP_LOGIN", "", gnSeqEmp)
        Dim SMTP_SENHA As String = gFunPegaRegistro("SMTP_SENHA", "", gnSeqEmp)
        Dim SMTP_SSL As String = gFunPegaRegistro("SMTP_SSL", "0", gnSeqEmp)
        ' This flag is always read for company 1, whatever gnSeqEmp holds. When it equals 1, a
        ' footer is appended to the active-note body.
        mnFlaPrtSYDEVIK = gFunPegaRegistro("FlaPrtSysRod", "1", 1)
        Dim EMAIL_FROM As String = gFunPegaRegistro("EMAIL_FROM", "", gnSeqEmp)

        Dim vRazSoc As String = ""
        Dim vNomCli As String = ""
        Dim vChaveAcesso As String = ""
        Dim vCodNot As String = ""
        Dim vAssunto As String = ""
        Dim vEmailBody As String = ""
        Dim vFlaCanc As Boolean = False
        Dim aDestinaArqEvento(0) As String
        Dim U As String
        Dim dbPesquisa As SqlClient.SqlDataReader = Nothing

        ' A blank or all-space address stops the method before any database or file work.
        If Trim(vEMail) = "" Then
            MsgBox("Email não preenchido")
            Exit Sub
        End If

        ' Server, login and sender are required only when the flag is not "S". If any of them is
        ' empty, the parameter dialog opens on its e-mail tab and the values are read again. If
        ' they are still empty, the method returns without a message.
        If FlaSmtpOutlook <> "S" Then
            If SMTP_SERVER = "" Or SMTP_LOGIN = "" Or EMAIL_FROM = "" Then
                MsgBox("Servidor de E-Mail não configurado, entre na opção - Tabelas, Parametros de NFe, aba EMail e entre com os dados do servidor de E-Mail.")
                Using vfrmParametro As New frmParametro()
                    vfrmParametro.TabControl1.SelectedTab = vfrmParametro.TabPage3
                    vfrmParametro.ShowDialog()
                End Using
                SMTP_SERVER = gFunPegaRegistro("SMTP_SERVER", "", gnSeqEmp)
                SMTP_PORT = gFunPegaRegistro("SMTP_PORT", "", gnSeqEmp)
                SMTP_LOGIN = gFunPegaRegistro("SMTP_LOGIN", "", gnSeqEmp)
                SMTP_SENHA = gFunPegaRegistro("SMTP_SENHA", "", gnSeqEmp)
                SMTP_SSL = gFunPegaRegistro("SMTP_SSL", "0", gnSeqEmp)
                EMAIL_FROM = gFunPegaRegistro("EMAIL_FROM", "", gnSeqEmp)
                If SMTP_SERVER = "" Or SMTP_LOGIN = "" Or EMAIL_FROM = "" Then
                    Exit Sub
                End If
            End If
        End If

        ' The connection globals must be set before gSubAbreDatabase is called, because every
        ' query below runs on gDbSys afterwards.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase
        gSubAbreDatabase()
        ' verifica se tem loja
        U = ""

        ' Str on a positive number adds a leading space, so Str(5) gives " 5", and the SQL text
        ' accepts that spacing.
        If vSeqEmp_loja = 0 Then
            ' EMPRESA MATRIZ
            U = U + "SELECT "
            U = U + "   A.RazSoc "
            U = U + "FROM "
            U = U + "   SysEmpresa A "
            U = U + "WHERE "
            U = U + "   A.SeqReg = " & Str(gnSeqEmp) & " "
        Else
            ' VERIFICA SE TEM LOJA
            U = U + "SELECT "
            U = U + "   A.RazSoc "
            U = U + "FROM "
            U = U + "   SysEmpresa_loja A "
            U = U + "WHERE "
            U = U + "   A.CodLoj = " & Str(gnSeqEmp) & " "
        End If

        ' If no issuer row is found, vRazSoc stays empty and the subject, body and signature carry
        ' a blank name.
        If gSubOpenDynaset(gDbSys, U, dbPesquisa) Then
            If dbPesquisa.Read Then
                vRazSoc = gFunMostra(dbPesquisa, "RazSoc", "")
            End If
            dbPesquisa.Close()
        End If

        ' The LEFT JOIN keeps the note even when no customer matches, and vNomCli is then left
        ' empty.
        U = ""
        U = U + "SELECT "
        U = U + "   C.NomCli, "
        U = U + "   A.CodNot, "
        U = U + "   A.FlaCanc, "
        U = U + "   A.ChaveAcesso "
        U = U + "FROM "
        U = U + "   StMovNotaVda A "
        U = U + "   LEFT JOIN StCliente C "
        U = U + "      ON C.SeqReg = A.SeqCli "
        U = U + "WHERE "
        U = U + "   A.SeqReg = " & Trim(vSeqReg) & " "

        If gSubOpenDynaset(gDbSys, U, dbPesquisa) Then
            If dbPesquisa.Read Then
                vNomCli = gFunMostra(dbPesquisa, "NomCli", "")
                vCodNot = gFunMostra(dbPesquisa, "CodNot", "")
                vChaveAcesso = gFunMostra(dbPesquisa, "ChaveAcesso", "")
                ' Only a stored value of 1 marks the note as cancelled. Any other value, or no
                ' note row at all, takes the active-note path.
                If gFunMostra(dbPesquisa, "FlaCanc", 0) = 1 Then
                    vFlaCanc = True
                Else
                    vFlaCanc = False
                End If
            End If
            dbPesquisa.Close()
        End If

        ' vPath is the root of both the PDF and the Autorizados folders used below.
        Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        Dim vPathPDF As String = gFunPegaRegistro("PathPDF", "", 1)

        If vFlaCanc = False Then
            'manda email
            Dim vArquivoXML As String = vChaveAcesso & "-nfe.xml"
            Dim vArquivoPDF As String = vChaveAcesso & "-nfe.pdf"

            '------------------------------------------------------------------------
            Dim vArquivoEvento As String

            ' The array starts with one empty slot. Each event row grows it by one and fills the
            ' slot just below the new top. After n rows, indexes 0 to n-1 hold names and the top
            ' slot stays empty, which matches the bound of the attach loop.
            aDestinaArqEvento = New String(0) {}


            U = ""
            U = U + "SELECT "
            U = U + "   A.ChaveAcesso, "
            U = U + "   B.* "
            U = U + "FROM "
            U = U + "   StMovNotaVdaEvento B "
            U = U + "   LEFT JOIN StMovNotaVda A ON A.SeqReg = B.SeqRegNFe  "
            U = U + "WHERE "
            U = U + "   B.SeqRegNFe = " & Trim(vSeqReg) & " "

            If gSubOpenDynaset(gDbSys, U, dbPesquisa) Then
                Do While dbPesquisa.Read
                    ReDim Preserve aDestinaArqEvento(UBound(aDestinaArqEvento) + 1)
                    ' The event file stem is the key followed by the two-digit sequence, so
                    ' sequence 3 gives K03 and the file is K03-procCCeNFe.xml.
                    vArquivoEvento = gFunMostra(dbPesquisa, "ChaveAcesso", "") + Format(gFunMostra(dbPesquisa, "nSeqEvento", 0), "00")
                    aDestinaArqEvento(UBound(aDestinaArqEvento) - 1) = vArquivoEvento & "-procCCeNFe.xml"
                Loop
                dbPesquisa.Close()
            End If
            '------------------------------------------------------------------------


            'Verifica se o arquivo PDF ja existe, se existir nao grava novamente 
            If Dir(vPath & "\PDF\" & vArquivoPDF) = "" Then
                ' The PDF is built only when no file exists yet, so an earlier file is reused as
                ' it is. mnSeqRegImp tells the DANFE print routines which note to render, so it
                ' must be set before mSubBeginPrintDanfe_PDF runs.
                mnSeqRegImp = vSeqReg

                Dim pdf As New PdfSharp.Pdf.PdfDocument

                pdf.Info.Title = "Created with PDFsharp"


                ' The PDF folder is created on first use so that the Save below has a target.
                If System.IO.Directory.Exists(vPath & "\PDF") = False Then
                    My.Computer.FileSystem.CreateDirectory(vPath & "\PDF")
                End If

                ' Begin, then repeated page calls while mSubPrintDanfe_PDF returns True, then End
                ' must run in this order. Each page call receives the same pdf document.
                mSubBeginPrintDanfe_PDF()
                While (mSubPrintDanfe_PDF(pdf))
                End While
                mSubEndPrintDanfe_PDF()

                pdf.Save(vPath & "\PDF\" & vChaveAcesso & "-nfe.PDF")

            End If


            'Verifica se o Arquivo XML ja esta autorizado
            If Dir(vPath & "\Autorizados\" & vArquivoXML) = "" Then
                ' Without the authorized XML no mail is sent, but a PDF created above stays on
                ' disk.
                MsgBox("Arquivo " & vArquivoXML & " Não encontrado, envio de Email cancelado")
                Exit Sub
            End If

            Dim pDEstinaEmail As String = vEMail
            Dim vEmpFone As String
            Dim vEmpRSoc As String
            ' The loop relies on each gFunPegaPalDelimitado call returning the next address from
            ' pDEstinaEmail, and an empty string once none remain. Two addresses separated by ';'
            ' therefore produce two separate messages.
            Dim vPDestinatario As String = gFunPegaPalDelimitado(pDEstinaEmail, ";")

            While vPDestinatario <> ""
                vAssunto = "Envio da NF-e numero " & vCodNot & " emitida por " & vRazSoc & " [" & Trim(vNomCli) & "]"
                vEmailBody = ""
                vEmailBody = vEmailBody & "Prezado Cliente, " & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & "Você está recebendo a Nota Fiscal Eletrônica número " & vCodNot & " de " & vRazSoc & ". " & vbCrLf
                vEmailBody = vEmailBody & "Além disso, junto com a mercadoria seguirá o DANFE (Documento Auxiliar da Nota Fiscal Eletrônica), impresso em papel que acompanha o transporte das mesmas. " & vbCrLf
                vEmailBody = vEmailBody & "Anexo à este e-mail você está recebendo também o arquivo XML da Nota Fiscal Eletrônica. Este arquivo deve ser armazenado eletronicamente por sua empresa pelo prazo de 05 (cinco) anos, conforme previsto na legislação tributária (Art. 173 do Código Tributário Nacional e § 4º da Lei 5.172 de 25/10/1966). " & vbCrLf
                vEmailBody = vEmailBody & "O DANFE em papel pode ser arquivado para apresentação ao fisco quando solicitado. Todavia, se sua empresa também for emitente de NF-e, o arquivamento eletrônico do XML de seus fornecedores é obrigatório, sendo passível de fiscalização." & vbCrLf
                vEmailBody = vEmailBody & "Para se certificar que esta NF-e é válida, queira por favor consultar sua autenticidade no site nacional do projeto NF-e (www.nfe.fazenda.gov.br), utilizando a chave de acesso contida no DANFE." & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & "Atenciosamente," & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & vRazSoc

                ' When the flag is 1, the footer sits ten blank lines below the signature.
                If mnFlaPrtSYDEVIK = 1 Then
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & vbCrLf
                    vEmailBody = vEmailBody & "Este documento foi gerado e enviado pelo Sistema SYDEVIK - Emissor de NFe"
                End If


                ' The port is checked only inside the loop, so an empty port ends the method at
                ' the first address before anything is sent.
                If FlaSmtpOutlook <> "S" Then
                    If SMTP_SERVER = "" Then
                        MsgBox("Servidor de SMTP não configurado")
                        Exit Sub
                    End If

                    If SMTP_PORT = "" Then
                        MsgBox("Porta de SMTP não configurado")
                        Exit Sub
                    End If

                    If EMAIL_FROM = "" Then
                        MsgBox("Email origem, não configurado")
                        Exit Sub
                    End If

                    Dim message As New MailMessage
                    Dim SmtpMail As SmtpClient

                    message.From = New MailAddress(EMAIL_FROM)
                    message.To.Add(New MailAddress(vPDestinatario))
                    message.Subject = vAssunto
                    message.Body = vEmailBody
                    message.Priority = MailPriority.Normal
                    ' Attachments go in this order: the authorized XML, then each event XML found
                    ' on disk, then the PDF. Event files that are missing are skipped without a
                    ' message.
                    message.Attachments.Add(New Attachment(vPath & "\Autorizados\" & vArquivoXML))

                    For nAttach As Integer = 0 To UBound(aDestinaArqEvento) - 1
                        If aDestinaArqEvento(nAttach) <> "" Then
                            If Dir(vPath & "\Autorizados\" & aDestinaArqEvento(nAttach)) <> "" Then
                                message.Attachments.Add(New Attachment(vPath & "\Autorizados\" & aDestinaArqEvento(nAttach)))
                            End If
                        End If
                    Next
                    message.Attachments.Add(New Attachment(vPath & "\PDF\" & vArquivoPDF))

                    ' Val reads the leading digits of the port text, so "587" gives 587.
                    ' Credentials are set only when a login is configured.
                    SmtpMail = New SmtpClient(SMTP_SERVER, CInt(Val(SMTP_PORT)))
                    If Trim(SMTP_LOGIN) <> "" Then
                        SmtpMail.Credentials = New System.Net.NetworkCredential(SMTP_LOGIN, SMTP_SENHA)
                    End If

                    ' Only the exact text "1" turns SSL on. "0", an empty value or any other text
                    ' leaves it off.
                    If SMTP_SSL = "1" Then
                        SmtpMail.EnableSsl = True
                    Else
                        SmtpMail.EnableSsl = False
                    End If

                    ' A send failure is shown and swallowed, so the remaining addresses are still
                    ' tried. The message and the client are disposed either way, and disposing the
                    ' message also disposes its attachments.
                    Try
                        SmtpMail.Send(message)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    Finally
                        message.Dispose()
                        SmtpMail.Dispose()
                    End Try
                Else

                End If

                vPDestinatario = gFunPegaPalDelimitado(pDEstinaEmail, ";")

            End While

        Else

            '************************************************************************************


            'verifica se ja existe arquivo de cancelamento
            Dim vNSeqEvento As Integer = 0

            ' Reads the sequence of the note's cancellation event to choose which cancellation XML
            ' to attach.
            U = ""
            U = U + "SELECT "
            U = U + "   nSeqEvento "
            U = U + "FROM "
            U = U + "   StMovNotaVdaEvento "
            U = U + "WHERE "
            U = U + "   SeqRegNFe = " & Str(vSeqReg) & " AND "
            U = U + "   descEvento = 'Cancelamento' "

            If gSubOpenDynaset(gDbSys, U, dbPesquisa) Then
                If dbPesquisa.Read Then
                    vNSeqEvento = gFunMostra(dbPesquisa, "nSeqEvento", 0)
                End If
                dbPesquisa.Close()
            End If

            Dim vArquivoXML As String = ""
            ' A zero sequence, whether no row was found or the row holds 0, selects
            ' K-procCancNFe.xml. Otherwise the name uses the trimmed key and the two-digit
            ' sequence, so sequence 1 gives K01-procEventoCancNFe.xml.
            If vNSeqEvento = 0 Then
                vArquivoXML = vChaveAcesso & "-procCancNFe.xml"

                'Verifica se o Arquivo XML ja esta autorizado
                If Dir(vPath & "\Autorizados\" & vArquivoXML) = "" Then
                    MsgBox("Arquivo " & vArquivoXML & " Não encontrado, envio de Email cancelado")
                    Exit Sub
                End If
            Else
                vArquivoXML = Trim(vChaveAcesso) & Format(vNSeqEvento, "00") & "-procEventoCancNFe.xml"

                'Verifica se o Arquivo XML ja esta autorizado
                If Dir(vPath & "\Autorizados\" & vArquivoXML) = "" Then
                    MsgBox("Arquivo " & vArquivoXML & " Não encontrado, envio de Email cancelado")
                    Exit Sub
                End If
            End If

            Dim pDEstinaEmail As String = vEMail
            Dim vEmpFone As String
            Dim vEmpRSoc As String
            Dim vPDestinatario As String = gFunPegaPalDelimitado(pDEstinaEmail, ";")

            While vPDestinatario <> ""
                vAssunto = "Envio do Cancelamento da NF-e numero " & vCodNot & " emitida por " & vRazSoc

                vEmailBody = ""
                vEmailBody = vEmailBody & "Prezado Cliente, " & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & "Segue anexo o arquivo XML referente ao Cancelamento da Nota Fiscal eletrônica de número " & vCodNot & "," & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & "Atenciosamente," & vbCrLf
                vEmailBody = vEmailBody & vbCrLf
                vEmailBody = vEmailBody & vRazSoc

                ' These settings checks run for every address in this branch, whatever the Outlook
                ' flag holds.
                If SMTP_SERVER = "" Then
                    MsgBox("Servidor de SMTP não configurado")
                    Exit Sub
                End If

                If SMTP_PORT = "" Then
                    MsgBox("Porta de SMTP não configurado")
                    Exit Sub
                End If

                If EMAIL_FROM = "" Then
                    MsgBox("Email origem, não configurado")
                    Exit Sub
                End If

                Dim message As New MailMessage
                message.From = New MailAddress(EMAIL_FROM)
                message.To.Add(New MailAddress(vPDestinatario))
                message.Subject = vAssunto
                message.Body = vEmailBody
                message.Priority = MailPriority.Normal
                message.Attachments.Add(New Attachment(vPath & "\Autorizados\" & vArquivoXML))

                ' The client is created empty, and credentials, port, SSL and host are assigned
                ' afterwards. Assigning SMTP_PORT relies on implicit conversion from text to a
                ' number, which throws outside the Try for non-numeric text.
                Dim smtpMail As New SmtpClient
                If Trim(SMTP_LOGIN) <> "" Then
                    smtpMail.Credentials = New System.Net.NetworkCredential(SMTP_LOGIN, SMTP_SENHA)
                End If
                If Trim(SMTP_PORT) <> "" Then
                    smtpMail.Port = SMTP_PORT
                End If
                If SMTP_SSL = "1" Then
                    smtpMail.EnableSsl = True
                Else
                    smtpMail.EnableSsl = False
                End If
                smtpMail.Host = SMTP_SERVER

                Try
                    smtpMail.Send(message)
                Catch ex As Exception
                    MsgBox(ex.Message)
                Finally
                    message.Dispose()
                    smtpMail.Dispose()
                End Try

                ' Takes the next address, and the loop ends when the list is used up.
                vPDestinatario = gFunPegaPalDelimitado(pDEstinaEmail, ";")
            End While

        End If

    End Sub

    '------------------------------------------------------------------------

    'Rotina para envio de email CCe
    Public Function mSubEnviaEmailCCe(ByVal vEMail As String, ByVal vServer As String, ByVal vDataBase As String, ByVal vLogin As String, ByVal vSenha As String, ByVal vSeqReg As Integer, Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0) As Boolean


        ' Returns False on a blank address, missing settings, a missing XML or any failed send,
        ' and True otherwise. gnSeqEmp is chosen the same way as in mSubEnviaEmail.
        If vSeqEmp_loja = 0 Then
            ' EMPRESA MATRIZ
            gnSeqEmp = vSeqEmp
        Else
            ' VERIFICA SE TEM LOJA
            gnSeqEmp = vSeqEmp_loja
        End If

        Dim SMTP_SERVER As String = gFunPegaRegistro("SMTP_SERVER", "", gnSeqEmp)
        Dim SMTP_PORT As String = gFunPegaRegistro("SMTP_PORT", "", gnSeqEmp)
        Dim SMTP_LOGIN As String = gFunPegaRegistro("SMTP_LOGIN", "", gnSeqEmp)
        Dim SMTP_SENHA As String = gFunPegaRegistro("SMTP_SENHA", "", gnSeqEmp)
        Dim SMTP_SSL As String = gFunPegaRegistro("SMTP_SSL", "0", gnSeqEmp)
        Dim EMAIL_FROM As String = gFunPegaRegistro("EMAIL_FROM", "", gnSeqEmp)

        Dim vRazSoc As String = ""
        Dim vNomCli As String = ""
        Dim vChaveAcesso As String = ""
        Dim vCodNot As String = ""
        Dim vAssunto As String = ""
        Dim vEmailBody As String = ""
        Dim U As String
        Dim dbPesquisa As SqlClient.SqlDataReader = Nothing

        If Trim(vEMail) = "" Then
            mSubEnviaEmailCCe = False
            MsgBox("Email não preenchido")
            Exit Function
        End If

        ' There is no Outlook flag and no settings dialog here, so a missing server, login or
        ' sender ends the call at once with False.
        If SMTP_SERVER = "" Or SMTP_LOGIN = "" Or EMAIL_FROM = "" Then
            mSubEnviaEmailCCe = False
            MsgBox("Servidor de E-Mail não configurado, entre na opção - Tabelas, Parametros de NFe, aba EMail e entre com os dados do servidor de E-Mail.")
            Exit Function
        End If

        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase
        gSubAbreDatabase()

        ' The name is read for the company or store held in gnSeqEmp, as in mSubEnviaEmail.
        U = ""
        If vSeqEmp_loja = 0 Then
            ' EMPRESA MATRIZ
            U = U + "SELECT "
            U = U + "   A.RazSoc "
            U = U + "FROM "
            U = U + "   SysEmpresa A "
            U = U + "WHERE "
            U = U + "   A.SeqReg = " & Str(gnSeqEmp) & " "
        Else
            ' VERIFICA SE TEM LOJA
            U = U + "SELECT "
            U = U + "   A.RazSoc "
            U = U + "FROM "
            U = U + "   SysEmpresa_loja A "
            U = U + "WHERE "
            U = U + "   A.CodLoj = " & Str(gnSeqEmp) & " "
        End If

        If gSubOpenDynaset(gDbSys, U, dbPesquisa) Then
            If dbPesquisa.Read Then
                vRazSoc = gFunMostra(dbPesquisa, "RazSoc", "")
            End If

            dbPesquisa.Close()
        End If

        ' Here vSeqReg is the SeqReg of the event row itself, not of the note. The join brings in
        ' the note's number and access key for that event.
        U = ""
        U = U + "SELECT "
        U = U + "   A.CodNot, "
        U = U + "   A.FlaCanc, "
        U = U + "   A.ChaveAcesso, "
        U = U + "   B.* "
        U = U + "FROM "
        U = U + "   StMovNotaVdaEvento B "
        U = U + "   LEFT JOIN StMovNotaVda A ON A.SeqReg = B.SeqRegNFe "
        U = U + "WHERE "
        U = U + "   B.SeqReg = " & Trim(vSeqReg) & " "

        If gSubOpenDynaset(gDbSys, U, dbPesquisa) Then
            If dbPesquisa.Read Then
                vCodNot = gFunMostra(dbPesquisa, "CodNot", "")
                vChaveAcesso = gFunMostra(dbPesquisa, "ChaveAcesso", "")
                ' vNomCli is reused to hold the event file stem: the key followed by the two-digit
                ' event sequence, so sequence 2 gives K02. If no event row matches, it stays empty
                ' and the file name is just -procCCeNFe.xml.
                vNomCli = gFunMostra(dbPesquisa, "ChaveAcesso", "") + Format(gFunMostra(dbPesquisa, "nSeqEvento", 0), "00")
            End If
            dbPesquisa.Close()
        End If

        Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        Dim vPathPDF As String = gFunPegaRegistro("PathPDF", "", 1)

        'manda email
        Dim vArquivoXML As String = vNomCli & "-procCCeNFe.xml"


        'Verifica se o Arquivo XML ja esta autorizado
        If Dir(vPath & "\Autorizados\" & vArquivoXML) = "" Then
            mSubEnviaEmailCCe = False
            MsgBox("Arquivo " & vArquivoXML & " Não encontrado, envio de Email cancelado")
            Exit Function
        End If

        Dim pDEstinaEmail As String = vEMail
        Dim vEmpFone As String
        Dim vEmpRSoc As String
        Dim vPDestinatario As String = gFunPegaPalDelimitado(pDEstinaEmail, ";")
        ' The result is set to True before sending and is cleared only by a later failure. One
        ' failed address makes the whole call return False, while the other addresses are still
        ' tried.
        mSubEnviaEmailCCe = True

        While vPDestinatario <> ""
            vAssunto = "Envio da CCe-e Referente NFe. " & vCodNot & " emitida por " & vRazSoc
            vEmailBody = ""
            vEmailBody = vEmailBody & "Prezado Cliente, " & vbCrLf
            vEmailBody = vEmailBody & vbCrLf
            vEmailBody = vEmailBody & "Você está recebendo a carta de Correção Eletrônica referente a NFe " & vCodNot & " de " & vRazSoc & ". " & vbCrLf
            vEmailBody = vEmailBody & "Anexo à este e-mail você está recebendo o arquivo XML da Carta de Correção Eletrônica. Este arquivo deve ser armazenado eletronicamente por sua empresa pelo prazo de 05 (cinco) anos, conforme previsto na legislação tributária (Art. 173 do Código Tributário Nacional e § 4º da Lei 5.172 de 25/10/1966). " & vbCrLf
            vEmailBody = vEmailBody & "Para se certificar que esta NF-e é válida, queira por favor consultar sua autenticidade no site nacional do projeto NF-e (www.nfe.fazenda.gov.br), utilizando a chave de acesso: " & vChaveAcesso & "." & vbCrLf
            vEmailBody = vEmailBody & vbCrLf
            vEmailBody = vEmailBody & vbCrLf
            vEmailBody = vEmailBody & "Atenciosamente," & vbCrLf
            vEmailBody = vEmailBody & vbCrLf
            vEmailBody = vEmailBody & vRazSoc
            If SMTP_SERVER = "" Then
                mSubEnviaEmailCCe = False
                MsgBox("Servidor de SMTP não configurado")
                Exit Function
            End If

            If SMTP_PORT = "" Then
                mSubEnviaEmailCCe = False
                MsgBox("Porta de SMTP não configurado")
                Exit Function
            End If

            If EMAIL_FROM = "" Then
                mSubEnviaEmailCCe = False
                MsgBox("Email origem, não configurado")
                Exit Function
            End If

            Dim message As New MailMessage
            message.From = New MailAddress(EMAIL_FROM)
            message.To.Add(New MailAddress(vPDestinatario))
            message.Subject = vAssunto
            message.Body = vEmailBody
            message.Priority = MailPriority.Normal
            ' Only the correction-event XML is attached. No PDF is produced for a correction.
            message.Attachments.Add(New Attachment(vPath & "\Autorizados\" & vArquivoXML))

            ' As in the cancellation branch, the client is created empty and the host, port and
            ' SSL settings are assigned from the stored settings before sending.
            Dim smtpMail As New SmtpClient
            If Trim(SMTP_LOGIN) <> "" Then
                smtpMail.Credentials = New System.Net.NetworkCredential(SMTP_LOGIN, SMTP_SENHA)
            End If
            If Trim(SMTP_PORT) <> "" Then
                smtpMail.Port = SMTP_PORT
            End If
            If SMTP_SSL = "1" Then
                smtpMail.EnableSsl = True
            Else
                smtpMail.EnableSsl = False
            End If
            smtpMail.Host = SMTP_SERVER

            Try
                smtpMail.Send(message)
            Catch ex As Exception
                ' A failure for one address clears the result without stopping the loop.
                mSubEnviaEmailCCe = False
                MsgBox(ex.Message)
            Finally
                message.Dispose()
                smtpMail.Dispose()
            End Try

            ' Moves to the next address, and an empty result ends the loop with the current return
            ' value.
            vPDestinatario = gFunPegaPalDelimitado(pDEstinaEmail, ";")
        End While

    End Function
#End Region 'PDF
End Class
'------------------------------------------------------------------------
