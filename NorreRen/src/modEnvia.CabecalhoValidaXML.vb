' Builds the SOAP header XML for fiscal web-service calls, validates fiscal XML files against an
' XSD schema, pauses for a set number of seconds, and prepares shared state when a print job
' starts. The header is written to a temporary file under the configured path, read back as text,
' and the file is deleted. Validation and printing both work through module-level fields: error
' flags and message for the first, status, parameter and counter fields for the second.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class modEnvia

    ''' <summary>
    ''' Returns the header as a string, built with no indentation so the text holds no added
    ''' whitespace.
    ''' </summary>
    Function mFunCriaCabecalho(ByVal vVersao As String, ByVal vVersaoDados As String)
        Dim vNomPath As String
        vNomPath = modGL.gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        Dim xmlCabec As New XmlTextWriter(vNomPath & "\Temporario\cabec.xml", System.Text.Encoding.UTF8)
        xmlCabec.WriteStartDocument()
        xmlCabec.Formatting = Formatting.None
        xmlCabec.Indentation = 0
        xmlCabec.WriteStartElement("cabecMsg")
        xmlCabec.WriteAttributeString("xmlns", "http://www.portalfiscal.inf.br/nfe")
        xmlCabec.WriteAttributeString("versao", vVersao)
        xmlCabec.WriteStartElement("versaoDados")
        xmlCabec.WriteString(vVersaoDados)
        xmlCabec.WriteEndElement()
        xmlCabec.WriteEndElement()
        xmlCabec.Flush()
        xmlCabec.Close()
        ' The file must be closed before reading and is killed afterwards, so only the returned
        ' text survives the call.
        Dim re As StreamReader = File.OpenText(vNomPath & "\Temporario\cabec.xml")
        Dim retorno As Object = re.ReadToEnd()
        re.Close()
        Kill(vNomPath & "\Temporario\cabec.xml")
        mFunCriaCabecalho = retorno
    End Function

    Sub mSubPausa(ByVal vTempo As Integer)
        Dim vDatFim As Date
        vDatFim = Now
        ' Busy-waits, keeping the CPU busy for the whole wait; a zero or negative vTempo returns
        ' at once.
        Do While Now < DateAdd(DateInterval.Second, vTempo, vDatFim)
            'Loop Empty
        Loop
    End Sub

    Function mFunValidaXML(ByVal vNomArqXML As String, ByVal vNomArqXSD As String) As Boolean

        Dim objXDocument As New System.Xml.XmlDocument()
        objXDocument.XmlResolver = Nothing
        objXDocument.Load(vNomArqXML)
        objXDocument.Schemas.Add("http://www.portalfiscal.inf.br/nfe", vNomArqXSD)
        Dim objValEventHand As New System.Xml.Schema.ValidationEventHandler(AddressOf ValidationEventHandler)
        ' Both fields are reset before Validate so errors from an earlier call cannot fail this
        ' one.
        mbErrCen = False
        msErroStrCen = ""
        objXDocument.Validate(objValEventHand)
        If mbErrCen Then
            If InStr(msErroStrCen, "http://www.portalfiscal.inf.br/nfe:", vbTextCompare) > 0 Then
                ' The prefix is 35 characters, so a match at position 1 keeps text from position
                ' 35, the colon itself, onward.
                msErroStrCen = Mid(msErroStrCen, InStr(msErroStrCen, "http://www.portalfiscal.inf.br/nfe:", vbTextCompare) + Len("http://www.portalfiscal.inf.br/nfe:") - 1)
            End If
            mFunValidaXML = False
        Else
            mFunValidaXML = True
        End If
    End Function

    '-------------------------------
    '-------------------------------


    Sub mSubBeginPrintDanfe(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

        gSubAbreDatabase()
        Dim vdtrLeitura As SqlDataReader = Nothing
        Dim vSql As String = ""

        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   A.StatusNFE  "
        vSql = vSql & "FROM "
        vSql = vSql & "   StMovNotaVda A "
        vSql = vSql & "WHERE "
        vSql = vSql & "   A.SeqReg = " & Trim(mnSeqRegImp) & " "
        ' If no row is found, gParImpRasc keeps its previous value.
        If gSubOpenDynaset(gDbSys, vSql, vdtrLeitura) Then
            If vdtrLeitura.Read Then
                ' A status below 5 prints the document as a draft.
                If gFunMostra(vdtrLeitura, "StatusNFE", 0) < 5 Then
                    gParImpRasc = True
                Else
                    gParImpRasc = False 'imprime normalmente
                End If
            End If
            vdtrLeitura.Close()
        End If

        ' The second argument of each call is the default used when the parameter is not set.
        gParNfeDecVlrUnit = gFunPegaParametro("gParNfeDecVlrUnit", "2")
        gParNfeDecICMS = gFunPegaParametro("gParNfeDecICMS", "0")
        gParNfeImpDadAdic = gFunPegaParametro("gParNfeImpDadAdic", "1")
        gParHabUniNFe = gFunPegaParametro("gParHabUniNFe", "0")

        ' Per-job counters and the correction-letter flags start fresh for each print job.
        mnSeqOrdImp = "0"
        msDescComp = ""
        mnQtdPag = 0
        mnIndPag = 0
        mnTemCCe = False
        mnFlaImpCCe = False
        mnSeqEvento = 0

    End Sub


End Class
