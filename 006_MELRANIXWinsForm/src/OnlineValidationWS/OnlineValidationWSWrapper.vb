' A SOAP client over SoapHttpClientProtocol calls two remote operations: OnlineValidation, which
' returns a ValidationResult, and InsertSendHistory, which returns nothing. Each operation can be
' called in three ways: synchronously, as a Begin/End pair, or in an event-based Async form. The
' Async form creates its SendOrPostCallback on first use. The base class calls that callback when
' the call finishes, and it wraps the InvokeCompletedEventArgs and raises the matching Completed
' event. Url and UseDefaultCredentials are shadowed so the class can track whether credentials
' were chosen explicitly. If they were not, moving away from a local high-port address turns
' default credentials off.
Option Explicit On
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace OnlineValidationWS

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OnlineValidationWSSoap", [Namespace]:="http://tempuri.org/MELRANIX_OnlineValidation/Service1"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Object()))>  _
    Public Class OnlineValidationWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Set on the first OnlineValidationAsync call and reused for every later one.
        ''' </summary>
        Private OnlineValidationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InsertSendHistoryOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor turned default credentials on by itself. Any assignment
        ''' through the UseDefaultCredentials property sets it to true, and after that the Url
        ''' setter no longer touches credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This goes through the shadowed setter while the base URL is still unset, so it only
            ' assigns. The default host is localhost with no port, so the port resolves to 80,
            ' below 1024. IsLocalFileSystemWebService therefore returns false, the Else branch
            ' runs, and default credentials stay off.
            Me.Url = "http://localhost/MELRANIX_OnlineValidation/OnlineValidationWS.asmx"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are dropped only when all three conditions hold. For example, with
                ' the base URL on localhost port 8080, the flag false, and a new value on another
                ' host, credentials are turned off. A new value on localhost port 9000 keeps them.
                If ((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false)  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly, so the explicit-choice flag stays
                    ' false.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Recording the choice protects a caller's setting from being overridden by later
                ' Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event OnlineValidationCompleted As OnlineValidationCompletedEventHandler
        
        '''<remarks/>
        Public Event InsertSendHistoryCompleted As InsertSendHistoryCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MELRANIX_OnlineValidation/Service1/OnlineValidation", RequestNamespace:="http://tempuri.org/MELRANIX_OnlineValidation/Service1", ResponseNamespace:="http://tempuri.org/MELRANIX_OnlineValidation/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function OnlineValidation(ByVal langCode As String, ByVal sn As String, ByVal productCode As String, ByVal activationCode As String, ByVal hardwareInfo As String) As ValidationResult
            ' Invoke returns the response parts as an array, and element 0 holds the result. CType
            ' throws if that element is not a ValidationResult.
            Dim results() As Object = Me.Invoke("OnlineValidation", New Object() {langCode, sn, productCode, activationCode, hardwareInfo})
            Return CType(results(0),ValidationResult)
        End Function
        
        '''<remarks/>
        Public Function BeginOnlineValidation(ByVal langCode As String, ByVal sn As String, ByVal productCode As String, ByVal activationCode As String, ByVal hardwareInfo As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' EndOnlineValidation must be given the IAsyncResult returned here to collect the
            ' result.
            Return Me.BeginInvoke("OnlineValidation", New Object() {langCode, sn, productCode, activationCode, hardwareInfo}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndOnlineValidation(ByVal asyncResult As System.IAsyncResult) As ValidationResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ValidationResult)
        End Function
        
        '''<remarks/>
        Public Overloads Sub OnlineValidationAsync(ByVal langCode As String, ByVal sn As String, ByVal productCode As String, ByVal activationCode As String, ByVal hardwareInfo As String)
            ' This passes Nothing as userState, so the completion event cannot tell overlapping
            ' calls apart.
            Me.OnlineValidationAsync(langCode, sn, productCode, activationCode, hardwareInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub OnlineValidationAsync(ByVal langCode As String, ByVal sn As String, ByVal productCode As String, ByVal activationCode As String, ByVal hardwareInfo As String, ByVal userState As Object)
            ' The delegate is created once and cached so repeated calls share it.
            If (Me.OnlineValidationOperationCompleted Is Nothing) Then
                Me.OnlineValidationOperationCompleted = AddressOf Me.OnOnlineValidationOperationCompleted
            End If
            ' The base class calls the cached callback when the request completes, passing an
            ' InvokeCompletedEventArgs.
            Me.InvokeAsync("OnlineValidation", New Object() {langCode, sn, productCode, activationCode, hardwareInfo}, Me.OnlineValidationOperationCompleted, userState)
        End Sub
        
        Private Sub OnOnlineValidationOperationCompleted(ByVal arg As Object)
            ' OnlineValidationCompletedEvent is the event's hidden backing field. It is Nothing
            ' when no handler is attached, so with no subscriber the outcome, including any error,
            ' is discarded.
            If (Not (Me.OnlineValidationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed on unconverted, and the Result property casts it
                ' later.
                RaiseEvent OnlineValidationCompleted(Me, New OnlineValidationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MELRANIX_OnlineValidation/Service1/InsertSendHistory", RequestNamespace:="http://tempuri.org/MELRANIX_OnlineValidation/Service1", ResponseNamespace:="http://tempuri.org/MELRANIX_OnlineValidation/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub InsertSendHistory(ByVal activationCode As String, ByVal hardwareInfo As String)
            ' There is no return value, so a failure shows up only as an exception from Invoke.
            Me.Invoke("InsertSendHistory", New Object() {activationCode, hardwareInfo})
        End Sub
        
        '''<remarks/>
        Public Function BeginInsertSendHistory(ByVal activationCode As String, ByVal hardwareInfo As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Like the validation pair, EndInsertSendHistory needs this IAsyncResult to finish the
            ' call.
            Return Me.BeginInvoke("InsertSendHistory", New Object() {activationCode, hardwareInfo}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndInsertSendHistory(ByVal asyncResult As System.IAsyncResult)
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InsertSendHistoryAsync(ByVal activationCode As String, ByVal hardwareInfo As String)
            Me.InsertSendHistoryAsync(activationCode, hardwareInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InsertSendHistoryAsync(ByVal activationCode As String, ByVal hardwareInfo As String, ByVal userState As Object)
            ' This uses the same lazy caching as the validation callback, but in its own field.
            If (Me.InsertSendHistoryOperationCompleted Is Nothing) Then
                Me.InsertSendHistoryOperationCompleted = AddressOf Me.OnInsertSendHistoryOperationCompleted
            End If
            Me.InvokeAsync("InsertSendHistory", New Object() {activationCode, hardwareInfo}, Me.InsertSendHistoryOperationCompleted, userState)
        End Sub
        
        Private Sub OnInsertSendHistoryOperationCompleted(ByVal arg As Object)
            ' Completion is dropped silently when nothing is subscribed to
            ' InsertSendHistoryCompleted.
            If (Not (Me.InsertSendHistoryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A plain AsyncCompletedEventArgs is enough because the operation returns nothing
                ' and only error, cancellation and userState are reported.
                RaiseEvent InsertSendHistoryCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This cancels the pending Async call that was started with this userState. Its
            ' completion event then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' The result is true only for a non-empty URL whose host equals localhost, ignoring case,
        ''' and whose port is 1024 or above. Port 8080 gives true, and the default HTTP port 80
        ''' gives false. A numeric loopback address gives false because the host is compared as
        ''' text. New Uri throws on a relative or malformed string.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/MELRANIX_OnlineValidation/Service1")>  _
    Public Class ValidationResult
        
        ''' <summary>
        ''' This is a plain data holder that the XML serializer fills from the response.
        ''' </summary>
        Private successField As Boolean
        
        Private isExpiredField As Boolean
        
        ''' <summary>
        ''' Errors is typed as an Object array, so callers must check each element's type before
        ''' using it.
        ''' </summary>
        Private errorsField() As Object
        
        '''<remarks/>
        Public Property Success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsExpired() As Boolean
            Get
                Return Me.isExpiredField
            End Get
            Set
                Me.isExpiredField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Errors() As Object()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class OnlineValidationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This is the unconverted response array from the completed call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend access keeps construction inside this assembly, so only the completion handler
        ''' builds these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidationResult
            Get
                ' RaiseExceptionIfNecessary throws if the call failed or was cancelled. This stops
                ' the cast below from reading a results array that holds nothing useful.
                Me.RaiseExceptionIfNecessary
                ' Element 0 holds the ValidationResult, the same as in the synchronous path.
                Return CType(Me.results(0),ValidationResult)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub OnlineValidationCompletedEventHandler(ByVal sender As Object, ByVal e As OnlineValidationCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub InsertSendHistoryCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
End Namespace
