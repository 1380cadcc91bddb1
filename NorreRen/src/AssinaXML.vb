Imports System.Xml
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates

Namespace AssinaXML

    ''' <summary>
    ''' Enveloped XML signature as the NF-e layout requires: one Signature per element named by
    ''' the tag (infNFe, infEvento, infInut), placed after it in its parent, referencing its Id
    ''' ("#" &amp; Id), with the enveloped-signature and C14N transforms, SHA-1 digest, RSA-SHA1
    ''' signature and the certificate in KeyInfo.
    ''' </summary>
    Public Class AssinaturaDigital

        Public XMLStringAssinado As String = ""
        Public mensagemResultado As String = ""

        ''' <summary>
        ''' Signs vXML. 0 = signed (the signed text is in XMLStringAssinado, without XML
        ''' declaration); otherwise the reason is in mensagemResultado: 1 no certificate, 2 no
        ''' private key, 3 malformed XML, 4 no element vTag, 5 element without Id, 6 signing failed.
        ''' vDebug "S" shows each step.
        ''' </summary>
        Public Function Assinar(ByVal vXML As String, ByVal vTag As String, ByVal vCert As X509Certificate2, Optional ByVal vDebug As String = "") As Integer
            Dim vDoc As New XmlDocument
            Dim vLista As XmlNodeList

            XMLStringAssinado = ""
            mensagemResultado = ""

            If vCert Is Nothing Then
                mensagemResultado = "Certificado digital não informado"
                Return 1
            End If
            If Not vCert.HasPrivateKey Then
                mensagemResultado = "Certificado digital sem chave privada (série " & vCert.SerialNumber & ")"
                Return 2
            End If

            Try
                vDoc.PreserveWhitespace = False
                vDoc.LoadXml(vXML)
            Catch ex As Exception
                mensagemResultado = "XML mal formado: " & ex.Message
                Return 3
            End Try

            vLista = vDoc.GetElementsByTagName(vTag)
            If vLista.Count = 0 Then
                mensagemResultado = "A tag " & vTag & " não existe no XML"
                Return 4
            End If

            Try
                ' Copied first: the signatures are added to the document while looping.
                For Each vElem As XmlElement In New List(Of XmlNode)(vLista.Cast(Of XmlNode))
                    Dim vId As String = vElem.GetAttribute("Id")
                    If vId = "" Then
                        mensagemResultado = "A tag " & vTag & " não tem o atributo Id"
                        Return 5
                    End If
                    If vDebug = "S" Then MsgBox("Assinando " & vTag & " " & vId)

                    Dim vAssina As New SignedXml(vDoc)
                    vAssina.SigningKey = vCert.PrivateKey
                    vAssina.SignedInfo.CanonicalizationMethod = SignedXml.XmlDsigC14NTransformUrl
                    vAssina.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url

                    Dim vRef As New Reference("#" & vId)
                    vRef.AddTransform(New XmlDsigEnvelopedSignatureTransform)
                    vRef.AddTransform(New XmlDsigC14NTransform)
                    vRef.DigestMethod = SignedXml.XmlDsigSHA1Url
                    vAssina.AddReference(vRef)

                    Dim vInfo As New KeyInfo
                    vInfo.AddClause(New KeyInfoX509Data(vCert))
                    vAssina.KeyInfo = vInfo

                    vAssina.ComputeSignature()
                    vElem.ParentNode.InsertAfter(vDoc.ImportNode(vAssina.GetXml, True), vElem)
                Next

                XMLStringAssinado = vDoc.DocumentElement.OuterXml
                If vDebug = "S" Then MsgBox(XMLStringAssinado)
                Return 0
            Catch ex As Exception
                mensagemResultado = "Erro ao assinar o documento: " & ex.Message
                Return 6
            End Try
        End Function

    End Class

    ''' <summary>
    ''' The signing certificate in the CurrentUser\My store.
    ''' </summary>
    Public Class Certificado

        ''' <summary>
        ''' The certificate with serial number vNroSerie (hex, blanks and case ignored). With an
        ''' empty serial the only certificate with a private key is taken, or the user chooses one
        ''' when there are several. On failure returns Nothing and the reason in vMsg.
        ''' </summary>
        Public Function BuscaNroSerie(ByVal vNroSerie As String, ByRef vMsg As String) As X509Certificate2
            Dim vStore As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            Dim vLista As New X509Certificate2Collection

            vMsg = ""
            vNroSerie = UCase(Replace(Trim(vNroSerie & ""), " ", ""))
            Try
                vStore.Open(OpenFlags.ReadOnly Or OpenFlags.OpenExistingOnly)
                For Each vCert As X509Certificate2 In vStore.Certificates
                    If vNroSerie = "" Then
                        If vCert.HasPrivateKey Then vLista.Add(vCert)
                    ElseIf UCase(vCert.SerialNumber) = vNroSerie Then
                        vLista.Add(vCert)
                    End If
                Next
                vStore.Close()
            Catch ex As Exception
                vMsg = "Erro ao abrir o repositório de certificados: " & ex.Message
                Return Nothing
            End Try

            If vLista.Count = 0 Then
                If vNroSerie = "" Then
                    vMsg = "Nenhum certificado digital com chave privada instalado"
                Else
                    vMsg = "Certificado digital série " & vNroSerie & " não encontrado"
                End If
                Return Nothing
            End If

            If vLista.Count > 1 And vNroSerie = "" Then
                Try
                    vLista = X509Certificate2UI.SelectFromCollection(vLista, "Certificado digital", "Selecione o certificado para assinar a NF-e", X509SelectionFlag.SingleSelection)
                Catch ex As Exception
                    vMsg = "Mais de um certificado instalado: informe o número de série nos parâmetros de NFe"
                    Return Nothing
                End Try
                If vLista.Count = 0 Then
                    vMsg = "Nenhum certificado digital selecionado"
                    Return Nothing
                End If
            End If

            If Not vLista(0).HasPrivateKey Then
                vMsg = "Certificado digital série " & vLista(0).SerialNumber & " sem chave privada"
                Return Nothing
            End If
            Return vLista(0)
        End Function

    End Class

End Namespace
