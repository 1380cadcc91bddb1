Option Compare Text

Imports Microsoft.VisualBasic.PowerPacks
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports PdfSharp.Pdf
Imports System.Drawing.Printing

Imports System.Security.Cryptography

Partial Public Class modEnvia

    ''' <summary>
    ''' Prints the DANFE for one StMovNotaVda record. It sets the connection and company globals,
    ''' reads the print settings, creates the working folders and runs the license check. It then
    ''' reads the access key, refreshes the authorized XML and asks for a printer. A PDF is saved
    ''' when the note has a key, and then the pages are printed or previewed. A cancelled printer
    ''' dialog ends it before any PDF or printout is made.
    ''' </summary>
    Public Sub gSubPrintDanfe(vServer As String, vDataBase As String, vLogin As String, vSenha As String, vSeqReg As Integer, vContig As Boolean, Optional vSeqEmp As Integer = 1, Optional vSeqEmp_loja As Integer = 0)

        ' A nonzero store code replaces the company code, and it also picks SysEmpresa_loja
        ' instead of SysEmpresa in the query below.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If
        gsUserId = vLogin

        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        'MargTop
        gMargTop = Val(gFunPegaRegistro("MargTop", "0", 1))
        ' Val turns a missing or non-numeric setting into 0, so the margins then add no offset.
        gMargEsq = Val(gFunPegaRegistro("MargEsq", "0", 1))

        ' These settings are read with 1 as the last argument, while Path and EMAIL_FROM below are
        ' read with gnSeqEmp.
        mnTipAmb = gFunPegaRegistro("TipAmb", "2", 1)

        mnFlaImpDescricao = gFunPegaRegistro("FlaImpDescricao", "0", 1)
        mnFlaImpFatura = gFunPegaRegistro("FlaImpFatura", "1", 1)
        mnFlaFaturaVista = gFunPegaRegistro("FlaFaturaVista", "1", 1)

        mnFlaPrtNfFrete = gFunPegaRegistro("FlaPrtNfFrete", "0", 1)
        mnFlaPrtFreCanh = gFunPegaRegistro("FlaPrtFreCanh", "0", 1)
        mnFlaPrtDtaSai = gFunPegaRegistro("FlaPrtDtaSai", "1", 1)
        mnFlaPrtDadAdic = gFunPegaRegistro("FlaPrtDadAdic", "0", 1)

        mnFlaPrtSYDEVIK = gFunPegaRegistro("FlaPrtSysRod", "1", 1)

        Dim vChaveAcesso As String = ""
        ' A value of 1 shows the preview and any other value prints at once. Printers whose names
        ' contain PDF or XPS always print directly.
        Dim vPreview As Integer = Val(gFunPegaRegistro("PrintPreview", "1", 1))
        Dim Caminho As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        Dim vArq_Xml As String = ""
        ' The contingency flag goes into shared state before any rendering starts.
        mnContig = vContig

        'Criando diretorios
        If Not Directory.Exists(Caminho & "\Gerados") Then
            ' Gerados, Autorizados and Temporario are created under the company path on every
            ' call. Existing folders are left as they are.
            My.Computer.FileSystem.CreateDirectory(Caminho & "\Gerados")
        End If
        If Not Directory.Exists(Caminho & "\Autorizados") Then
            My.Computer.FileSystem.CreateDirectory(Caminho & "\Autorizados")
        End If
        If Not Directory.Exists(Caminho & "\Temporario") Then
            My.Computer.FileSystem.CreateDirectory(Caminho & "\Temporario")
        End If

        ' The connection opened here serves both queries and is closed before the printer dialog.
        Call gSubAbreDatabase()
        Dim vSql As String

        Dim rsDb As SqlDataReader = Nothing

        ' A non-empty EMAIL_FROM setting takes precedence. Only when it is empty is the EMailNFe
        ' column of the company row used.
        Dim vEMail As String = gFunPegaRegistro("EMAIL_FROM", "", gnSeqEmp)
        Dim vCNPJ As String = ""
        Dim vTel As String = ""
        Dim vNome As String = ""

        vSql = ""
        If vSeqEmp_loja = 0 Then
            vSql = vSql & "SELECT "
            vSql = vSql & "   A.*, "
            vSql = vSql & "   B.CodIBGE, "
            vSql = vSql & "   C.CodMun "
            vSql = vSql & "FROM "
            vSql = vSql & "   SysEmpresa A "
            vSql = vSql & "   LEFT JOIN SysEstado B "
            vSql = vSql & "      ON B.UF = A.EndUFE "
            vSql = vSql & "   LEFT JOIN SysMunicipio C "
            vSql = vSql & "      ON C.CodUF  = B.CodIBGE COLLATE Latin1_General_CI_AI AND "
            vSql = vSql & "         C.NomMun = A.EndCid COLLATE Latin1_General_CI_AI "
            vSql = vSql & "WHERE "
            ' Str puts a leading space before a positive number, and SQL ignores it.
            vSql = vSql & "   A.SeqReg = " & Str(gnSeqEmp) & " "
        Else
            vSql = vSql & "SELECT "
            vSql = vSql & "   A.*, "
            vSql = vSql & "   B.CodIBGE, "
            vSql = vSql & "   C.CodMun "
            vSql = vSql & "FROM "
            vSql = vSql & "   SysEmpresa_loja A "
            vSql = vSql & "   LEFT JOIN SysEstado B "
            vSql = vSql & "      ON B.UF = A.EndUFE "
            vSql = vSql & "   LEFT JOIN SysMunicipio C "
            vSql = vSql & "      ON C.CodUF  = B.CodIBGE COLLATE Latin1_General_CI_AI AND "
            vSql = vSql & "         C.NomMun = A.EndCid COLLATE Latin1_General_CI_AI "
            vSql = vSql & "WHERE "
            vSql = vSql & "   A.CodLoj = " & Str(gnSeqEmp) & " "
        End If

        ' With no company row, CNPJ, name, phone and possibly e-mail stay empty and are sent that
        ' way to the license check.
        If gSubOpenDynaset(gDbSys, vSql, rsDb) Then
            If rsDb.Read Then
                vCNPJ = gFunMostra(rsDb, "DocCGC", "")
                vNome = gFunMostra(rsDb, "RazSoc", "")
                vTel = gFunMostra(rsDb, "NumTelEmp", "")
                If vEMail = "" Then
                    vEMail = gFunMostra(rsDb, "EMailNFe", "")
                End If
            End If
            rsDb.Close()
        End If

        ' This is a process-wide setting, so it must be in place before the web service call
        ' below.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        Try
            Dim GeraNovoHash As New br.com.sydevik.www2.validaempresa

            ' A False answer closes the connection, shows the message and ends without printing.
            If (GeraNovoHash.verificaCNPJ4(vCNPJ, vNome, vTel, vEMail, "", 0) = False) Then

                gDbSys.Close()

                Dim Valida As String = "Licença do Software vencida, entre em contato com a Fornecedor Exemplo. www.fornecedor.example"
                MsgBox(Valida)
                Exit Sub
            End If


        Catch ex As Exception
            ' The error text is only built in a local variable. Execution then goes on to the note
            ' query, so a failed check call does not stop printing.
            Dim vv As String = ""
            vv = "Err: gSubPrintDANFE - " & vNome & " - Fone:" & vTel & " EMail: " & vEMail & " ERRO:" & ex.Message

        End Try

        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   A.CodNot, "
        vSql = vSql & "   A.ChaveAcesso "
        vSql = vSql & "FROM "
        vSql = vSql & "   StMovNotaVda A "
        vSql = vSql & "WHERE "
        ' Trim turns the Integer into text without the leading space that Str would add.
        vSql = vSql & "   A.SeqReg = " & Trim(vSeqReg) & " "

        If gSubOpenDynaset(gDbSys, vSql, rsDb) Then
            If rsDb.Read Then
                vChaveAcesso = gFunMostra(rsDb, "ChaveAcesso", "")
                ' The file name is the access key plus "-nfe.xml". When no row is found, the name
                ' stays empty and the step below is skipped.
                vArq_Xml = Trim(gFunMostra(rsDb, "ChaveAcesso", "")) & "-nfe.xml"
            End If
            rsDb.Close()
        End If


        'Se nota autorizada, atualiza XML de Distribuição com o protocolo de autorização.
        If vArq_Xml <> "" Then
            ' The authorized XML is updated with the protocol before anything is rendered.
            mSubCriaXMLAut(vSeqReg, Caminho & "\Autorizados\" & vArq_Xml)
        End If

        gDbSys.Close()

        Dim vPrinter As New PrintDialog()
        Dim ppDoc As New PrintDocument()

        vPrinter.Document = ppDoc

        ' Cancelling the dialog returns before the PDF is created and before any handler is
        ' attached.
        If Not (vPrinter.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Exit Sub
        End If

        ' The record number goes into a shared field because the PDF and print routines below do
        ' not receive it as a parameter.
        mnSeqRegImp = vSeqReg
        ppDoc.DefaultPageSettings.Landscape = False

        Debug.Print(ppDoc.DefaultPageSettings.PaperSize.PaperName)

        ' If the Err object holds an error, its description is shown and nothing is printed.
        If Err().Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If

        ' The PDF is only produced when the note has an access key. It is saved as
        ' PDF\<key>-nfe.PDF under the company path.
        If vChaveAcesso <> "" Then
            Dim vDoc As New PdfSharp.Pdf.PdfDocument

            ' Create a new PDF document
            vDoc.Info.Title = "Created with PDFsharp"

            If Not Directory.Exists(Caminho & "\PDF") Then
                My.Computer.FileSystem.CreateDirectory(Caminho & "\PDF")
            End If

            ' Begin, the repeated page call and End run in the same order as the print events. The
            ' loop keeps calling while mSubPrintDanfe_PDF returns True.
            Call mSubBeginPrintDanfe_PDF()

            Do While mSubPrintDanfe_PDF(vDoc)
            Loop

            Call mSubEndPrintDanfe_PDF()
            vDoc.Save(Caminho & "\PDF\" & vChaveAcesso & "-nfe.PDF")

        End If

        ' The handlers are attached only after the PDF is saved. The same begin, page and end
        ' sequence then runs again for the chosen printer.
        AddHandler ppDoc.BeginPrint, AddressOf mSubBeginPrintDanfe
        AddHandler ppDoc.PrintPage, AddressOf mSubPrintDanfe
        AddHandler ppDoc.EndPrint, AddressOf mSubEndPrintDanfe

        ' Option Compare Text makes InStr ignore case, so "pdf" or "Xps" in a printer name also
        ' match. The key-based document name then becomes the suggested file name.
        If InStr(vPrinter.PrinterSettings.PrinterName, "PDF") > 0 Or _
            InStr(vPrinter.PrinterSettings.PrinterName, "XPS") > 0 Then
            ppDoc.DocumentName = vChaveAcesso & "-nfe"
            ppDoc.Print()
        Else
            If vPreview = 1 Then
                Dim objPrintPreviewDialog As New PrintPreviewDialog()
                objPrintPreviewDialog.Document = ppDoc
                objPrintPreviewDialog.WindowState = FormWindowState.Maximized
                ' A zoom of 1.0 shows the pages at actual size.
                objPrintPreviewDialog.PrintPreviewControl.Zoom = 1.0
                objPrintPreviewDialog.Text = "Impressão de DANFE"
                objPrintPreviewDialog.ShowDialog()
            Else
                ppDoc.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends vTexto as an e-mail whose subject carries the given CNPJ. It uses an SSL SMTP
    ''' connection with fixed host, port, account and recipient.
    ''' </summary>
    Public Sub mSubEnviaEmail_SYS(vTexto As String, vCNPJ As String)

        Dim vSMTP_Host As String
        Dim vSMTP_Port As String
        Dim vEMail As String
        Dim vPassword As String
        Dim vConta As String
        Dim vDestino As String
        Dim vAssunto As String
        Dim vMenssagem As String

        vSMTP_Host = "mail.fornecedor.example"
        ' The port is kept as text and converted when it is assigned to smtp.Port.
        vSMTP_Port = "587"
        vEMail = "evento_nfe@fornecedor.example"
        vPassword = "<SMTP_PASSWORD>"
        vConta = "0"
        vDestino = "evento_nfe@fornecedor.example"
        vAssunto = "Evento - NFe - " & vCNPJ
        vMenssagem = vTexto

        Dim mail As New System.Net.Mail.MailMessage
        'This sets your "from" address
        mail.From = New System.Net.Mail.MailAddress(vDestino)

        'This sets who your sending the mail to.
        mail.To.Add(New System.Net.Mail.MailAddress("evento_nfe@fornecedor.example"))

        'This sets the subject for your mail
        mail.Subject = vAssunto

        'This sets the body of the mail
        mail.Body = vMenssagem

        'This sets the mail priority
        mail.Priority = System.Net.Mail.MailPriority.Normal

        'This sets the SMTP mail so that it knows which server to send the mail too
        Dim smtp As New System.Net.Mail.SmtpClient
        'This sets the settiings to allow you to log onto your smtp server
        smtp.Credentials = New System.Net.NetworkCredential(vEMail, vPassword)

        'This sets the port on the SMTP server
        smtp.Port = vSMTP_Port
        'This sets whether its SSL enabled or not.
        smtp.EnableSsl = True
        'This sets the server name (IP or hostname)
        smtp.Host = vSMTP_Host
        'FINALLY this sends the mail
        Try

            ' Any exception from Send is caught and dropped, so the caller gets no sign that the
            ' mail failed.
            smtp.Send(mail)
        Catch ex As Exception
        Finally
            ' The Finally block releases the message and the client whether the send worked or
            ' not.
            mail.Dispose()
            smtp.Dispose()
        End Try

    End Sub

End Class
