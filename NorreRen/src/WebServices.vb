' NF-e web-service client proxies that modEnvia creates and calls late-bound, in the form of the
' proxies in Reference.vb: SOAP 1.2, document/literal, the XML message in and the reply node out.
' Each takes its address from the modGL.gURL_* global that modEnvia sets before creating it.

' ---- version 4.00 ----

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")>  _
Public Class NfeAutorizacao4
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Runs the SoapHttpClientProtocol constructor first. It builds the description of this
        ' class's web methods from their attributes and gives the instance the default request
        ' timeout of 100 seconds. The two lines after it change only the SOAP version and the
        ' address.
        MyBase.New
        ' SOAP 1.2 changes the envelope namespace and posts the request as application/soap+xml,
        ' with the action carried in the content type instead of a SOAPAction header. Without this
        ' line the default SOAP 1.1 would send a text/xml envelope.
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' The address is copied from the global once, here, so a later change to
        ' modGL.gURL_NfeRecepcao does not reach an instance that already exists. To reach another
        ' endpoint, create a new instance or assign Url again.
        Me.Url = modGL.gURL_NfeRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4/nfeAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> System.Xml.XmlNode
        ' Invoke finds this method's SOAP metadata by the name passed, so the string must equal
        ' the function name. With Bare style the node becomes the only child of the Body, as an
        ' nfeDadosMsg element in the NFeAutorizacao4 namespace. A SOAP fault from the server
        ' surfaces as a SoapException and a transport failure as a WebException.
        Dim results() As Object = Me.Invoke("nfeAutorizacaoLote", New Object() {nfeDadosMsg})
        ' Element 0 of results is the deserialized nfeResultMsg element of the reply, and the cast
        ' only retypes it.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")>  _
Public Class NFeAutorizacao4_SVAN2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Except for the class name, the binding, action, namespaces and address source are the
        ' same as in NfeAutorizacao4, so choosing this class instead of that one changes nothing
        ' on the wire.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Reads the same global as every other authorization proxy in this file, so the endpoint
        ' depends only on what modGL.gURL_NfeRecepcao held when this constructor ran.
        Me.Url = modGL.gURL_NfeRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4/nfeAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> System.Xml.XmlNode
        ' The node is serialized into the Body as given. The proxy does not sign, check or reshape
        ' the lote, so nfeDadosMsg must already be the complete message.
        Dim results() As Object = Me.Invoke("nfeAutorizacaoLote", New Object() {nfeDadosMsg})
        ' The returned node belongs to a document created while the response was read, not to the
        ' document of nfeDadosMsg. It must be imported before it is inserted into another
        ' XmlDocument.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")>  _
Public Class NFeAutorizacao4_SVRS
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' After the base constructor, ClientCertificates is empty. Any client certificate the
        ' server requires for the TLS connection has to be added to the instance before the call.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Same source as the other authorization proxies, so a single global setting decides where
        ' all of them post.
        Me.Url = modGL.gURL_NfeRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4/nfeAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> System.Xml.XmlNode
        ' The call is synchronous: the thread blocks until the reply arrives or until the Timeout
        ' inherited from the base class runs out.
        Dim results() As Object = Me.Invoke("nfeAutorizacaoLote", New Object() {nfeDadosMsg})
        ' When the reply is read without a SOAP fault, the element the attribute names
        ' (nfeResultMsg) is what ends up in results(0).
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")>  _
Public Class NFeAutorizacao4MT
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Construction is identical to the other NFeAutorizacao4 variants; only the class name
        ' tells this proxy apart.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' The address comes from the same global as the other NFeAutorizacao4 proxies, so this
        ' class does not carry an endpoint of its own.
        Me.Url = modGL.gURL_NfeRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4/nfeAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeAutorizacao4")> System.Xml.XmlNode
        ' Same operation and action as NfeAutorizacao4, so a message accepted by one of these
        ' proxies is sent identically by this one.
        Dim results() As Object = Me.Invoke("nfeAutorizacaoLote", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeRetAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")>  _
Public Class NFeRetAutorizacao4
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Starts the receipt-query proxy. The base constructor again supplies the defaults for
        ' timeout and connection handling.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Reads gURL_NfeRetRecepcao, not gURL_NfeRecepcao, so the lote submission and the receipt
        ' query can go to different addresses. Both globals need values when both proxies are
        ' used.
        Me.Url = modGL.gURL_NfeRetRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4/nfeRetAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRetAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> System.Xml.XmlNode
        ' Posts to the nfeRetAutorizacaoLote action of the NFeRetAutorizacao4 namespace. The body
        ' element keeps the name nfeDadosMsg, taken from the parameter, because with Bare style
        ' the method name does not appear in the message.
        Dim results() As Object = Me.Invoke("nfeRetAutorizacaoLote", New Object() {nfeDadosMsg})
        ' The receipt query's reply comes back as the nfeResultMsg element of the
        ' NFeRetAutorizacao4 namespace, cast to XmlNode.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeRetAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")>  _
Public Class NFeRetAutorizacao4_SVAN2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' The receipt-query variants below share this construction; only their class names differ.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Same address source as NFeRetAutorizacao4, so changing gURL_NfeRetRecepcao affects every
        ' receipt-query proxy created afterwards.
        Me.Url = modGL.gURL_NfeRetRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4/nfeRetAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRetAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> System.Xml.XmlNode
        ' Identical on the wire to NFeRetAutorizacao4.nfeRetAutorizacaoLote: same action,
        ' namespaces and element names.
        Dim results() As Object = Me.Invoke("nfeRetAutorizacaoLote", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeRetAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")>  _
Public Class NFeRetAutorizacao4_SVRS
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Another receipt-query proxy; nothing in its setup differs from the ones above except the
        ' type name.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        Me.Url = modGL.gURL_NfeRetRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4/nfeRetAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRetAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> System.Xml.XmlNode
        ' Invoke raises an exception instead of returning when the server answers with a SOAP
        ' fault, so a returned node is a regular reply.
        Dim results() As Object = Me.Invoke("nfeRetAutorizacaoLote", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeRetAutorizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")>  _
Public Class NFeRetAutorizacao4_SVC
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' The constructor of this variant matches the other receipt-query proxies.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Reads the same global as the other three receipt-query classes, so the proxy chosen and
        ' the address used are independent of each other.
        Me.Url = modGL.gURL_NfeRetRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4/nfeRetAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRetAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRetAutorizacao4")> System.Xml.XmlNode
        ' Same operation as the other NFeRetAutorizacao4 proxies; the .NET method name matches the
        ' string passed to Invoke, as the lookup requires.
        Dim results() As Object = Me.Invoke("nfeRetAutorizacaoLote", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeConsultaProtocolo4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")>  _
Public Class NFeConsulta4
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Status-query proxy for version 4.00. The base constructor runs before the version and
        ' address are set.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' The status-query proxies read gURL_NfeConsulta, an address separate from those of
        ' submission and receipt.
        Me.Url = modGL.gURL_NfeConsulta
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4/nfeConsultaNF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeConsultaNF4(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> System.Xml.XmlNode
        ' The .NET method is named nfeConsultaNF4, but the action on the wire is nfeConsultaNF,
        ' taken from the attribute. Invoke needs the .NET name, and the request element is still
        ' nfeDadosMsg, so the different name does not reach the server.
        Dim results() As Object = Me.Invoke("nfeConsultaNF4", New Object() {nfeDadosMsg})
        ' Returns the nfeResultMsg element of the NFeConsultaProtocolo4 namespace.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeConsultaProtocolo4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")>  _
Public Class NFeConsulta4_SVAN2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' The constructor is the same as NFeConsulta4's; the classes differ only in name and in
        ' the .NET name of the query method.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        Me.Url = modGL.gURL_NfeConsulta
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4/nfeConsultaNF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeConsultaNF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> System.Xml.XmlNode
        ' Here the method is named nfeConsultaNF, not nfeConsultaNF4 as on NFeConsulta4. A
        ' late-bound caller has to use nfeConsultaNF on this class, although the SOAP message sent
        ' is the same.
        Dim results() As Object = Me.Invoke("nfeConsultaNF", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeConsultaProtocolo4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")>  _
Public Class NFeConsulta4_SVC
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Setup matches the other status-query proxies.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Same address source as the other 4.00 status-query classes.
        Me.Url = modGL.gURL_NfeConsulta
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4/nfeConsultaNF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeConsultaNF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> System.Xml.XmlNode
        ' Same action and element names as NFeConsulta4; only the callable name nfeConsultaNF
        ' differs from that class.
        Dim results() As Object = Me.Invoke("nfeConsultaNF", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeConsultaProtocolo4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")>  _
Public Class NFeConsulta4CE
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Another status-query variant with the same constructor.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        Me.Url = modGL.gURL_NfeConsulta
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4/nfeConsultaNF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeConsultaNF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeConsultaProtocolo4")> System.Xml.XmlNode
        ' As in the _SVAN2 and _SVC variants, the callable name is nfeConsultaNF.
        Dim results() As Object = Me.Invoke("nfeConsultaNF", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeRecepcaoEvento4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")>  _
Public Class NFeRecepcaoEvento4_SVAN2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Event-submission proxy for version 4.00. The base constructor supplies the defaults.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Reads gURL_RecepcaoEvento, which the 3.10 RecepcaoEvento proxy also uses, so one global
        ' value serves both versions.
        Me.Url = modGL.gURL_RecepcaoEvento
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4/nfeRecepcaoEvento", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRecepcaoEvento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")> System.Xml.XmlNode
        ' Sends the event message to the nfeRecepcaoEvento action and expects the reply in
        ' nfeResultMsg of the NFeRecepcaoEvento4 namespace.
        Dim results() As Object = Me.Invoke("nfeRecepcaoEvento", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeRecepcaoEvento4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")>  _
Public Class NFeRecepcaoEvento4_AN
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Event proxy with the same construction as NFeRecepcaoEvento4_SVAN2 but a different
        ' operation.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Same global as the other event proxies, so the address must fit whichever of the two
        ' classes is created.
        Me.Url = modGL.gURL_RecepcaoEvento
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4/nfeRecepcaoEventoNF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRecepcaoEventoNF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeRecepcaoEventoNFResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")> System.Xml.XmlNode
        ' Unlike NFeRecepcaoEvento4_SVAN2, this posts to the nfeRecepcaoEventoNF action. It reads
        ' the reply from an element named nfeRecepcaoEventoNFResult, not nfeResultMsg, in the same
        ' NFeRecepcaoEvento4 namespace.
        Dim results() As Object = Me.Invoke("nfeRecepcaoEventoNF", New Object() {nfeDadosMsg})
        ' The node returned is the content the serializer matched as nfeRecepcaoEventoNFResult.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeDistribuicaoDFeSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe")>  _
Public Class NFeDistribuicaoDFe
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' Document-distribution proxy; its constructor follows the same pattern as the others.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' The only proxy that reads gURL_NFeDistribuicaoDFe.
        Me.Url = modGL.gURL_NFeDistribuicaoDFe
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe/nfeDistDFeInteresse", RequestNamespace:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe", ResponseNamespace:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeDistribuicaoDFe", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function nfeDistDFeInteresse(ByVal nfeDadosMsg As System.Xml.XmlNode) As System.Xml.XmlNode
        ' Uses Wrapped style, unlike every other proxy here. The Body holds an nfeDistDFeInteresse
        ' element in the request namespace, with nfeDadosMsg inside it. The reply is expected as
        ' nfeDistDFeInteresseResponse containing nfeDistDFeInteresseResult, both in the response
        ' namespace.
        Dim results() As Object = Me.Invoke("nfeDistDFeInteresse", New Object() {nfeDadosMsg})
        ' results(0) is taken from inside the nfeDistDFeInteresseResult wrapper, so the caller
        ' gets the content and not the wrapper elements.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

' ---- version 3.10 (nfeCabecMsg header) ----

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeAutorizacaoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao")>  _
Public Class NfeAutorizacao
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Backing store for the header. It stays Nothing until a caller assigns nfeCabecMsgValue and
    ''' is kept between calls on the same instance, so one assignment serves every later call.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' The 3.10 submission proxy shares gURL_NfeRecepcao with the 4.00 ones, so the global's
        ' value decides which version's endpoint the instance reaches.
        Me.Url = modGL.gURL_NfeRecepcao
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            ' The SoapHeaderAttribute on the method names this property, so the object it returns
            ' when Invoke runs is what is written into the envelope header.
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            ' Besides callers, the header machinery also uses this setter: with direction InOut, a
            ' nfeCabecMsg header found in the reply is stored here after the call.
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao/nfeAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeAutorizacaoLoteResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao")> System.Xml.XmlNode
        ' Unlike the 4.00 proxies, this call also writes the header taken from nfeCabecMsgValue.
        ' The reply is read from nfeAutorizacaoLoteResult, not nfeResultMsg.
        Dim results() As Object = Me.Invoke("nfeAutorizacaoLote", New Object() {nfeDadosMsg})
        ' The header returned by the server, if any, is already in nfeCabecMsgValue when this line
        ' returns the body node.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeAutorizacaoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao3")>  _
Public Class NfeAutorizacao3
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Per-instance header store, separate from NfeAutorizacao's field, so each proxy instance
    ''' needs its own assignment.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Same address global as NfeAutorizacao; the two differ in the namespace of the binding,
        ' the action and the elements.
        Me.Url = modGL.gURL_NfeRecepcao
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            ' Assigning a new nfeCabecMsg replaces the header for all later calls on this
            ' instance; changing cUF or versaoDados on the object already assigned has the same
            ' effect.
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao3/nfeAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao3")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeAutorizacaoLoteResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeAutorizacao3")> System.Xml.XmlNode
        ' Same message layout as NfeAutorizacao but in the NfeAutorizacao3 namespace, header
        ' included.
        Dim results() As Object = Me.Invoke("nfeAutorizacaoLote", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeRetAutorizacaoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao")>  _
Public Class NfeRetAutorizacao
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Holds the header for the 3.10 receipt query, with the same lifetime rules as the other
    ''' header fields.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Uses the receipt-query global, like the 4.00 NFeRetAutorizacao4 classes.
        Me.Url = modGL.gURL_NfeRetRecepcao
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            ' Read during Invoke to build the header block.
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao/nfeRetAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRetAutorizacaoLote(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeRetAutorizacaoLoteResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao")> System.Xml.XmlNode
        ' Sends the header plus the body and expects the nfeRetAutorizacaoLoteResult element in
        ' the NfeRetAutorizacao namespace.
        Dim results() As Object = Me.Invoke("nfeRetAutorizacaoLote", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeRetAutorizacaoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao3")>  _
Public Class NfeRetAutorizacao3
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Header store for NfeRetAutorizacao3, independent of the other classes.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Same address source as NfeRetAutorizacao.
        Me.Url = modGL.gURL_NfeRetRecepcao
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao3/NfeRetAutorizacaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRetAutorizacao(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao3")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeRetAutorizacaoResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetAutorizacao3")> System.Xml.XmlNode
        ' Here the .NET name is nfeRetAutorizacao, the action ends in NfeRetAutorizacaoLote as
        ' written in the attribute, and the reply element is nfeRetAutorizacaoResult. Late-bound
        ' callers must use nfeRetAutorizacao on this class.
        Dim results() As Object = Me.Invoke("nfeRetAutorizacao", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeConsultaSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta")>  _
Public Class NfeConsulta
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Header store for the 3.10 status query.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Shares gURL_NfeConsulta with the 4.00 and 2.00 status-query proxies.
        Me.Url = modGL.gURL_NfeConsulta
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta/nfeConsultaNF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeConsultaNF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeConsultaNFResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta")> System.Xml.XmlNode
        ' Posts to nfeConsultaNF with the header and reads nfeConsultaNFResult in the NfeConsulta
        ' namespace.
        Dim results() As Object = Me.Invoke("nfeConsultaNF", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeConsultaSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta3")>  _
Public Class NfeConsulta3
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Header store for NfeConsulta3; it starts out Nothing like the others.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        Me.Url = modGL.gURL_NfeConsulta
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta3/nfeConsultaNF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeConsultaNF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta3")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeConsultaNFResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta3")> System.Xml.XmlNode
        ' Same method name and operation as NfeConsulta; only the namespace, NfeConsulta3,
        ' differs.
        Dim results() As Object = Me.Invoke("nfeConsultaNF", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="RecepcaoEventoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/RecepcaoEvento")>  _
Public Class RecepcaoEvento
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Header store for the 3.10 event submission.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Same global as the 4.00 event proxies.
        Me.Url = modGL.gURL_RecepcaoEvento
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/RecepcaoEvento/nfeRecepcaoEvento", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRecepcaoEvento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/RecepcaoEvento")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeRecepcaoEventoResult", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/RecepcaoEvento")> System.Xml.XmlNode
        ' Sends the event with the header and reads the reply from nfeRecepcaoEventoResult.
        Dim results() As Object = Me.Invoke("nfeRecepcaoEvento", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

' ---- version 2.00 ----

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeConsulta2Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta2")>  _
Public Class NfeConsulta2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Header store for the 2.00 status query, which also carries nfeCabecMsg.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' A third status-query version that reads gURL_NfeConsulta.
        Me.Url = modGL.gURL_NfeConsulta
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta2/nfeConsultaNF2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeConsultaNF2(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta2")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeConsultaNF2Result", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeConsulta2")> System.Xml.XmlNode
        ' Method, action and reply element all carry the 2 suffix: nfeConsultaNF2 and
        ' nfeConsultaNF2Result.
        Dim results() As Object = Me.Invoke("nfeConsultaNF2", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeInutilizacao2Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeInutilizacao2")>  _
Public Class NfeInutilizacao2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Header store for the number-voiding request.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg

    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' The only proxy that reads gURL_NfeInutilizacao.
        Me.Url = modGL.gURL_NfeInutilizacao
    End Sub

    '''<remarks/>
    Public Property nfeCabecMsgValue() As nfeCabecMsg
        Get
            Return Me.nfeCabecMsgValueField
        End Get
        Set
            Me.nfeCabecMsgValueField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeInutilizacao2/nfeInutilizacaoNF2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeInutilizacaoNF2(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeInutilizacao2")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeInutilizacaoNF2Result", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeInutilizacao2")> System.Xml.XmlNode
        ' Posts to nfeInutilizacaoNF2 with the header and returns the node read from
        ' nfeInutilizacaoNF2Result.
        Dim results() As Object = Me.Invoke("nfeInutilizacaoNF2", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeRetRecepcao2Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetRecepcao2")>  _
Public Class NfeRetRecepcao2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' A 2.00 proxy with no header field and no SoapHeaderAttribute, so its envelope carries
        ' only the Body.
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Reads the receipt-query global, like NfeRetAutorizacao and the 4.00 receipt proxies.
        Me.Url = modGL.gURL_NfeRetRecepcao
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetRecepcao2/nfeRetRecepcao2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRetRecepcao2(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetRecepcao2")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeRetRecepcao2Result", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRetRecepcao2")> System.Xml.XmlNode
        ' Sends nfeDadosMsg to nfeRetRecepcao2 and reads nfeRetRecepcao2Result, with no header in
        ' either direction.
        Dim results() As Object = Me.Invoke("nfeRetRecepcao2", New Object() {nfeDadosMsg})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
End Class

' ---- SOAP header of the 2.00/3.10 services ----

''' <summary>
''' Header nfeCabecMsg (cUF, versaoDados). It names no XML namespace of its own, so it is written in
''' the namespace of the service whose proxy sends it.
''' </summary>
Public Class nfeCabecMsg
    Inherits System.Web.Services.Protocols.SoapHeader

    ''' <summary>
    ''' Serialized through the cUF property as a child element of the header. While it is Nothing,
    ''' the XmlSerializer writes no cUF element.
    ''' </summary>
    Private cUFField As String

    ''' <summary>
    ''' Serialized as the versaoDados child element; like cUF, it is left out of the header while it
    ''' is Nothing.
    ''' </summary>
    Private versaoDadosField As String

    '''<remarks/>
    Public Property cUF() As String
        Get
            ' Read by the serializer when the header is written, so the value at call time is what
            ' the server receives.
            Return Me.cUFField
        End Get
        Set
            ' Also set by the deserializer when an InOut header comes back in the reply.
            Me.cUFField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property versaoDados() As String
        Get
            ' Read by the serializer when the header is written.
            Return Me.versaoDadosField
        End Get
        Set
            ' Filled from the reply header after an InOut call, as well as by callers before it.
            Me.versaoDadosField = Value
        End Set
    End Property
End Class

' ---- completion events of the proxies in Reference.vb ----

'''<remarks/>
Public Delegate Sub nfeInutilizacaoNFCompletedEventHandler(ByVal sender As Object, ByVal e As nfeInutilizacaoNF4CompletedEventArgs)

'''<remarks/>
Public Delegate Sub nfeRecepcaoLoteCompletedEventHandler(ByVal sender As Object, ByVal e As nfeRecepcaoLoteCompletedEventArgs)

'''<remarks/>
Public Delegate Sub nfeRecepcaoLote2CompletedEventHandler(ByVal sender As Object, ByVal e As nfeRecepcaoLote2CompletedEventArgs)

'''<remarks/>
Public Delegate Sub nfeRecepcaoEvento4CompletedEventHandler(ByVal sender As Object, ByVal e As nfeRecepcaoEvento4CompletedEventArgs)
