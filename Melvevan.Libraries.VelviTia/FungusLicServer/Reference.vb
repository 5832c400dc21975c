' Wraps a remote licence service as a SOAP client, with one pair of blocking and asynchronous
' calls per operation. Each blocking method packs its arguments into an object array, sends it
' with Invoke and casts the returned array: the return value is at 0 and any ByRef value comes
' back at 1. Each asynchronous method sends through InvokeAsync with a lazily created callback.
' That callback turns the base class's completion arguments into an operation-specific event-args
' object and raises the matching Completed event. Url and UseDefaultCredentials are shadowed so
' that default Windows credentials can be switched on for a localhost address and off again when
' the address moves elsewhere, unless the caller set them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FungusLicServer
    
    ''' <summary>
    ''' WebServiceBindingAttribute gives the binding name and XML namespace that every request in
    ''' this class uses, matching the RequestNamespace on each method. DebuggerStepThroughAttribute
    ''' makes the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LicenceInterfaceSoap", [Namespace]:="http://microsoft.com/webservices/")>  _
    Public Class LicenceInterface
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' This and the five fields below each hold one operation's completion callback. Each is
        ''' created on that operation's first asynchronous call and reused afterwards, so repeated
        ''' calls do not allocate new delegates.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAvailableLicenceCountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicenceExpiryDateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActivateLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is False only when the constructor itself turned default credentials on for a
        ''' localhost address. Any assignment through the shadowed UseDefaultCredentials property
        ''' sets it to True, which stops the Url setter from changing credentials later.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The address comes from the FungusLicServer application setting and goes through the
            ' shadowed Url setter below, not straight to the base class.
            Me.Url = My.MySettings.Default.FungusLicServer
            ' This applies only to localhost addresses with a port of 1024 or more, as
            ' IsLocalFileSystemWebService decides.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which sets the explicit flag to True, so
                ' the next line must run after it to put the flag back to False. Swapping the two
                ' lines would leave credentials fixed to default for every later address.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other address the flag is True, so later Url changes never touch
                ' UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This uses MyBase, so the explicit flag stays False and a later move back and
                    ' away again is still handled.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored after the credential check, because the check needs
                ' the old address in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reading passes straight through. Writing also records that the caller chose the
        ''' credentials, so no later Url change overrides that choice.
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
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAvailableLicenceCountCompleted As GetAvailableLicenceCountCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLicenceExpiryDateCompleted As GetLicenceExpiryDateCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateLicenceCompleted As CreateLicenceCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLicenceCompleted As GetLicenceCompletedEventHandler
        
        '''<remarks/>
        Public Event ActivateLicenceCompleted As ActivateLicenceCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/HelloWorld", RequestNamespace:="http://microsoft.com/webservices/", ResponseNamespace:="http://microsoft.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array, so the request carries no parameters, and
            ' results(0) holds the returned string.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is created once and cached in the field, so later calls reuse it.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' This returns at once. The callback receives an InvokeCompletedEventArgs with the
            ' response, any error, the cancellation state and the userState passed here.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the backing delegate that Visual Basic creates for the
            ' event. When no handler is attached, the response is dropped without building event
            ' arguments.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error is not thrown here. It is stored in the event arguments and only
                ' thrown when a handler reads Result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/GetAvailableLicenceCount", RequestNamespace:="http://microsoft.com/webservices/", ResponseNamespace:="http://microsoft.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAvailableLicenceCount(ByVal sUserKey As String) As Integer
            ' The user key is the only parameter, and the single response value is cast to
            ' Integer.
            Dim results() As Object = Me.Invoke("GetAvailableLicenceCount", New Object() {sUserKey})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAvailableLicenceCountAsync(ByVal sUserKey As String)
            Me.GetAvailableLicenceCountAsync(sUserKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAvailableLicenceCountAsync(ByVal sUserKey As String, ByVal userState As Object)
            If (Me.GetAvailableLicenceCountOperationCompleted Is Nothing) Then
                Me.GetAvailableLicenceCountOperationCompleted = AddressOf Me.OnGetAvailableLicenceCountOperationCompleted
            End If
            ' The asynchronous form sends the same one-element array, and the count reaches the
            ' handler through GetAvailableLicenceCountCompletedEventArgs.Result.
            Me.InvokeAsync("GetAvailableLicenceCount", New Object() {sUserKey}, Me.GetAvailableLicenceCountOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAvailableLicenceCountOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAvailableLicenceCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAvailableLicenceCountCompleted(Me, New GetAvailableLicenceCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/GetLicenceExpiryDate", RequestNamespace:="http://microsoft.com/webservices/", ResponseNamespace:="http://microsoft.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenceExpiryDate(ByVal sUserKey As String) As Date
            ' The response value is cast to Date, so the server's answer must deserialize as a
            ' date or the cast throws.
            Dim results() As Object = Me.Invoke("GetLicenceExpiryDate", New Object() {sUserKey})
            Return CType(results(0),Date)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLicenceExpiryDateAsync(ByVal sUserKey As String)
            Me.GetLicenceExpiryDateAsync(sUserKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLicenceExpiryDateAsync(ByVal sUserKey As String, ByVal userState As Object)
            If (Me.GetLicenceExpiryDateOperationCompleted Is Nothing) Then
                Me.GetLicenceExpiryDateOperationCompleted = AddressOf Me.OnGetLicenceExpiryDateOperationCompleted
            End If
            Me.InvokeAsync("GetLicenceExpiryDate", New Object() {sUserKey}, Me.GetLicenceExpiryDateOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenceExpiryDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenceExpiryDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenceExpiryDateCompleted(Me, New GetLicenceExpiryDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/CreateLicence", RequestNamespace:="http://microsoft.com/webservices/", ResponseNamespace:="http://microsoft.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateLicence(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal iLicCount As Integer, ByRef sMsg As String) As String
            ' sMsg is sent with its current value and also returned. The response array holds the
            ' licence string at index 0 and the server's message at index 1, which is copied back
            ' into the caller's variable.
            Dim results() As Object = Me.Invoke("CreateLicence", New Object() {sProduct, sFullName, sCompany, sEmail, iLicCount, sMsg})
            sMsg = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateLicenceAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal iLicCount As Integer, ByVal sMsg As String)
            ' The asynchronous overloads take sMsg ByVal, so the caller's variable is never
            ' updated. The server's message stays in the results array handed to the completion
            ' event.
            Me.CreateLicenceAsync(sProduct, sFullName, sCompany, sEmail, iLicCount, sMsg, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateLicenceAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal iLicCount As Integer, ByVal sMsg As String, ByVal userState As Object)
            If (Me.CreateLicenceOperationCompleted Is Nothing) Then
                Me.CreateLicenceOperationCompleted = AddressOf Me.OnCreateLicenceOperationCompleted
            End If
            Me.InvokeAsync("CreateLicence", New Object() {sProduct, sFullName, sCompany, sEmail, iLicCount, sMsg}, Me.CreateLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateLicenceCompleted(Me, New CreateLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/GetLicence", RequestNamespace:="http://microsoft.com/webservices/", ResponseNamespace:="http://microsoft.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicence(ByVal sUserKey As String, ByVal sMAC As String, ByRef sMsg As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The key and sMAC are sent together. The XmlElementAttribute on the return type means
            ' the licence bytes travel as base64 text and are decoded back into a Byte array,
            ' while sMsg comes back at index 1 as with CreateLicence.
            Dim results() As Object = Me.Invoke("GetLicence", New Object() {sUserKey, sMAC, sMsg})
            sMsg = CType(results(1),String)
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLicenceAsync(ByVal sUserKey As String, ByVal sMAC As String, ByVal sMsg As String)
            Me.GetLicenceAsync(sUserKey, sMAC, sMsg, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLicenceAsync(ByVal sUserKey As String, ByVal sMAC As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.GetLicenceOperationCompleted Is Nothing) Then
                Me.GetLicenceOperationCompleted = AddressOf Me.OnGetLicenceOperationCompleted
            End If
            ' As with the other asynchronous calls, the sMsg value sent here is only an input, and
            ' any reply message arrives in the event's results.
            Me.InvokeAsync("GetLicence", New Object() {sUserKey, sMAC, sMsg}, Me.GetLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenceCompleted(Me, New GetLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/webservices/ActivateLicence", RequestNamespace:="http://microsoft.com/webservices/", ResponseNamespace:="http://microsoft.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateLicence(ByVal sUserKey As String, ByVal sMAC As String, ByRef sMsg As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' This has the same shape as GetLicence: key and sMAC in, base64-decoded bytes at
            ' index 0 out, and the server's message written back to sMsg from index 1.
            Dim results() As Object = Me.Invoke("ActivateLicence", New Object() {sUserKey, sMAC, sMsg})
            sMsg = CType(results(1),String)
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ActivateLicenceAsync(ByVal sUserKey As String, ByVal sMAC As String, ByVal sMsg As String)
            Me.ActivateLicenceAsync(sUserKey, sMAC, sMsg, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActivateLicenceAsync(ByVal sUserKey As String, ByVal sMAC As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.ActivateLicenceOperationCompleted Is Nothing) Then
                Me.ActivateLicenceOperationCompleted = AddressOf Me.OnActivateLicenceOperationCompleted
            End If
            ' The completion is routed through ActivateLicenceOperationCompleted, which raises
            ' ActivateLicenceCompleted only if a handler is attached.
            Me.InvokeAsync("ActivateLicence", New Object() {sUserKey, sMAC, sMsg}, Me.ActivateLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateLicenceCompleted(Me, New ActivateLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This cancels the pending asynchronous call started with the same userState. Calls
            ' started with Nothing as their state cannot be told apart, so callers who need to
            ' cancel one call should pass a distinct userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A Nothing address counts as not local, so the constructor and Url setter treat
                ' it as remote.
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw UriFormatException,
            ' which passes up through the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the response values in server order, with the return value at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend scope means only code in this assembly, such as the proxy's completion handlers,
        ''' creates these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws an InvalidOperationException if the call was
                ' cancelled, or a TargetInvocationException wrapping the stored error, before the
                ' results array is touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAvailableLicenceCountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the same kind of response array, whose index 0 is the available licence
        ''' count.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast runs only after the error check above it passes, so a failed call never
                ' reaches a cast of a missing value.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLicenceExpiryDateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the response array for the expiry date request, with the date at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' The date is cast only after RaiseExceptionIfNecessary has confirmed the call
                ' neither failed nor was cancelled.
                Return CType(Me.results(0),Date)
            End Get
        End Property
    End Class
    
End Namespace
