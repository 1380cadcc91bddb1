' Builds a zip of one company's fiscal XML files and DANFE PDFs for a date range, saved where the
' user picks in a dialog. It first stores the connection parameters in module globals and passes a
' remote license check. Then it queries each document kind in turn: NFe notes, SAT-CFe coupons and
' their cancellations (only when vFlaECF is True), NFCe notes, NFe voids, and NFe and NFCe events.
' For each record it reuses the file already in an Autorizados folder or writes it first from the
' database. Notes and coupons go into the archive as they are read. Void and event files are only
' written to disk, stamped with the record date as last-write time, and are picked up by two
' closing folder scans that check the date and CNPJ inside each XML. Option Compare Text makes
' string comparisons here case-insensitive, including the CNPJ match and the "Cancelamento" check.
Option Compare Text

Imports Microsoft.VisualBasic.Strings
Imports System.Windows.Forms
Imports System.Xml
Imports Gma.QrCodeNet.Encoding
Imports BarcodeLib
Imports System.Drawing.Drawing2D
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Net
Imports System.Net.Mail
Imports Ionic.Zip
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Partial Public Class modEnvia

    ''' <summary>
    ''' Returns True only after the zip is saved. It returns False when the dialog is cancelled, the
    ''' first connection fails or the license check refuses. Any exception raised after the
    ''' connection opens leaves the function through the outer Finally, which closes the reader and
    ''' connection, and reaches the caller. vSeqEmp_loja 0 means the whole company; any other value
    ''' reads the store record from SysEmpresa_loja and adds a CodLoj filter to the note and coupon
    ''' queries. vStatus is repainted once per archived record.
    ''' </summary>
    Function mSubGeraLoteNFe(ByVal vServer As String, ByVal vDataBase As String, ByVal vLogin As String, ByVal vSenha As String, ByVal vDtaIni As Date, ByVal vDtaFim As Date, ByRef vStatus As Label, Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0, Optional ByVal vFlaECF As Boolean = False) As Boolean

        ' Holds the current match of the pattern-based Dir enumeration in the first folder scan.
        Dim vArquivo As String

        Dim saveFileDialog1 As New SaveFileDialog

        saveFileDialog1.Filter = "Arquivo Compactado|*.zip"
        saveFileDialog1.Title = "Salvar arquivo como"
        ' The suggested name carries the store code only when one is given. For example, store 3
        ' with start 01/03 and end 31/03 gives "LOTE_0003_0103_3103.zip"; with store 0 the "0003_"
        ' part is dropped.
        saveFileDialog1.FileName = "LOTE_" & IIf(vSeqEmp_loja <> 0, Format(vSeqEmp_loja, "0000") & "_", "") & Format(vDtaIni, "ddMM") & "_" & Format(vDtaFim, "ddMM") & ".zip"

        If saveFileDialog1.ShowDialog() = DialogResult.OK Then

            ' These globals are assigned before any query, because gConnectSys is built from them
            ' and reused below for every extra connection that fetches stored XML.
            gnSeqEmp = vSeqEmp
            gsUserId = vLogin
            gServerName = vServer
            gsSenhaUsuario = vSenha
            gDtabaseName = vDataBase

            ' SQL Server login with user and password in the string; the trailing "" adds nothing.
            gConnectSys = "server=" & gServerName _
                           & ";User ID=" & gsUserId _
                           & ";Password=" & gsSenhaUsuario _
                           & ";database=" & gDtabaseName _
                           & ""

            Dim vMsgErr As String
            Dim rsDb As SqlClient.SqlDataReader
            'Abrindo o Banco de Dados do Sistema
            Dim MySqlConn As New SqlClient.SqlConnection

            ' A failed open is reported through gFunMsgErro and ends the function with False
            ' before the outer Try is entered, so no Finally runs for this case.
            Try
                MySqlConn = New SqlClient.SqlConnection(gConnectSys)
                MySqlConn.Open()

            Catch Exp As Exception
                mSubGeraLoteNFe = False
                vMsgErr = "Erro : " & Exp.Message
                vMsgErr = gFunMsgErro(vMsgErr, mnTipAmb, "")
                Exit Function
            End Try


            Dim vSqlselect As String
            rsDb = Nothing

            ' Everything from here runs inside a Try whose Finally always closes the reader and
            ' the main connection, even on Exit Function or an exception.
            Try

            ' The registry value wins; the company's EMailNFe column is used only when the
            ' registry returns the "" default.
            Dim vMailAccount As String = gFunPegaRegistro("EMAIL_FROM", "", gnSeqEmp)
            ' vDocCGC later has to equal the CNPJ inside each scanned XML. If no company row is
            ' found it stays "", so only files with an empty CNPJ would match.
            Dim vDocCGC As String = ""
            Dim vCodIBGE As String = ""
            Dim vRazSoc As String = ""
            Dim vNumTelEmp As String = ""

            ' A store number reads the store table under the alias SysEmpresa, so the column names
            ' used below are the same in both branches.
            If vSeqEmp_loja > 0 Then
                vSqlselect = ""
                vSqlselect &= "SELECT "
                vSqlselect &= "   SysEmpresa.*, "
                vSqlselect &= "   SysEstado.CodIBGE "
                vSqlselect &= "FROM "
                vSqlselect &= "   SysEmpresa_loja AS SysEmpresa "
                vSqlselect &= "   LEFT JOIN SysEstado  "
                vSqlselect &= "      ON SysEstado.UF = SysEmpresa.EndUFE "
                vSqlselect &= "WHERE "
                vSqlselect &= "   SysEmpresa.CodLoj = " & Trim(vSeqEmp_loja) & " "

            Else
                vSqlselect = ""
                vSqlselect &= "SELECT "
                vSqlselect &= "   SysEmpresa.*, "
                vSqlselect &= "   SysEstado.CodIBGE "
                vSqlselect &= "FROM "
                vSqlselect &= "   SysEmpresa "
                vSqlselect &= "   LEFT JOIN SysEstado  "
                vSqlselect &= "      ON SysEstado.UF = SysEmpresa.EndUFE "
                vSqlselect &= "WHERE "
                vSqlselect &= "   SysEmpresa.SeqReg = " & Str(gnSeqEmp) & " "

            End If

            ' Only the first row is read; its CNPJ, name, phone and mail feed the license check,
            ' and the CNPJ also feeds the folder scans.
            If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then
                If rsDb.Read Then
                    vDocCGC = gFunMostra(rsDb, "DocCGC", "")
                    vCodIBGE = gFunMostra(rsDb, "CodIBGE", "")
                    vRazSoc = gFunMostra(rsDb, "RazSoc", "")
                    vNumTelEmp = gFunMostra(rsDb, "NumTelEmp", "")

                    If vMailAccount = "" Then
                        vMailAccount = gFunMostra(rsDb, "EMailNFe", "")
                    End If
                End If
                rsDb.Close()
            End If

            Try

                ' ServicePointManager.SecurityProtocol is process-wide, so this TLS 1.2 setting
                ' also applies to any later web call made by the application.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

                Dim val2 As New br.com.sydevik.www2.validaempresa
                ' A False answer closes the connection, shows the message and returns False. An
                ' exception from the check falls into the empty Catch, and the export then
                ' continues as if the check had passed.
                If Not val2.verificaCNPJ4(vDocCGC, vRazSoc, vNumTelEmp, vMailAccount, "", 0) Then
                    MySqlConn.Close()
                    vMsgErr = "Licença do Software vencida, entre em contato com a Fornecedor Exemplo Ltda. www.fornecedor.example"
                    MsgBox(vMsgErr)
                    mSubGeraLoteNFe = False
                    Exit Function
                End If
            Catch ex As Exception

            End Try


            ' Three base folders come from the registry with fixed defaults. NFe XML and PDFs live
            ' under the first, SAT coupons under the second, and NFCe notes with their events and
            ' voids under the third.
            Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
            Dim vPath_SAT As String = gFunPegaRegistro_SAT("Path", "C:\LansavanCFE", gnSeqEmp)
            Dim vNFCe_Path_SAT As String = gFunPegaRegistro_SAT("NFCe_Path", "C:\LansavanNFCe", gnSeqEmp)

            ' Creating the Autorizados and PDF folders up front lets the per-record writers below
            ' create files without checking for the directory.
            If Not Directory.Exists(vPath & "\Autorizados") Then
                My.Computer.FileSystem.CreateDirectory(vPath & "\Autorizados")
            End If

            If Not Directory.Exists(vPath & "\PDF") Then
                My.Computer.FileSystem.CreateDirectory(vPath & "\PDF")
            End If

            If Not Directory.Exists(vPath_SAT & "\Autorizados") Then
                My.Computer.FileSystem.CreateDirectory(vPath_SAT & "\Autorizados")
            End If

            If Not Directory.Exists(vNFCe_Path_SAT & "\Autorizados") Then
                My.Computer.FileSystem.CreateDirectory(vNFCe_Path_SAT & "\Autorizados")
            End If

            ' Files are only collected here; nothing is written to the chosen path until zip1.Save
            ' at the end of this block.
            Using zip1 = New ZipFile()

                vSqlselect = ""
                vSqlselect &= "SELECT "
                vSqlselect &= "   A.SeqReg, "
                vSqlselect &= "   A.CodNot, "
                vSqlselect &= "   A.DtaEnt, "
                vSqlselect &= "   A.ChaveAcesso "
                vSqlselect &= "FROM "
                vSqlselect &= "   StMovNotaVda A "
                vSqlselect &= "WHERE "

                ' The date window is half-open: DtaEnt from the start day up to, but not
                ' including, the day after the end. An end of the 31st therefore admits every time
                ' on the 31st and stops at the start of the 1st. The same window is repeated in
                ' every query below.
                vSqlselect &= "   A.SeqEmp =  " & Str(gnSeqEmp) & " AND "

                If vSeqEmp_loja <> 0 Then
                    vSqlselect &= "   A.CodLoj =  " & Str(vSeqEmp_loja) & " AND "
                End If

                vSqlselect &= "   A.DtaEnt >= '" & Format(vDtaIni, "yyyyMMdd") & "' AND "
                vSqlselect &= "   A.DtaEnt <  '" & Format(DateAdd(DateInterval.Day, 1, vDtaFim), "yyyyMMdd") & "' AND "
                ' EXISTS limits the list to notes that have a row in StMovNotaVdaNFe.
                vSqlselect &= "   EXISTS (SELECT * FROM StMovNotaVdaNFe Y WHERE Y.SeqReg = A.SeqReg) "

                vSqlselect &= "ORDER BY "
                vSqlselect &= "   A.CodNot "

                If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then

                    Dim vSeqReg As Integer
                    Dim vPathArquivo As String
                    Dim vPathArquivoPDF As String

                    Do While rsDb.Read
                        vSeqReg = gFunMostra(rsDb, "SeqReg", 0)
                        ' Both the XML and the PDF are named by the trimmed access key, for
                        ' example key K gives "K-nfe.xml" and "K-nfe.PDF".
                        vPathArquivo = vPath & "\Autorizados\" & Trim(gFunMostra(rsDb, "ChaveAcesso", "")) & "-nfe.xml"
                        vPathArquivoPDF = vPath & "\PDF\" & Trim(gFunMostra(rsDb, "ChaveAcesso", "")) & "-nfe.PDF"

                        ' Dir returns "" when the file is missing. Only then is the authorized XML
                        ' rebuilt from the database at the same path; an existing file is archived
                        ' as it is.
                        If Dir(vPathArquivo, FileAttribute.Normal) = "" Then
                            Call mSubCriaXMLAut(vSeqReg, vPathArquivo)
                        End If

                        ' Refresh repaints the label at once, since this loop runs on the UI
                        ' thread without yielding to the message loop.
                        vStatus.Text = "Compactando NFe " & gFunMostra(rsDb, "CodNot", "") & " de " & Format(gFunMostra(rsDb, "DtaEnt", Now), "dd/MM/yyyy")
                        vStatus.Refresh()

                        ' The path is added whether or not the generation step actually produced
                        ' the file.
                        zip1.AddFile(vPathArquivo)

                        If Dir(vPathArquivoPDF, FileAttribute.Normal) = "" Then

                            If Not Directory.Exists(vPath & "\PDF") Then
                                My.Computer.FileSystem.CreateDirectory(vPath & "\PDF")
                            End If

                            ' The current record's SeqReg is placed in mnSeqRegImp just before the
                            ' print sequence runs.
                            mnSeqRegImp = gFunMostra(rsDb, "SeqReg", 0)

                            Dim MyPdfDocument As New PdfDocument

                            ' The PDF is built in a fixed order: begin, call the page routine
                            ' until it returns False, end, then save. The Do While loop has an
                            ' empty body because each call does its own work.
                            mSubBeginPrintDanfe_PDF()

                            Do While mSubPrintDanfe_PDF(MyPdfDocument) = True
                            Loop

                            mSubEndPrintDanfe_PDF()
                            MyPdfDocument.Save(vPathArquivoPDF)

                        End If

                        ' The PDF is archived whether it already existed or was just saved.
                        zip1.AddFile(vPathArquivoPDF)

                    Loop

                    rsDb.Close()

                End If

                ' Both SAT queries (issued coupons and cancellations) run only when vFlaECF is
                ' True; the NFCe query further down runs either way.
                If vFlaECF = True Then

                    vSqlselect = ""
                    vSqlselect &= "SELECT "
                    vSqlselect &= "   A.SeqReg, "
                    vSqlselect &= "   A.CodCupFis, "
                    vSqlselect &= "   A.DtaEnt, "
                    vSqlselect &= "   A.SAT_chaveConsulta "
                    vSqlselect &= "FROM "
                    vSqlselect &= "   StMovPedVenda A "
                    vSqlselect &= "WHERE "
                    ' COALESCE turns NULL into '', so one test excludes both NULL and empty coupon
                    ' numbers and keys.
                    vSqlselect &= "   COALESCE(A.CodCupFis, '') <> '' AND "
                    vSqlselect &= "   COALESCE(A.SAT_chaveConsulta ,'') <> '' AND "
                    vSqlselect &= "   A.SeqEmp =  " & Str(gnSeqEmp) & " AND "
                    If vSeqEmp_loja <> 0 Then
                        vSqlselect &= "   A.CodLoj =  " & Str(vSeqEmp_loja) & " AND "
                    End If
                    vSqlselect &= "   A.DtaEnt >= '" & Format(vDtaIni, "yyyyMMdd") & "' AND "
                    vSqlselect &= "   A.DtaEnt <  '" & Format(DateAdd(DateInterval.Day, 1, vDtaFim), "yyyyMMdd") & "' AND "
                    vSqlselect &= "   EXISTS (SELECT * FROM StMovPedVendaCFe Y WHERE Y.SeqReg = A.SeqReg) "
                    vSqlselect &= "ORDER BY "
                    vSqlselect &= "   A.CodCupFis "

                    If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then

                        Dim vSeqReg As Integer
                        Dim vPathArquivo As String

                        Do While rsDb.Read
                            vSeqReg = gFunMostra(rsDb, "SeqReg", 0)
                            ' The file name is "AD" plus the key with its first three characters
                            ' dropped by Mid(…, 4). For example, a key "ABC123" gives "AD123.xml".
                            vPathArquivo = vPath_SAT & "\Autorizados\AD" & Mid(Trim(gFunMostra(rsDb, "SAT_chaveConsulta", "")), 4) & ".xml"
                            If Dir(vPathArquivo, FileAttribute.Normal) = "" Then
                                Call mSubCriaSATXMLAut(vSeqReg, vPathArquivo)
                            End If
                            vStatus.Text = "Compactando SAT-CFe " & gFunMostra(rsDb, "CodCupFis", "") & " de " & Format(gFunMostra(rsDb, "DtaEnt", Now), "dd/MM/yyyy")
                            vStatus.Refresh()
                            zip1.AddFile(vPathArquivo)
                        Loop

                        rsDb.Close()

                    End If

                    ' Same coupon table, but read through the cancellation columns. The file name
                    ' prefix is "ADC", built from SAT_chaveConsulta_CANC the same way.
                    vSqlselect = ""
                    vSqlselect &= "SELECT "
                    vSqlselect &= "   A.SeqReg, "
                    vSqlselect &= "   A.CodCupFis_CANC, "
                    vSqlselect &= "   A.DtaEnt, "
                    vSqlselect &= "   A.SAT_chaveConsulta_CANC "
                    vSqlselect &= "FROM "
                    vSqlselect &= "   StMovPedVenda A "
                    vSqlselect &= "WHERE "
                    vSqlselect &= "   COALESCE(A.CodCupFis_CANC, '') <> '' AND "
                    vSqlselect &= "   COALESCE(A.SAT_chaveConsulta_CANC ,'') <> '' AND "
                    vSqlselect &= "   A.SeqEmp =  " & Str(gnSeqEmp) & " AND "
                    If vSeqEmp_loja <> 0 Then
                        vSqlselect &= "   A.CodLoj =  " & Str(vSeqEmp_loja) & " AND "
                    End If
                    vSqlselect &= "   A.DtaEnt >= '" & Format(vDtaIni, "yyyyMMdd") & "' AND "
                    vSqlselect &= "   A.DtaEnt <  '" & Format(DateAdd(DateInterval.Day, 1, vDtaFim), "yyyyMMdd") & "' AND "
                    vSqlselect &= "   EXISTS (SELECT * FROM StMovPedVendaCFe Y WHERE Y.SeqReg = A.SeqReg) "

                    vSqlselect &= "ORDER BY "
                    vSqlselect &= "   A.CodCupFis_CANC "

                    If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then

                        Dim vSeqReg As Integer
                        Dim vPathArquivo As String

                        Do While rsDb.Read
                            vSeqReg = gFunMostra(rsDb, "SeqReg", 0)
                            vPathArquivo = vPath_SAT & "\Autorizados\ADC" & Mid(Trim(gFunMostra(rsDb, "SAT_chaveConsulta_CANC", "")), 4) & ".xml"
                            If Dir(vPathArquivo, FileAttribute.Normal) = "" Then
                                Call mSubCriaSATXMLAut_CANC(vSeqReg, vPathArquivo)
                            End If
                            vStatus.Text = "Compactando SAT-CFe (Cancelado) " & gFunMostra(rsDb, "CodCupFis_CANC", "") & " de " & Format(gFunMostra(rsDb, "DtaEnt", Now), "dd/MM/yyyy")
                            vStatus.Refresh()
                            zip1.AddFile(vPathArquivo)
                        Loop

                        rsDb.Close()

                    End If

                End If

                ' NFCe rows come from the same order table as SAT. They are told apart by a
                ' non-empty ChaveAcesso and by having a row in StMovPedVdaNFCe.
                vSqlselect = ""
                vSqlselect &= "SELECT "
                vSqlselect &= "   A.SeqReg, "
                vSqlselect &= "   A.CodCupFis, "
                vSqlselect &= "   A.DtaEnt, "
                vSqlselect &= "   A.ChaveAcesso "
                vSqlselect &= "FROM "
                vSqlselect &= "   StMovPedVenda A "
                vSqlselect &= "WHERE "
                vSqlselect &= "   COALESCE(A.CodCupFis, '') <> '' AND "
                vSqlselect &= "   COALESCE(A.ChaveAcesso ,'') <> '' AND "
                vSqlselect &= "   A.SeqEmp =  " & Str(gnSeqEmp) & " AND "
                If vSeqEmp_loja <> 0 Then
                    vSqlselect &= "   A.CodLoj =  " & Str(vSeqEmp_loja) & " AND "
                End If
                vSqlselect &= "   A.DtaEnt >= '" & Format(vDtaIni, "yyyyMMdd") & "' AND "
                vSqlselect &= "   A.DtaEnt <  '" & Format(DateAdd(DateInterval.Day, 1, vDtaFim), "yyyyMMdd") & "' AND "
                vSqlselect &= "   EXISTS (SELECT * FROM StMovPedVdaNFCe Y WHERE Y.SeqReg = A.SeqReg) "
                vSqlselect &= "ORDER BY "
                vSqlselect &= "   A.CodCupFis "

                If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then

                    Dim vSeqReg As Integer
                    Dim vPathArquivo As String

                    Do While rsDb.Read
                        vSeqReg = gFunMostra(rsDb, "SeqReg", 0)
                        ' NFCe XML goes to the NFCe folder under the same "<key>-nfe.xml" naming
                        ' as NFe.
                        vPathArquivo = vNFCe_Path_SAT & "\Autorizados\" & Trim(gFunMostra(rsDb, "ChaveAcesso", "")) & "-nfe.xml"
                        If Dir(vPathArquivo, FileAttribute.Normal) = "" Then
                            Call mSubCriaNFCeXMLAut(vSeqReg, vPathArquivo)
                        End If
                        vStatus.Text = "Compactando NFCe " & gFunMostra(rsDb, "CodCupFis", "") & " de " & Format(gFunMostra(rsDb, "DtaEnt", Now), "dd/MM/yyyy")
                        vStatus.Refresh()
                        zip1.AddFile(vPathArquivo)
                    Loop

                    rsDb.Close()

                End If

                ' The void query filters by company and date only, with no store filter.
                vSqlselect = ""
                vSqlselect &= "SELECT * FROM StMovInutilizaNFe "
                vSqlselect &= "WHERE "

                vSqlselect &= "   DtaEnt >= '" & Format(vDtaIni, "yyyyMMdd") & "' AND "
                vSqlselect &= "   DtaEnt <  '" & Format(DateAdd(DateInterval.Day, 1, vDtaFim), "yyyyMMdd") & "' AND "

                vSqlselect &= "   SeqEmp =  " & Str(gnSeqEmp) & " "

                ' This section and the two event sections only write missing files to disk. They
                ' add nothing to the zip; the folder scans at the end pick these files up.
                If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then

                    Dim vSeqReg As Integer
                    Dim vPathArquivo As String
                    Dim vArqXML As String

                    Do While rsDb.Read
                        vSeqReg = gFunMostra(rsDb, "SeqReg", 0)

                        ' The name joins cUF, ano, CNPJ and ModNFe as stored, then serie padded to
                        ' 3 digits and the first and last numbers padded to 9. For example, serie
                        ' "1", start "15" and end "20" give "001000000015000000020". Val turns an
                        ' empty field into 0, which becomes "000" or "000000000".
                        vArqXML = Trim(gFunMostra(rsDb, "cUF", "")) & Trim(gFunMostra(rsDb, "ano", "")) & Trim(gFunMostra(rsDb, "CNPJ", "")) & Trim(gFunMostra(rsDb, "ModNFe", "")) & Format(Val(gFunMostra(rsDb, "serie", "")), "000") & Format(Val(gFunMostra(rsDb, "nNFIni", "")), "000000000") & Format(Val(gFunMostra(rsDb, "nNFFin", "")), "000000000") & "-procInutNFe.xml"

                        ' Model "55" voids go to the main folder; any other model goes to the NFCe
                        ' folder, which is the folder the second scan reads.
                        If gFunMostra(rsDb, "ModNFe", "") = "55" Then
                            vPathArquivo = vPath & "\Autorizados\" & vArqXML
                        Else
                            vPathArquivo = vNFCe_Path_SAT & "\Autorizados\" & vArqXML
                        End If

                        If Dir(vPathArquivo, FileAttribute.Normal) = "" Then

                            ' A second connection is opened because the main connection still has
                            ' rsDb open, and a connection string without multiple active result
                            ' sets allows only one open reader. If this open fails, the error is
                            ' swallowed and the ExecuteScalar below throws instead.
                            Dim MySqlConn1 As New SqlClient.SqlConnection

                            Try
                                MySqlConn1 = New SqlClient.SqlConnection(gConnectSys)

                                MySqlConn1.Open()

                            Catch Exp As Exception

                            End Try


                            Try
                                Dim rsDb_img As SqlClient.SqlCommand = New SqlClient.SqlCommand
                                Dim rsload_img As String
                                Dim vImage As Object

                                vSqlselect = "SELECT ArqXML FROM StMovInutilizaNFe WHERE SeqReg = " & Trim(vSeqReg) & " "
                                rsDb_img.CommandText = vSqlselect
                                rsDb_img.Connection = MySqlConn1

                                ' ExecuteScalar returns the first column of the first row. That is
                                ' Nothing when no row matches and DBNull when the column is NULL;
                                ' the next line maps DBNull to Nothing, so no file is created in
                                ' either case.
                                vImage = rsDb_img.ExecuteScalar

                                rsload_img = If(IsDBNull(vImage), Nothing, vImage)

                                If Not rsload_img Is Nothing Then
                                    Dim sw As StreamWriter
                                    sw = File.CreateText(vPathArquivo)
                                    sw.Write(rsload_img)
                                    sw.Close()
                                End If

                                rsDb_img = Nothing
                                rsload_img = Nothing

                            Finally
                                MySqlConn1.Close()
                            End Try

                            ' The file's last-write time is set to the void's DtaEnt so that the
                            ' cheap timestamp filter in the folder scan reflects the void date,
                            ' not the export time.
                            If File.Exists(vPathArquivo) Then File.SetLastWriteTime(vPathArquivo, gFunMostra(rsDb, "DtaEnt", Now))

                        End If

                    Loop

                    rsDb.Close()

                End If

                vSqlselect = ""
                vSqlselect &= "SELECT "
                vSqlselect &= "   B.ChaveAcesso, "
                vSqlselect &= "   A.* "
                vSqlselect &= "FROM "
                vSqlselect &= "   StMovNotaVdaEvento A "
                ' The LEFT JOIN supplies the note's access key. The filter on B.SeqEmp drops
                ' events whose note is missing, because that column is then NULL.
                vSqlselect &= "   LEFT JOIN StMovNotaVda B ON B.SeqReg = A.SeqRegNFe "
                vSqlselect &= "WHERE "
                vSqlselect &= "   A.dhEvento >= '" & Format(vDtaIni, "yyyyMMdd") & "' AND "
                vSqlselect &= "   A.dhEvento <  '" & Format(DateAdd(DateInterval.Day, 1, vDtaFim), "yyyyMMdd") & "' AND "
                vSqlselect &= "   B.SeqEmp =  " & Str(gnSeqEmp) & " AND "
                vSqlselect &= "   A.ArqXML is not null "

                If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then

                    Dim vSeqReg As Integer
                    Dim vChaveAcesso As String
                    Dim vDescEvento As Integer
                    Dim vPathArquivo As String

                    Do While rsDb.Read
                        vSeqReg = gFunMostra(rsDb, "SeqReg", 0)
                        vChaveAcesso = gFunMostra(rsDb, "ChaveAcesso", "")
                        vDescEvento = gFunMostra(rsDb, "nSeqEvento", 0)

                        ' A cancellation is always named with sequence 01. Any other event uses
                        ' nSeqEvento padded to two digits, for example 3 gives
                        ' "<key>03-procCCeNFe.xml".
                        If gFunMostra(rsDb, "descEvento", "") = "Cancelamento" Then
                            vPathArquivo = Trim(vChaveAcesso) & Format(1, "00") & "-procEventoCancNFe.xml"
                        Else
                            vPathArquivo = Trim(vChaveAcesso) & Format(vDescEvento, "00") & "-procCCeNFe.xml"
                        End If

                        vPathArquivo = vPath & "\Autorizados\" & vPathArquivo

                        If Dir(vPathArquivo, FileAttribute.Normal) = "" Then

                            Dim MySqlConn1 As New SqlClient.SqlConnection

                            Try
                                MySqlConn1 = New SqlClient.SqlConnection(gConnectSys)

                                MySqlConn1.Open()

                            Catch Exp As Exception

                            End Try

                            Try
                                Dim rsDb_img As SqlClient.SqlCommand = New SqlClient.SqlCommand
                                Dim rsload_img As String
                                Dim vImage As Object

                                vSqlselect = "SELECT ArqXML FROM StMovNotaVdaEvento WHERE SeqReg = " & Trim(vSeqReg) & " "
                                rsDb_img.CommandText = vSqlselect
                                rsDb_img.Connection = MySqlConn1

                                vImage = rsDb_img.ExecuteScalar

                                ' Here the scalar is assigned directly, so the query's WHERE
                                ' ArqXML is not null is what keeps a DBNull out of this String.
                                rsload_img = vImage

                                If Not rsload_img Is Nothing Then
                                    Dim sw As StreamWriter
                                    sw = File.CreateText(vPathArquivo)
                                    sw.Write(rsload_img)
                                    sw.Close()
                                End If

                                rsDb_img = Nothing
                                rsload_img = Nothing

                            Finally
                                MySqlConn1.Close()
                            End Try

                            ' Stamping the file with dhEvento lets the scan's first filter, which
                            ' reads the last-write time, see the event date.
                            File.SetLastWriteTime(vPathArquivo, gFunMostra(rsDb, "dhEvento", Now))

                        End If

                    Loop

                    rsDb.Close()

                End If

                vSqlselect = ""
                vSqlselect &= "SELECT "
                vSqlselect &= "   B.ChaveAcesso, "
                vSqlselect &= "   A.* "
                vSqlselect &= "FROM "
                ' NFCe events always use the cancellation name with sequence 01, whatever their
                ' nSeqEvento. They are written to the NFCe folder, which the second scan reads.
                vSqlselect &= "   StMovPedVenda_Evento A "
                vSqlselect &= "   LEFT JOIN StMovPedVenda B ON B.SeqReg = A.SeqRegPed "
                vSqlselect &= "WHERE "
                vSqlselect &= "   A.dhEvento >= '" & Format(vDtaIni, "yyyyMMdd") & "' AND "
                vSqlselect &= "   A.dhEvento <  '" & Format(DateAdd(DateInterval.Day, 1, vDtaFim), "yyyyMMdd") & "' AND "
                vSqlselect &= "   B.SeqEmp =  " & Str(gnSeqEmp) & " AND "
                vSqlselect &= "   A.ArqXML is not null "

                If gSubOpenDynaset(MySqlConn, vSqlselect, rsDb) Then

                    Dim vSeqReg As Integer
                    Dim vChaveAcesso As String
                    Dim vDescEvento As Integer
                    Dim vPathArquivo As String

                    Do While rsDb.Read
                        vSeqReg = gFunMostra(rsDb, "SeqReg", 0)
                        vChaveAcesso = gFunMostra(rsDb, "ChaveAcesso", "")
                        vDescEvento = gFunMostra(rsDb, "nSeqEvento", 0)

                        vPathArquivo = Trim(vChaveAcesso) & Format(1, "00") & "-procEventoCancNFe.xml"

                        vPathArquivo = vNFCe_Path_SAT & "\Autorizados\" & vPathArquivo

                        If Dir(vPathArquivo, FileAttribute.Normal) = "" Then

                            Dim MySqlConn1 As New SqlClient.SqlConnection

                            Try
                                MySqlConn1 = New SqlClient.SqlConnection(gConnectSys)

                                MySqlConn1.Open()

                            Catch Exp As Exception

                            End Try

                            Try
                                Dim rsDb_img As SqlClient.SqlCommand = New SqlClient.SqlCommand
                                Dim rsload_img As String
                                Dim vImage As Object

                                vSqlselect = "SELECT ArqXML FROM StMovPedVenda_Evento WHERE SeqReg = " & Trim(vSeqReg) & " "
                                rsDb_img.CommandText = vSqlselect
                                rsDb_img.Connection = MySqlConn1

                                vImage = rsDb_img.ExecuteScalar

                                rsload_img = vImage

                                If Not rsload_img Is Nothing Then
                                    Dim sw As StreamWriter
                                    sw = File.CreateText(vPathArquivo)
                                    sw.Write(rsload_img)
                                    sw.Close()
                                End If

                                rsDb_img = Nothing
                                rsload_img = Nothing

                            Finally
                                MySqlConn1.Close()
                            End Try

                            File.SetLastWriteTime(vPathArquivo, gFunMostra(rsDb, "dhEvento", Now))

                        End If

                    Loop

                    rsDb.Close()

                End If

                ' Passes 1 to 3 scan the main Autorizados folder for correction letters,
                ' cancellations and voids. Every matching file is considered, including ones left
                ' by earlier runs, not just those written above.
                For ii As Integer = 1 To 3

                    vArquivo = ""

                    If ii = 1 Then
                        ' Dir with a pattern starts a new enumeration and Dir() continues it. No
                        ' other Dir call may run inside this loop, or the enumeration would
                        ' restart on the new pattern.
                        vArquivo = Dir(vPath & "\Autorizados\*-procCCeNFe.xml", FileAttribute.Normal)
                    ElseIf ii = 2 Then
                        vArquivo = Dir(vPath & "\Autorizados\*-procEventoCancNFe.xml", FileAttribute.Normal)
                    ElseIf ii = 3 Then
                        vArquivo = Dir(vPath & "\Autorizados\*-procInutNFe.xml", FileAttribute.Normal)
                    End If

                    Do While vArquivo <> ""

                        Dim dtaCria As Date
                        dtaCria = File.GetLastWriteTime(vPath & "\Autorizados\" & vArquivo)

                        ' The last-write time is only a quick first filter that skips files older
                        ' than the start date before parsing. The real decision uses the date
                        ' inside the XML.
                        If dtaCria >= vDtaIni Then

                            Try
                                Dim poXML As XmlDocument = New XmlDocument
                                Dim poNoRetLote, poGrupo As XmlNode
                                Dim CNPJ_XML As String = ""

                                poXML.Load(vPath & "\Autorizados\" & vArquivo)

                                If ii = 1 Then
                                    ' The registration date comes from the first retEvento and the
                                    ' CNPJ from the first evento. Both are read through their
                                    ' infEvento child, and the text is converted to Date when
                                    ' assigned.
                                    poNoRetLote = poXML.GetElementsByTagName("retEvento").Item(0)
                                    ' //Dados Retorno Lote
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    dtaCria = gFunRetText(poGrupo, "dhRegEvento")

                                    poNoRetLote = poXML.GetElementsByTagName("evento").Item(0)
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    CNPJ_XML = gFunRetText(poGrupo, "CNPJ")


                                ElseIf ii = 2 Then
                                    poNoRetLote = poXML.GetElementsByTagName("retEvento").Item(0)
                                    ' //Dados Retorno Lote
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    dtaCria = gFunRetText(poGrupo, "dhRegEvento")

                                    poNoRetLote = poXML.GetElementsByTagName("evento").Item(0)
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    CNPJ_XML = gFunRetText(poGrupo, "CNPJ")

                                ElseIf ii = 3 Then
                                    ' Voids read the receipt date from retInutNFe/infInut and the
                                    ' CNPJ from inutNFe/infInut instead.
                                    poNoRetLote = poXML.GetElementsByTagName("retInutNFe").Item(0)
                                    ' //Dados Retorno Lote
                                    poGrupo = gFunRetXML(poNoRetLote, "infInut")
                                    dtaCria = gFunRetText(poGrupo, "dhRecbto")

                                    poNoRetLote = poXML.GetElementsByTagName("inutNFe").Item(0)
                                    poGrupo = gFunRetXML(poNoRetLote, "infInut")
                                    CNPJ_XML = gFunRetText(poGrupo, "CNPJ")

                                End If

                                ' Adicionar arquivo a pasta para compactação

                                If dtaCria >= vDtaIni And dtaCria < DateAdd(DateInterval.Day, 1, vDtaFim.Date) And vDocCGC = CNPJ_XML Then

                                    ' This runs only when the XML date falls in the half-open
                                    ' window and the XML CNPJ equals the company's CNPJ. A parse
                                    ' or date-conversion error sends the file to the empty Catch,
                                    ' so it is left out of the archive.
                                    vStatus.Text = "Compactando Arquivo " & vArquivo
                                    vStatus.Refresh()
                                    zip1.AddFile(vPath & "\Autorizados\" & vArquivo)

                                End If

                            Catch ex As Exception

                            End Try

                        End If
                        ' Dir() without arguments returns the next match of the pattern set above,
                        ' or "" when none remain, which ends the loop.
                        vArquivo = Dir()

                    Loop

                Next

                ' The same three-pass scan is repeated on the NFCe folder, using its own name
                ' variable and the same date and CNPJ tests.
                For ii As Integer = 1 To 3

                    Dim vArquivo_nfce As String = ""

                    If ii = 1 Then
                        vArquivo_nfce = Dir(vNFCe_Path_SAT & "\Autorizados\*-procCCeNFe.xml", FileAttribute.Normal)
                    ElseIf ii = 2 Then
                        vArquivo_nfce = Dir(vNFCe_Path_SAT & "\Autorizados\*-procEventoCancNFe.xml", FileAttribute.Normal)
                    ElseIf ii = 3 Then
                        vArquivo_nfce = Dir(vNFCe_Path_SAT & "\Autorizados\*-procInutNFe.xml", FileAttribute.Normal)
                    End If

                    Do While vArquivo_nfce <> ""

                        Dim dtaCria As Date
                        dtaCria = File.GetLastWriteTime(vNFCe_Path_SAT & "\Autorizados\" & vArquivo_nfce)

                        If dtaCria >= vDtaIni Then

                            Try
                                Dim poXML As XmlDocument = New XmlDocument
                                Dim poNoRetLote, poGrupo As XmlNode
                                Dim CNPJ_XML As String = ""

                                poXML.Load(vNFCe_Path_SAT & "\Autorizados\" & vArquivo_nfce)

                                If ii = 1 Then
                                    poNoRetLote = poXML.GetElementsByTagName("retEvento").Item(0)
                                    ' //Dados Retorno Lote
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    dtaCria = gFunRetText(poGrupo, "dhRegEvento")

                                    poNoRetLote = poXML.GetElementsByTagName("evento").Item(0)
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    CNPJ_XML = gFunRetText(poGrupo, "CNPJ")


                                ElseIf ii = 2 Then
                                    poNoRetLote = poXML.GetElementsByTagName("retEvento").Item(0)
                                    ' //Dados Retorno Lote
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    dtaCria = gFunRetText(poGrupo, "dhRegEvento")

                                    poNoRetLote = poXML.GetElementsByTagName("evento").Item(0)
                                    poGrupo = gFunRetXML(poNoRetLote, "infEvento")
                                    CNPJ_XML = gFunRetText(poGrupo, "CNPJ")

                                ElseIf ii = 3 Then
                                    poNoRetLote = poXML.GetElementsByTagName("retInutNFe").Item(0)
                                    ' //Dados Retorno Lote
                                    poGrupo = gFunRetXML(poNoRetLote, "infInut")
                                    dtaCria = gFunRetText(poGrupo, "dhRecbto")

                                    poNoRetLote = poXML.GetElementsByTagName("inutNFe").Item(0)
                                    poGrupo = gFunRetXML(poNoRetLote, "infInut")
                                    CNPJ_XML = gFunRetText(poGrupo, "CNPJ")

                                End If

                                ' Adicionar arquivo a pasta para compactação

                                If dtaCria >= vDtaIni And dtaCria < DateAdd(DateInterval.Day, 1, vDtaFim.Date) And vDocCGC = CNPJ_XML Then

                                    vStatus.Text = "Compactando Arquivo " & vArquivo_nfce
                                    vStatus.Refresh()
                                    zip1.AddFile(vNFCe_Path_SAT & "\Autorizados\" & vArquivo_nfce)

                                End If

                            Catch ex As Exception

                            End Try

                        End If
                        vArquivo_nfce = Dir()

                    Loop

                Next

                ' The archive is written to the dialog's path only here, after every section has
                ' added its files. An exception earlier means no zip is written.
                zip1.Save(saveFileDialog1.FileName)

            End Using

            Finally
                ' rsDb may already be closed by its section; the Finally closes it and the main
                ' connection on every exit path out of the Try.
                If rsDb IsNot Nothing Then rsDb.Close()
                MySqlConn.Close()
            End Try

            ' Reached only when the Try finished without an exception.
            mSubGeraLoteNFe = True

            MessageBox.Show("Arquivo Gerado com sucesso!!!")

        Else

            ' Cancelling the dialog returns False before any connection or query is made.
            mSubGeraLoteNFe = False

            MessageBox.Show("Operação cancelada", "ERRO!!!", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

    End Function

End Class
