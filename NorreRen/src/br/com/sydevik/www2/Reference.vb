' Client proxy that calls a remote SOAP web service over HTTP, giving each remote operation one
' blocking method and two event-based asynchronous overloads. Blocking methods pass their
' arguments as an object array to the inherited Invoke and cast the array it returns, where index
' 0 holds the return value and later indexes hold ByRef outputs. Asynchronous overloads pass the
' same array to InvokeAsync with a completion callback that is created once and cached; that
' callback wraps the result in typed event args and raises the matching Completed event. The
' endpoint address is read from application settings in the constructor. The Url and
' UseDefaultCredentials wrappers share one flag, and that flag decides whether default credentials
' are switched off when the address changes.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace br.com.sydevik.www2
    
    ''' <summary>
    ''' The binding name and namespace here, together with the SOAPAction string on each method,
    ''' must match what the service expects. DesignerCategory "code" keeps the designer from opening
    ''' the class as a component. DebuggerStepThrough makes the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="validaempresaSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class validaempresa
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each completion delegate stays Nothing until the first asynchronous call of its
        ''' operation. After that, every later asynchronous call of that operation reuses the same
        ''' delegate instance.
        ''' </summary>
        Private verificaCNPJOperationCompleted As System.Threading.SendOrPostCallback
        
        Private verificaCNPJ2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private verificaCNPJ4OperationCompleted As System.Threading.SendOrPostCallback
        
        Private cadastraempresaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cadastraempresa_newOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GeraChaveProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GeraChaveProduto_EstoqueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaUpdate_EstoqueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificaUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private gravalogOperationCompleted As System.Threading.SendOrPostCallback
        
        Private verificaregistroOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only after the constructor itself turned default credentials on for a local
        ''' address, and only until a caller assigns UseDefaultCredentials. In every other state it
        ''' is True, and the Url setter then leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The order of the steps below matters, because both the Url and UseDefaultCredentials
        ''' assignments go through the shadowed setters that read and write the shared flag.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' When this line runs, the base address has not been set yet.
            ' IsLocalFileSystemWebService therefore returns False for the old address, and the
            ' setter's credential reset cannot fire here.
            Me.Url = My.MySettings.Default.NorreRen_br_com_sydevik_www2_validaempresa
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigning through the shadowed property sets the flag to True as a side effect.
                ' That is why the next line must come after it.
                Me.UseDefaultCredentials = true
                ' Clearing the flag marks the credential choice as automatic. If these two lines
                ' were swapped, the flag would stay True, and moving to a non-local address would
                ' keep default credentials switched on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' An address that is not local counts as a settled choice, so later Url changes
                ' never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving away from a local address can withdraw the default
        ''' credentials the constructor switched on.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The old address is read from MyBase.Url before it is overwritten. Example: the
                ' proxy was built with host localhost at port 8080, no caller has set credentials,
                ' and the new address names another host. The three tests come out True, True and
                ' True, so default credentials are switched off.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False. Going through the
                    ' shadowed setter would mark the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base address is assigned on every path, including when the credential test
                ' fails.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment by a caller counts as explicit, even one that repeats the current value.
        ''' After it, the Url setter never changes credentials again.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event receives the error and cancellation state together with any
        ''' results. Handlers should check those before reading a result.
        ''' </summary>
        Public Event verificaCNPJCompleted As verificaCNPJCompletedEventHandler
        
        Public Event verificaCNPJ2Completed As verificaCNPJ2CompletedEventHandler
        
        Public Event verificaCNPJ4Completed As verificaCNPJ4CompletedEventHandler
        
        Public Event cadastraempresaCompleted As cadastraempresaCompletedEventHandler
        
        Public Event cadastraempresa_newCompleted As cadastraempresa_newCompletedEventHandler
        
        Public Event GeraChaveProdutoCompleted As GeraChaveProdutoCompletedEventHandler
        
        Public Event GeraChaveProduto_EstoqueCompleted As GeraChaveProduto_EstoqueCompletedEventHandler
        
        Public Event VerificaUpdate_EstoqueCompleted As VerificaUpdate_EstoqueCompletedEventHandler
        
        Public Event VerificaUpdateCompleted As VerificaUpdateCompletedEventHandler
        
        Public Event gravalogCompleted As gravalogCompletedEventHandler
        
        Public Event verificaregistroCompleted As verificaregistroCompletedEventHandler
        
        ''' <summary>
        ''' Wrapped literal style makes the request body one element named after the operation, with
        ''' child elements named after the parameters. Renaming vCNPJ or the other parameters
        ''' therefore changes the XML that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/verificaCNPJ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function verificaCNPJ(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String) As Boolean
            ' Invoke finds this method's SOAP settings by the name string, so the string must
            ' match the method name. A server fault surfaces as a SoapException, not as a False
            ' result.
            Dim results() As Object = Me.Invoke("verificaCNPJ", New Object() {vCNPJ, vRazSocial, vTelefone})
            ' Index 0 holds the deserialized return value. If that element is Nothing, CType turns
            ' it into False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Nothing becomes the userState. userState is the value later handed to the event args and
        ''' to CancelAsync to pick out this call.
        ''' </summary>
        Public Overloads Sub verificaCNPJAsync(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String)
            Me.verificaCNPJAsync(vCNPJ, vRazSocial, vTelefone, Nothing)
        End Sub
        
        Public Overloads Sub verificaCNPJAsync(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal userState As Object)
            ' The delegate is bound only on the first asynchronous call, so repeated calls do not
            ' allocate a new delegate each time.
            If (Me.verificaCNPJOperationCompleted Is Nothing) Then
                Me.verificaCNPJOperationCompleted = AddressOf Me.OnverificaCNPJOperationCompleted
            End If
            ' InvokeAsync returns at once. Under the event-based async pattern, the completion
            ' callback is posted through the synchronization context captured when the call
            ' starts, which in a UI program normally means the starting thread.
            Me.InvokeAsync("verificaCNPJ", New Object() {vCNPJ, vRazSocial, vTelefone}, Me.verificaCNPJOperationCompleted, userState)
        End Sub
        
        Private Sub OnverificaCNPJOperationCompleted(ByVal arg As Object)
            ' verificaCNPJCompletedEvent is the backing field VB creates for the event. Testing it
            ' skips the cast and the event-args allocation when no handler is attached.
            If (Not (Me.verificaCNPJCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands the callback an InvokeCompletedEventArgs carrying Results,
                ' Error, Cancelled and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed on rather than a cast value, so a failed call
                ' with no results does not throw at this point.
                RaiseEvent verificaCNPJCompleted(Me, New verificaCNPJCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/verificaCNPJ2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function verificaCNPJ2(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEMAIL As String, ByVal vVerPro As String, ByVal vFlaEmi As Integer) As Boolean
            ' Invoke pairs array elements with this method's parameters by position, so the array
            ' order must follow the parameter list. The Integer vFlaEmi is serialized as a number.
            Dim results() As Object = Me.Invoke("verificaCNPJ2", New Object() {vCNPJ, vRazSocial, vTelefone, vEMAIL, vVerPro, vFlaEmi})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub verificaCNPJ2Async(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEMAIL As String, ByVal vVerPro As String, ByVal vFlaEmi As Integer)
            Me.verificaCNPJ2Async(vCNPJ, vRazSocial, vTelefone, vEMAIL, vVerPro, vFlaEmi, Nothing)
        End Sub
        
        Public Overloads Sub verificaCNPJ2Async(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEMAIL As String, ByVal vVerPro As String, ByVal vFlaEmi As Integer, ByVal userState As Object)
            If (Me.verificaCNPJ2OperationCompleted Is Nothing) Then
                Me.verificaCNPJ2OperationCompleted = AddressOf Me.OnverificaCNPJ2OperationCompleted
            End If
            ' Same six arguments in the same order as the blocking verificaCNPJ2, so both forms
            ' send identical request bodies.
            Me.InvokeAsync("verificaCNPJ2", New Object() {vCNPJ, vRazSocial, vTelefone, vEMAIL, vVerPro, vFlaEmi}, Me.verificaCNPJ2OperationCompleted, userState)
        End Sub
        
        Private Sub OnverificaCNPJ2OperationCompleted(ByVal arg As Object)
            If (Not (Me.verificaCNPJ2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent verificaCNPJ2Completed(Me, New verificaCNPJ2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameters and result type as verificaCNPJ2, but a different SOAPAction and
        ''' operation name, so the server treats it as a separate operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/verificaCNPJ4", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function verificaCNPJ4(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEMAIL As String, ByVal vVerPro As String, ByVal vFlaEmi As Integer) As Boolean
            Dim results() As Object = Me.Invoke("verificaCNPJ4", New Object() {vCNPJ, vRazSocial, vTelefone, vEMAIL, vVerPro, vFlaEmi})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub verificaCNPJ4Async(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEMAIL As String, ByVal vVerPro As String, ByVal vFlaEmi As Integer)
            Me.verificaCNPJ4Async(vCNPJ, vRazSocial, vTelefone, vEMAIL, vVerPro, vFlaEmi, Nothing)
        End Sub
        
        Public Overloads Sub verificaCNPJ4Async(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEMAIL As String, ByVal vVerPro As String, ByVal vFlaEmi As Integer, ByVal userState As Object)
            If (Me.verificaCNPJ4OperationCompleted Is Nothing) Then
                Me.verificaCNPJ4OperationCompleted = AddressOf Me.OnverificaCNPJ4OperationCompleted
            End If
            Me.InvokeAsync("verificaCNPJ4", New Object() {vCNPJ, vRazSocial, vTelefone, vEMAIL, vVerPro, vFlaEmi}, Me.verificaCNPJ4OperationCompleted, userState)
        End Sub
        
        Private Sub OnverificaCNPJ4OperationCompleted(ByVal arg As Object)
            If (Not (Me.verificaCNPJ4CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent verificaCNPJ4Completed(Me, New verificaCNPJ4CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/cadastraempresa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cadastraempresa(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEmail As String, ByVal vCidade As String, ByVal vUF As String) As String
            ' Returns a String, so a missing value stays Nothing rather than becoming a default
            ' value, and callers must allow for that.
            Dim results() As Object = Me.Invoke("cadastraempresa", New Object() {vCNPJ, vRazSocial, vTelefone, vEmail, vCidade, vUF})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub cadastraempresaAsync(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEmail As String, ByVal vCidade As String, ByVal vUF As String)
            Me.cadastraempresaAsync(vCNPJ, vRazSocial, vTelefone, vEmail, vCidade, vUF, Nothing)
        End Sub
        
        Public Overloads Sub cadastraempresaAsync(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEmail As String, ByVal vCidade As String, ByVal vUF As String, ByVal userState As Object)
            If (Me.cadastraempresaOperationCompleted Is Nothing) Then
                Me.cadastraempresaOperationCompleted = AddressOf Me.OncadastraempresaOperationCompleted
            End If
            Me.InvokeAsync("cadastraempresa", New Object() {vCNPJ, vRazSocial, vTelefone, vEmail, vCidade, vUF}, Me.cadastraempresaOperationCompleted, userState)
        End Sub
        
        Private Sub OncadastraempresaOperationCompleted(ByVal arg As Object)
            If (Not (Me.cadastraempresaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent cadastraempresaCompleted(Me, New cadastraempresaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameters as cadastraempresa but a separate remote operation. The operation name
        ''' string and the SOAPAction both include the suffix.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/cadastraempresa_new", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cadastraempresa_new(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEmail As String, ByVal vCidade As String, ByVal vUF As String) As String
            Dim results() As Object = Me.Invoke("cadastraempresa_new", New Object() {vCNPJ, vRazSocial, vTelefone, vEmail, vCidade, vUF})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub cadastraempresa_newAsync(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEmail As String, ByVal vCidade As String, ByVal vUF As String)
            Me.cadastraempresa_newAsync(vCNPJ, vRazSocial, vTelefone, vEmail, vCidade, vUF, Nothing)
        End Sub
        
        Public Overloads Sub cadastraempresa_newAsync(ByVal vCNPJ As String, ByVal vRazSocial As String, ByVal vTelefone As String, ByVal vEmail As String, ByVal vCidade As String, ByVal vUF As String, ByVal userState As Object)
            If (Me.cadastraempresa_newOperationCompleted Is Nothing) Then
                Me.cadastraempresa_newOperationCompleted = AddressOf Me.Oncadastraempresa_newOperationCompleted
            End If
            Me.InvokeAsync("cadastraempresa_new", New Object() {vCNPJ, vRazSocial, vTelefone, vEmail, vCidade, vUF}, Me.cadastraempresa_newOperationCompleted, userState)
        End Sub
        
        Private Sub Oncadastraempresa_newOperationCompleted(ByVal arg As Object)
            If (Not (Me.cadastraempresa_newCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent cadastraempresa_newCompleted(Me, New cadastraempresa_newCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GeraChaveProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeraChaveProduto(ByVal vCNPJ As String) As String
            ' The only operation here that sends a single argument.
            Dim results() As Object = Me.Invoke("GeraChaveProduto", New Object() {vCNPJ})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GeraChaveProdutoAsync(ByVal vCNPJ As String)
            Me.GeraChaveProdutoAsync(vCNPJ, Nothing)
        End Sub
        
        Public Overloads Sub GeraChaveProdutoAsync(ByVal vCNPJ As String, ByVal userState As Object)
            If (Me.GeraChaveProdutoOperationCompleted Is Nothing) Then
                Me.GeraChaveProdutoOperationCompleted = AddressOf Me.OnGeraChaveProdutoOperationCompleted
            End If
            Me.InvokeAsync("GeraChaveProduto", New Object() {vCNPJ}, Me.GeraChaveProdutoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGeraChaveProdutoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GeraChaveProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GeraChaveProdutoCompleted(Me, New GeraChaveProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GeraChaveProduto_Estoque", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeraChaveProduto_Estoque(ByVal vCNPJ As String, ByRef vMSG As String) As String
            ' vMSG travels both ways: its current value goes into the request, and the value in
            ' the reply replaces it.
            Dim results() As Object = Me.Invoke("GeraChaveProduto_Estoque", New Object() {vCNPJ, vMSG})
            ' results(1) is the first ByRef output, because index 0 is reserved for the return
            ' value. The output is written back before the return.
            vMSG = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This form takes vMSG ByVal, so the caller's variable is never updated. The returned
        ''' message is available only inside the Results array given to the completed event args.
        ''' </summary>
        Public Overloads Sub GeraChaveProduto_EstoqueAsync(ByVal vCNPJ As String, ByVal vMSG As String)
            Me.GeraChaveProduto_EstoqueAsync(vCNPJ, vMSG, Nothing)
        End Sub
        
        Public Overloads Sub GeraChaveProduto_EstoqueAsync(ByVal vCNPJ As String, ByVal vMSG As String, ByVal userState As Object)
            If (Me.GeraChaveProduto_EstoqueOperationCompleted Is Nothing) Then
                Me.GeraChaveProduto_EstoqueOperationCompleted = AddressOf Me.OnGeraChaveProduto_EstoqueOperationCompleted
            End If
            Me.InvokeAsync("GeraChaveProduto_Estoque", New Object() {vCNPJ, vMSG}, Me.GeraChaveProduto_EstoqueOperationCompleted, userState)
        End Sub
        
        Private Sub OnGeraChaveProduto_EstoqueOperationCompleted(ByVal arg As Object)
            If (Not (Me.GeraChaveProduto_EstoqueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GeraChaveProduto_EstoqueCompleted(Me, New GeraChaveProduto_EstoqueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaUpdate_Estoque", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaUpdate_Estoque(ByVal vCNPJ As String, ByVal vVersao As String, ByRef vMSG As String) As Boolean
            ' Example: a reply of True with message M yields results = {True, M}. vMSG becomes M
            ' and True is returned.
            Dim results() As Object = Me.Invoke("VerificaUpdate_Estoque", New Object() {vCNPJ, vVersao, vMSG})
            vMSG = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' As with GeraChaveProduto_Estoque, the message value is only sent here; any reply message
        ''' arrives through the completed event.
        ''' </summary>
        Public Overloads Sub VerificaUpdate_EstoqueAsync(ByVal vCNPJ As String, ByVal vVersao As String, ByVal vMSG As String)
            Me.VerificaUpdate_EstoqueAsync(vCNPJ, vVersao, vMSG, Nothing)
        End Sub
        
        Public Overloads Sub VerificaUpdate_EstoqueAsync(ByVal vCNPJ As String, ByVal vVersao As String, ByVal vMSG As String, ByVal userState As Object)
            If (Me.VerificaUpdate_EstoqueOperationCompleted Is Nothing) Then
                Me.VerificaUpdate_EstoqueOperationCompleted = AddressOf Me.OnVerificaUpdate_EstoqueOperationCompleted
            End If
            Me.InvokeAsync("VerificaUpdate_Estoque", New Object() {vCNPJ, vVersao, vMSG}, Me.VerificaUpdate_EstoqueOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaUpdate_EstoqueOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaUpdate_EstoqueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaUpdate_EstoqueCompleted(Me, New VerificaUpdate_EstoqueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificaUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaUpdate(ByVal vCNPJ As String, ByVal vVersao As String, ByRef vMSG As String) As Boolean
            ' Same shape as VerificaUpdate_Estoque (a Boolean result plus the vMSG output), sent
            ' as a separate operation.
            Dim results() As Object = Me.Invoke("VerificaUpdate", New Object() {vCNPJ, vVersao, vMSG})
            vMSG = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub VerificaUpdateAsync(ByVal vCNPJ As String, ByVal vVersao As String, ByVal vMSG As String)
            Me.VerificaUpdateAsync(vCNPJ, vVersao, vMSG, Nothing)
        End Sub
        
        Public Overloads Sub VerificaUpdateAsync(ByVal vCNPJ As String, ByVal vVersao As String, ByVal vMSG As String, ByVal userState As Object)
            If (Me.VerificaUpdateOperationCompleted Is Nothing) Then
                Me.VerificaUpdateOperationCompleted = AddressOf Me.OnVerificaUpdateOperationCompleted
            End If
            Me.InvokeAsync("VerificaUpdate", New Object() {vCNPJ, vVersao, vMSG}, Me.VerificaUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerificaUpdateCompleted(Me, New VerificaUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/gravalog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub gravalog(ByVal MacAdress As String, ByVal CNPJ As String, ByVal log As String, ByVal app As String, ByVal machinename As String)
            ' There is no return value, so the result array is discarded. Failure shows up only as
            ' an exception from Invoke.
            Me.Invoke("gravalog", New Object() {MacAdress, CNPJ, log, app, machinename})
        End Sub
        
        Public Overloads Sub gravalogAsync(ByVal MacAdress As String, ByVal CNPJ As String, ByVal log As String, ByVal app As String, ByVal machinename As String)
            Me.gravalogAsync(MacAdress, CNPJ, log, app, machinename, Nothing)
        End Sub
        
        Public Overloads Sub gravalogAsync(ByVal MacAdress As String, ByVal CNPJ As String, ByVal log As String, ByVal app As String, ByVal machinename As String, ByVal userState As Object)
            If (Me.gravalogOperationCompleted Is Nothing) Then
                Me.gravalogOperationCompleted = AddressOf Me.OngravalogOperationCompleted
            End If
            Me.InvokeAsync("gravalog", New Object() {MacAdress, CNPJ, log, app, machinename}, Me.gravalogOperationCompleted, userState)
        End Sub
        
        Private Sub OngravalogOperationCompleted(ByVal arg As Object)
            If (Not (Me.gravalogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Having no result, this operation's completion uses the plain
                ' AsyncCompletedEventArgs, which carries only the error, cancellation flag and
                ' user state.
                RaiseEvent gravalogCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/verificaregistro", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function verificaregistro(ByVal MacAdress As String, ByVal ProdID As String) As String
            ' MacAdress and ProdID become the element names of the request, so these parameter
            ' names must keep matching the service.
            Dim results() As Object = Me.Invoke("verificaregistro", New Object() {MacAdress, ProdID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub verificaregistroAsync(ByVal MacAdress As String, ByVal ProdID As String)
            Me.verificaregistroAsync(MacAdress, ProdID, Nothing)
        End Sub
        
        Public Overloads Sub verificaregistroAsync(ByVal MacAdress As String, ByVal ProdID As String, ByVal userState As Object)
            If (Me.verificaregistroOperationCompleted Is Nothing) Then
                Me.verificaregistroOperationCompleted = AddressOf Me.OnverificaregistroOperationCompleted
            End If
            Me.InvokeAsync("verificaregistro", New Object() {MacAdress, ProdID}, Me.verificaregistroOperationCompleted, userState)
        End Sub
        
        Private Sub OnverificaregistroOperationCompleted(ByVal arg As Object)
            If (Not (Me.verificaregistroCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent verificaregistroCompleted(Me, New verificaregistroCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base, which cancels the pending asynchronous call started with the same
        ''' userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null and empty addresses return False before parsing, since the Uri constructor
            ' would throw on them.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address makes this constructor throw UriFormatException.
            ' That exception propagates out of the Url setter and the proxy constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must hold. A high port on another host, or localhost on a low port, falls
            ' through to False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
