' Wraps a SOAP licence web service so callers can query licence counts and expiry dates, create
' licences and activate them, either blocking or in the background. Each blocking method passes
' its arguments to the inherited Invoke and casts entries of the returned object array into typed
' results and ByRef outputs. Each background method sends the same arguments through InvokeAsync
' with a per-operation callback delegate. That callback wraps the completion data in its own event
' args class and raises the matching Completed event. The shadowed Url and UseDefaultCredentials
' properties share a flag so that credentials switched on automatically for a localhost service
' are switched off again when the URL moves elsewhere.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace com.melvevan.www
''' <summary>
''' Client proxy for the licence service; all network work is done by the SoapHttpClientProtocol
''' base, and this class only maps typed parameters and results onto its Invoke and InvokeAsync
''' calls.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="LicenceInterfaceSoap", [Namespace]:="http://tempuri.org/")>  _
Public Class LicenceInterface
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion delegates like this one start as Nothing and are created on the first background
    ''' call of their operation, then reused for every later call on this instance.
    ''' </summary>
    Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetAvailableLicenceCountOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetLicenceExpiryDateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private CreateLicenceOperationCompleted As System.Threading.SendOrPostCallback
    
    Private CreateLicenceFullOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ActivateLicenceOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' True once the credential choice counts as the caller's own, either set through the
    ''' UseDefaultCredentials property or implied by a non-local starting URL; the Url setter only
    ''' undoes automatic credentials while this is False.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Assigns through the shadowed Url setter below while the flag still holds its default
        ' False, so the setter's credential check runs before the constructor decides on
        ' credentials.
        Me.Url = My.MySettings.Default.VelviTia_com_melvevan_www_LicenceInterface
        ' A settings URL on localhost with port 1024 or above turns default credentials on
        ' automatically.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            ' Must follow the line above: the shadowed UseDefaultCredentials setter has just set
            ' the flag to True, and resetting it marks the choice as automatic so a later Url
            ' change can reverse it.
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' For any other URL the flag is set now, so later Url changes never alter the
            ' credential setting.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' Shadows the base Url so that changing the address can also reset automatically enabled
    ''' credentials.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' All three conditions are needed, e.g. moving from localhost port 8080 to a remote
            ' host with the flag still False turns credentials off, while moving between two
            ' localhost ports, or after the caller set credentials, leaves them alone.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' Writes the base property directly so the flag stays False.
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shadows the base property only to record that the caller made the credential choice.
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
    Public Event CreateLicenceFullCompleted As CreateLicenceFullCompletedEventHandler
    
    '''<remarks/>
    Public Event ActivateLicenceCompleted As ActivateLicenceCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function HelloWorld() As String
        ' Invoke returns the response values as an object array, the return value first; an empty
        ' array is sent because this operation takes no parameters.
        Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub HelloWorldAsync()
        Me.HelloWorldAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
        ' The delegate is built once and cached in the field so repeated calls don't allocate a
        ' new one.
        If (Me.HelloWorldOperationCompleted Is Nothing) Then
            Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
        End If
        Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
    End Sub
    
    Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
        ' Tests the event's implicit backing field, so no event args are built when no handler is
        ' attached.
        If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
            ' The base class passes completion data as an InvokeCompletedEventArgs holding
            ' results, error, cancel state and the caller's userState.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAvailableLicenceCount", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetAvailableLicenceCount(ByVal sUserKey As String) As Integer
        ' The user key is the only request value; the first response entry is cast to Integer.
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
        ' Passing userState lets a caller tell overlapping requests apart in the event and cancel
        ' one of them through CancelAsync.
        Me.InvokeAsync("GetAvailableLicenceCount", New Object() {sUserKey}, Me.GetAvailableLicenceCountOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetAvailableLicenceCountOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetAvailableLicenceCountCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetAvailableLicenceCountCompleted(Me, New GetAvailableLicenceCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenceExpiryDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetLicenceExpiryDate(ByVal sUserKey As String) As Date
        ' The first response entry is cast to Date as the expiry date.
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
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CreateLicence(ByVal sProduct As String, ByVal sSerialNumber As String, ByVal iLicCount As Integer, ByRef sMsg As String) As String
        ' sMsg is sent in the request as well as returned; the response array holds the return
        ' value at index 0 and the message at index 1.
        Dim results() As Object = Me.Invoke("CreateLicence", New Object() {sProduct, sSerialNumber, iLicCount, sMsg})
        ' Overwrites the caller's ByRef variable with the message from the response.
        sMsg = CType(results(1),String)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CreateLicenceAsync(ByVal sProduct As String, ByVal sSerialNumber As String, ByVal iLicCount As Integer, ByVal sMsg As String)
        ' Here sMsg is ByVal, so the returned message is never written back to the caller's
        ' variable; handlers receive it only through the CreateLicenceCompleted event args.
        Me.CreateLicenceAsync(sProduct, sSerialNumber, iLicCount, sMsg, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CreateLicenceAsync(ByVal sProduct As String, ByVal sSerialNumber As String, ByVal iLicCount As Integer, ByVal sMsg As String, ByVal userState As Object)
        If (Me.CreateLicenceOperationCompleted Is Nothing) Then
            Me.CreateLicenceOperationCompleted = AddressOf Me.OnCreateLicenceOperationCompleted
        End If
        ' The argument order must match the blocking CreateLicence call, since the service reads
        ' the values by position.
        Me.InvokeAsync("CreateLicence", New Object() {sProduct, sSerialNumber, iLicCount, sMsg}, Me.CreateLicenceOperationCompleted, userState)
    End Sub
    
    Private Sub OnCreateLicenceOperationCompleted(ByVal arg As Object)
        If (Not (Me.CreateLicenceCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CreateLicenceCompleted(Me, New CreateLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateLicenceFull", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CreateLicenceFull(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal iLicCount As Integer, ByRef sMsg As String) As String
        ' Same layout as CreateLicence: return value at index 0 and returned message at index 1,
        ' with the caller's own sMsg also sent in the request.
        Dim results() As Object = Me.Invoke("CreateLicenceFull", New Object() {sProduct, sFullName, sCompany, sEmail, iLicCount, sMsg})
        sMsg = CType(results(1),String)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CreateLicenceFullAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal iLicCount As Integer, ByVal sMsg As String)
        Me.CreateLicenceFullAsync(sProduct, sFullName, sCompany, sEmail, iLicCount, sMsg, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CreateLicenceFullAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal iLicCount As Integer, ByVal sMsg As String, ByVal userState As Object)
        If (Me.CreateLicenceFullOperationCompleted Is Nothing) Then
            Me.CreateLicenceFullOperationCompleted = AddressOf Me.OnCreateLicenceFullOperationCompleted
        End If
        Me.InvokeAsync("CreateLicenceFull", New Object() {sProduct, sFullName, sCompany, sEmail, iLicCount, sMsg}, Me.CreateLicenceFullOperationCompleted, userState)
    End Sub
    
    Private Sub OnCreateLicenceFullOperationCompleted(ByVal arg As Object)
        If (Not (Me.CreateLicenceFullCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CreateLicenceFullCompleted(Me, New CreateLicenceFullCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ActivateLicence(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByRef sMsg As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        ' The result is declared as base64Binary, so the byte array travels as base64 text and
        ' comes back already decoded into bytes.
        Dim results() As Object = Me.Invoke("ActivateLicence", New Object() {sProduct, sSerNo, sMAC, sMsg})
        sMsg = CType(results(1),String)
        Return CType(results(0),Byte())
    End Function
    
    '''<remarks/>
    Public Overloads Sub ActivateLicenceAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String)
        ' As in the other background methods, the caller's sMsg variable is not updated; any
        ' returned message reaches only event handlers.
        Me.ActivateLicenceAsync(sProduct, sSerNo, sMAC, sMsg, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ActivateLicenceAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String, ByVal userState As Object)
        If (Me.ActivateLicenceOperationCompleted Is Nothing) Then
            Me.ActivateLicenceOperationCompleted = AddressOf Me.OnActivateLicenceOperationCompleted
        End If
        Me.InvokeAsync("ActivateLicence", New Object() {sProduct, sSerNo, sMAC, sMsg}, Me.ActivateLicenceOperationCompleted, userState)
    End Sub
    
    Private Sub OnActivateLicenceOperationCompleted(ByVal arg As Object)
        ' Handlers read the outcome from ActivateLicenceCompletedEventArgs rather than from a
        ' return value.
        If (Not (Me.ActivateLicenceCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ActivateLicenceCompleted(Me, New ActivateLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Forwards to the base, which cancels the pending background call started with the same
        ' userState object.
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Decides whether a URL points at a service on this machine: host localhost in any letter case
    ''' and port 1024 or above.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' Nothing and empty strings return False before any parsing, so the constructor and Url
        ' setter can pass an unset URL.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' The Uri constructor throws UriFormatException for a relative or malformed address, and
        ' that exception reaches the constructor or Url setter.
        Dim wsUri As System.Uri = New System.Uri(url)
        ' E.g. localhost on port 8080 returns True; localhost on port 80, or any other host name
        ' on port 8080, returns False.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

''' <summary>
''' Completion data for the HelloWorld background call; it keeps the raw response array and exposes
''' its first entry as a String.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class HelloWorldCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Response array from the base class, holding the return value at index 0 when the call
    ''' succeeded.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only this assembly's completion callback creates instances; error, cancel state
    ''' and userState go to the base class.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws if the call was cancelled or failed, so Result never reads a response array
            ' that wasn't filled.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion data for GetAvailableLicenceCount, exposing the licence count once the call has
''' succeeded.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetAvailableLicenceCountCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Built only by the GetAvailableLicenceCount completion callback, from the data the base class
    ''' supplied.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            ' The same guard as in HelloWorldCompletedEventArgs: a failed or cancelled call throws
            ' here instead of returning a count.
            Me.RaiseExceptionIfNecessary
            ' Casts the first response entry to Integer, matching the blocking
            ' GetAvailableLicenceCount method.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class
End Namespace
