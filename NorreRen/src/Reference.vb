' Calls remote SOAP operations and returns their replies, pairing each client class derived from
' SoapHttpClientProtocol with an AsyncCompletedEventArgs subclass that carries the result of an
' event-based call. Each operation can be called in three ways: a blocking method, a Begin/End
' pair, or an Async method that raises a Completed event. All three pass the operation's method
' name and an object array to the base Invoke, BeginInvoke or InvokeAsync, then read element 0 of
' the returned array. Each constructor copies its endpoint from a modGL field. The state a client
' instance keeps is a lazily cached completion delegate and, in NfeRecepcao2, a SOAP header value.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Holds the outcome of one event-based call, keeping the raw result array so that Result casts its
''' first element only after the base class has checked for failure or cancellation.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class nfeInutilizacaoNF2CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Index 0 of this array is the operation's return value, and it is read only through Result.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only this assembly can build it. The base constructor stores the exception, the
    ''' cancelled flag and the caller's state, which RaiseExceptionIfNecessary later checks.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws a TargetInvocationException that wraps the stored error, or an
            ' InvalidOperationException if the call was cancelled, so Result never returns a value
            ' from a failed or cancelled call.
            Me.RaiseExceptionIfNecessary
            ' A Nothing element passes through as Nothing, while an element of another type fails
            ' the cast with an InvalidCastException.
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeInutilizacao4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeInutilizacao4")>  _
Public Class NFeInutilizacao4
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Created on the first Async call and reused by later calls on the same instance, so every
    ''' event-based completion of this operation goes through
    ''' OnnfeInutilizacaoNF4OperationCompleted.
    ''' </summary>
    Private nfeInutilizacaoNF4OperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Requests go out in SOAP 1.2 envelopes. NfeRecepcao sets no SoapVersion, so it keeps the
        ' base default.
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' The URL is read from modGL once, at construction. Assigning that field later does not
        ' redirect a client that already exists, although the caller can still set Url on the
        ' instance.
        Me.Url = modGL.gURL_NfeInutilizacao
    End Sub
    
    '''<remarks/>
    Public Event nfeInutilizacaoNF4Completed As nfeInutilizacaoNFCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeInutilizacao4/nfeInutilizacaoNF4", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeInutilizacaoNF4(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeInutilizacao4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeInutilizacao4")> System.Xml.XmlNode
        ' Invoke finds this method's SOAP attributes by the name in this string, so the string
        ' must match the method name exactly. The Bare style sends nfeDadosMsg itself as the body
        ' element, in the namespace given on the parameter.
        Dim results() As Object = Me.Invoke("nfeInutilizacaoNF4", New Object() {nfeDadosMsg})
        ' The reply body element, named nfeResultMsg by the return attribute, comes back as
        ' element 0.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Function BeginnfeInutilizacaoNF4(ByVal nfeDadosMsg As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking. The IAsyncResult it returns must be passed to
        ' EndnfeInutilizacaoNF4 on this same instance.
        Return Me.BeginInvoke("nfeInutilizacaoNF4", New Object() {nfeDadosMsg}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndnfeInutilizacaoNF4(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
        ' EndInvoke waits for the call if it has not finished yet and rethrows any SOAP fault or
        ' transport error, so errors surface here and not in BeginnfeInutilizacaoNF4.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Overloads Sub nfeInutilizacaoNF4Async(ByVal nfeDadosMsg As System.Xml.XmlNode)
        ' Passes Nothing as the user state. The base class tracks pending calls by their state, so
        ' a second call with the same state while the first is still pending is refused.
        Me.nfeInutilizacaoNF4Async(nfeDadosMsg, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub nfeInutilizacaoNF4Async(ByVal nfeDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
        If (Me.nfeInutilizacaoNF4OperationCompleted Is Nothing) Then
            ' AddressOf is evaluated only once per instance, because of the Is Nothing check.
            Me.nfeInutilizacaoNF4OperationCompleted = AddressOf Me.OnnfeInutilizacaoNF4OperationCompleted
        End If
        ' InvokeAsync sends the request in the background and posts the cached delegate through
        ' the synchronization context captured at this call. In a UI program, the Completed event
        ' therefore fires on the thread that started the call.
        Me.InvokeAsync("nfeInutilizacaoNF4", New Object() {nfeDadosMsg}, Me.nfeInutilizacaoNF4OperationCompleted, userState)
    End Sub
    
    Private Sub OnnfeInutilizacaoNF4OperationCompleted(ByVal arg As Object)
        ' nfeInutilizacaoNF4CompletedEvent is the hidden delegate field that Visual Basic creates
        ' for the event. When no handler is attached, the completion, including a failed one, is
        ' dropped without building arguments.
        If (Not (Me.nfeInutilizacaoNF4CompletedEvent) Is Nothing) Then
            ' The base class always passes InvokeCompletedEventArgs here, so this narrowing cast
            ' matches the callback's contract.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error, Cancelled and UserState are forwarded unchanged, so a handler that reads
            ' Result after a failure gets the exception that RaiseExceptionIfNecessary throws.
            RaiseEvent nfeInutilizacaoNF4Completed(Me, New nfeInutilizacaoNF4CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Forwards to the base class, which cancels only a pending Async call started with an
        ' equal userState. Blocking and Begin/End calls are not affected.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class nfeInutilizacaoNF4CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Element 0 holds the reply node of a completed nfeInutilizacaoNF4Async call.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws for a failed or cancelled call before the array is read.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeRecepcaoSoap", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao")>  _
Public Class NfeRecepcao
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Cached on the first nfeRecepcaoLoteAsync call and reused after that.
    ''' </summary>
    Private nfeRecepcaoLoteOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' With no SoapVersion set, this client uses the base default, SOAP 1.1. NfeRecepcao2 reads
        ' the same modGL field but uses SOAP 1.2.
        Me.Url = modGL.gURL_NfeRecepcao
    End Sub
    
    '''<remarks/>
    Public Event nfeRecepcaoLoteCompleted As nfeRecepcaoLoteCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao/nfeRecepcaoLote", RequestNamespace:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao", ResponseNamespace:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function nfeRecepcaoLote(ByVal nfeCabecMsg As String, ByVal nfeDadosMsg As String) As String
        ' The Wrapped style puts both strings inside a nfeRecepcaoLote element in the request
        ' namespace. They travel as text, so any XML in them is escaped and not embedded as nodes.
        Dim results() As Object = Me.Invoke("nfeRecepcaoLote", New Object() {nfeCabecMsg, nfeDadosMsg})
        ' The reply is unwrapped from its response element, and the single string comes back as
        ' element 0.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginnfeRecepcaoLote(ByVal nfeCabecMsg As String, ByVal nfeDadosMsg As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Pair this call with EndnfeRecepcaoLote on the same instance to get the string or the
        ' failure.
        Return Me.BeginInvoke("nfeRecepcaoLote", New Object() {nfeCabecMsg, nfeDadosMsg}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndnfeRecepcaoLote(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any fault raised by the call that BeginnfeRecepcaoLote started.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub nfeRecepcaoLoteAsync(ByVal nfeCabecMsg As String, ByVal nfeDadosMsg As String)
        ' Uses Nothing as the state, so only one call of this kind with a Nothing state can be
        ' pending at a time.
        Me.nfeRecepcaoLoteAsync(nfeCabecMsg, nfeDadosMsg, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub nfeRecepcaoLoteAsync(ByVal nfeCabecMsg As String, ByVal nfeDadosMsg As String, ByVal userState As Object)
        If (Me.nfeRecepcaoLoteOperationCompleted Is Nothing) Then
            Me.nfeRecepcaoLoteOperationCompleted = AddressOf Me.OnnfeRecepcaoLoteOperationCompleted
        End If
        ' Both strings go in the parameter array in the order the method declares them, because
        ' the serializer maps the array by position.
        Me.InvokeAsync("nfeRecepcaoLote", New Object() {nfeCabecMsg, nfeDadosMsg}, Me.nfeRecepcaoLoteOperationCompleted, userState)
    End Sub
    
    Private Sub OnnfeRecepcaoLoteOperationCompleted(ByVal arg As Object)
        ' Skips building the arguments when no handler is attached to nfeRecepcaoLoteCompleted.
        If (Not (Me.nfeRecepcaoLoteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent nfeRecepcaoLoteCompleted(Me, New nfeRecepcaoLoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels only a pending nfeRecepcaoLoteAsync call with an equal userState.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class nfeRecepcaoLoteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws if the call failed or was cancelled, so a string is returned only for a
            ' successful reply.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NfeRecepcao2Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao2")>  _
Public Class NfeRecepcao2
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Read by the SoapHeader attribute on nfeRecepcaoLote2 when a request is built. Because the
    ''' header direction is InOut, the header from the reply can be written back into this field.
    ''' </summary>
    Private nfeCabecMsgValueField As nfeCabecMsg
    
    Private nfeRecepcaoLote2OperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Uses SOAP 1.2, while NfeRecepcao sends to the same modGL URL with SOAP 1.1.
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        Me.Url = modGL.gURL_NfeRecepcao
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
    Public Event nfeRecepcaoLote2Completed As nfeRecepcaoLote2CompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapHeaderAttribute("nfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao2/nfeRecepcaoLote2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRecepcaoLote2(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao2")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NfeRecepcao2")> System.Xml.XmlNode
        ' Set nfeCabecMsgValue before calling. Every call on this instance, including Begin and
        ' Async calls, shares that one property, so concurrent calls on one instance share the
        ' same header.
        Dim results() As Object = Me.Invoke("nfeRecepcaoLote2", New Object() {nfeDadosMsg})
        ' By this point the header in the reply may have replaced the one that was sent, so read
        ' nfeCabecMsgValue again if the server's header is needed.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Function BeginnfeRecepcaoLote2(ByVal nfeDadosMsg As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The header is taken from nfeCabecMsgValue, just as in the blocking call.
        Return Me.BeginInvoke("nfeRecepcaoLote2", New Object() {nfeDadosMsg}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndnfeRecepcaoLote2(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
        ' Rethrows any fault raised by the call that BeginnfeRecepcaoLote2 started.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Overloads Sub nfeRecepcaoLote2Async(ByVal nfeDadosMsg As System.Xml.XmlNode)
        Me.nfeRecepcaoLote2Async(nfeDadosMsg, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub nfeRecepcaoLote2Async(ByVal nfeDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
        If (Me.nfeRecepcaoLote2OperationCompleted Is Nothing) Then
            Me.nfeRecepcaoLote2OperationCompleted = AddressOf Me.OnnfeRecepcaoLote2OperationCompleted
        End If
        ' Starts the background call. Completion comes back through
        ' OnnfeRecepcaoLote2OperationCompleted on the captured synchronization context.
        Me.InvokeAsync("nfeRecepcaoLote2", New Object() {nfeDadosMsg}, Me.nfeRecepcaoLote2OperationCompleted, userState)
    End Sub
    
    Private Sub OnnfeRecepcaoLote2OperationCompleted(ByVal arg As Object)
        ' No arguments are built when nothing is subscribed to nfeRecepcaoLote2Completed.
        If (Not (Me.nfeRecepcaoLote2CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent nfeRecepcaoLote2Completed(Me, New nfeRecepcaoLote2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Affects only nfeRecepcaoLote2Async calls started with an equal userState.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class nfeRecepcaoLote2CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws for a failed or cancelled call before reading element 0.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="NFeRecepcaoEvento4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")>  _
Public Class NFeRecepcaoEvento4
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Private nfeRecepcaoEvento4OperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
        ' Reads a different modGL field from the other clients, and reads it once, at
        ' construction.
        Me.Url = modGL.gURL_RecepcaoEvento
    End Sub
    
    '''<remarks/>
    Public Event nfeRecepcaoEvento4Completed As nfeRecepcaoEvento4CompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4/nfeRecepcaoEvento", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function nfeRecepcaoEvento4(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")> ByVal nfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute("nfeResultMsg", [Namespace]:="http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4")> System.Xml.XmlNode
        ' The string passed to Invoke is the method name, which is used to find the attributes.
        ' The SOAPAction sent to the service comes from the attribute and ends in
        ' nfeRecepcaoEvento, without the 4.
        Dim results() As Object = Me.Invoke("nfeRecepcaoEvento4", New Object() {nfeDadosMsg})
        ' The reply element nfeResultMsg comes back as an XmlNode at index 0.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Function BeginnfeRecepcaoEvento4(ByVal nfeDadosMsg As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Must be paired with EndnfeRecepcaoEvento4 on this same instance.
        Return Me.BeginInvoke("nfeRecepcaoEvento4", New Object() {nfeDadosMsg}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndnfeRecepcaoEvento4(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
        ' Rethrows any fault from the call that BeginnfeRecepcaoEvento4 started.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    '''<remarks/>
    Public Overloads Sub nfeRecepcaoEvento4Async(ByVal nfeDadosMsg As System.Xml.XmlNode)
        ' Uses Nothing as the state, so a second call of this kind with a Nothing state cannot be
        ' pending at the same time as the first.
        Me.nfeRecepcaoEvento4Async(nfeDadosMsg, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub nfeRecepcaoEvento4Async(ByVal nfeDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
        If (Me.nfeRecepcaoEvento4OperationCompleted Is Nothing) Then
            ' Cached once per instance and reused by later Async calls.
            Me.nfeRecepcaoEvento4OperationCompleted = AddressOf Me.OnnfeRecepcaoEvento4OperationCompleted
        End If
        Me.InvokeAsync("nfeRecepcaoEvento4", New Object() {nfeDadosMsg}, Me.nfeRecepcaoEvento4OperationCompleted, userState)
    End Sub
    
    Private Sub OnnfeRecepcaoEvento4OperationCompleted(ByVal arg As Object)
        ' Completions are dropped when nothing is attached to nfeRecepcaoEvento4Completed.
        If (Not (Me.nfeRecepcaoEvento4CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Forwards the base arguments unchanged, so errors reach the handler only through
            ' Result or Error.
            RaiseEvent nfeRecepcaoEvento4Completed(Me, New nfeRecepcaoEvento4CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels only a pending nfeRecepcaoEvento4Async call with an equal userState.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class nfeRecepcaoEvento4CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws for a failed or cancelled call, so element 0 is read only after a successful
            ' reply.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class
