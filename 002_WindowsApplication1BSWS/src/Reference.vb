' Wraps a SOAP web service as a client proxy with three remote operations. Each operation has a
' blocking method that calls Invoke and casts the first reply value to an XmlNode, plus two Async
' overloads that call InvokeAsync with a callback created on first use. That callback copies the
' framework's InvokeCompletedEventArgs into an operation-specific event-args class and raises the
' matching Completed event, whose handler delegates are declared at the end. The endpoint comes
' from application settings. A private flag records whether UseDefaultCredentials was chosen by
' the caller, so that moving the URL away from a local host can switch automatically enabled
' default credentials back off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml


<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="BSWSSoap", [Namespace]:="http://www.businesssms.co.in/")>  _
Public Class BSWS
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callbacks are created on the first async call of each operation and reused
    ''' afterwards, so repeated calls share one delegate.
    ''' </summary>
    Private BSAcBalanceOperationCompleted As System.Threading.SendOrPostCallback
    
    Private BSChangePwdOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SubmitSMSOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Becomes true once a caller sets UseDefaultCredentials, or when the constructor finds a
    ''' non-local URL. While it is false, the Url setter may turn default credentials off by itself.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    Public Sub New()
        MyBase.New
        ' Assigning Me.Url goes through the shadowing setter below, not straight to the base
        ' property.
        Me.Url = My.MySettings.Default.WindowsApplication1_BSWS_BSWS
        ' For a URL whose host is localhost and whose port is 8080, default credentials are
        ' enabled but the flag stays false, which marks the choice as automatic.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' Shadows the base Url so that changing the endpoint can undo default credentials that were
    ''' enabled automatically.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' All three conditions must hold. For example, moving from localhost port 8080 to a
            ' remote host turns default credentials off, but a choice the caller made explicitly
            ' is left alone. The base property is written directly, so the flag stays false.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shadows the base property so that any assignment marks the choice as explicit, which stops
    ''' the Url setter from overriding it later.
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
    ''' Raised from the completion callbacks only; the blocking methods never raise these events.
    ''' </summary>
    Public Event BSAcBalanceCompleted As BSAcBalanceCompletedEventHandler
    
    Public Event BSChangePwdCompleted As BSChangePwdCompletedEventHandler
    
    Public Event SubmitSMSCompleted As SubmitSMSCompletedEventHandler
    
    ''' <summary>
    ''' The SOAP action, namespaces, literal use and wrapped parameter style fix the shape of the
    ''' wire message. Changing any of them changes what the service receives.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.businesssms.co.in/BSAcBalance", RequestNamespace:="http://www.businesssms.co.in/", ResponseNamespace:="http://www.businesssms.co.in/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BSAcBalance(ByVal strID As String, ByVal strPwd As String) As System.Xml.XmlNode
        ' Invoke finds this method's attribute by the operation name and serializes the array in
        ' order. The call blocks until the reply arrives and throws if the call fails.
        Dim results() As Object = Me.Invoke("BSAcBalance", New Object() {strID, strPwd})
        ' The reply is handed back as a raw XmlNode, so callers read its contents themselves.
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    Public Overloads Sub BSAcBalanceAsync(ByVal strID As String, ByVal strPwd As String)
        ' Passing Nothing as user state leaves the call with no token that CancelAsync could use
        ' to target it.
        Me.BSAcBalanceAsync(strID, strPwd, Nothing)
    End Sub
    
    Public Overloads Sub BSAcBalanceAsync(ByVal strID As String, ByVal strPwd As String, ByVal userState As Object)
        If (Me.BSAcBalanceOperationCompleted Is Nothing) Then
            Me.BSAcBalanceOperationCompleted = AddressOf Me.OnBSAcBalanceOperationCompleted
        End If
        ' InvokeAsync returns at once. The callback runs later with the same userState, which lets
        ' a caller tell concurrent calls apart and cancel one of them.
        Me.InvokeAsync("BSAcBalance", New Object() {strID, strPwd}, Me.BSAcBalanceOperationCompleted, userState)
    End Sub
    
    Private Sub OnBSAcBalanceOperationCompleted(ByVal arg As Object)
        ' When no handler is attached, nothing is raised, so the outcome, including any error, is
        ' not reported anywhere in this class.
        If (Not (Me.BSAcBalanceCompletedEvent) Is Nothing) Then
            ' The results, error, cancelled flag and user state are copied unchanged into the
            ' typed event args.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent BSAcBalanceCompleted(Me, New BSAcBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.businesssms.co.in/BSChangePwd", RequestNamespace:="http://www.businesssms.co.in/", ResponseNamespace:="http://www.businesssms.co.in/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BSChangePwd(ByVal strID As String, ByVal strPwd As String, ByVal strNewPwd As String) As System.Xml.XmlNode
        ' The argument order (id, current password, new password) must match the service's
        ' parameter order.
        Dim results() As Object = Me.Invoke("BSChangePwd", New Object() {strID, strPwd, strNewPwd})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    Public Overloads Sub BSChangePwdAsync(ByVal strID As String, ByVal strPwd As String, ByVal strNewPwd As String)
        Me.BSChangePwdAsync(strID, strPwd, strNewPwd, Nothing)
    End Sub
    
    Public Overloads Sub BSChangePwdAsync(ByVal strID As String, ByVal strPwd As String, ByVal strNewPwd As String, ByVal userState As Object)
        If (Me.BSChangePwdOperationCompleted Is Nothing) Then
            Me.BSChangePwdOperationCompleted = AddressOf Me.OnBSChangePwdOperationCompleted
        End If
        ' Reuses the cached callback. The argument array must keep the same order as the blocking
        ' call.
        Me.InvokeAsync("BSChangePwd", New Object() {strID, strPwd, strNewPwd}, Me.BSChangePwdOperationCompleted, userState)
    End Sub
    
    Private Sub OnBSChangePwdOperationCompleted(ByVal arg As Object)
        If (Not (Me.BSChangePwdCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent BSChangePwdCompleted(Me, New BSChangePwdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.businesssms.co.in/SubmitSMS", RequestNamespace:="http://www.businesssms.co.in/", ResponseNamespace:="http://www.businesssms.co.in/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SubmitSMS(ByVal strID As String, ByVal strPwd As String, ByVal strPhNo As String, ByVal strText As String, ByVal strSchedule As String, ByVal intRetryMin As Integer, ByVal strSenderID As String, ByVal strSenderNo As String) As System.Xml.XmlNode
        ' The eight values are serialized positionally, so their order must match the service's
        ' parameters. intRetryMin is boxed as an Integer.
        Dim results() As Object = Me.Invoke("SubmitSMS", New Object() {strID, strPwd, strPhNo, strText, strSchedule, intRetryMin, strSenderID, strSenderNo})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    Public Overloads Sub SubmitSMSAsync(ByVal strID As String, ByVal strPwd As String, ByVal strPhNo As String, ByVal strText As String, ByVal strSchedule As String, ByVal intRetryMin As Integer, ByVal strSenderID As String, ByVal strSenderNo As String)
        Me.SubmitSMSAsync(strID, strPwd, strPhNo, strText, strSchedule, intRetryMin, strSenderID, strSenderNo, Nothing)
    End Sub
    
    Public Overloads Sub SubmitSMSAsync(ByVal strID As String, ByVal strPwd As String, ByVal strPhNo As String, ByVal strText As String, ByVal strSchedule As String, ByVal intRetryMin As Integer, ByVal strSenderID As String, ByVal strSenderNo As String, ByVal userState As Object)
        If (Me.SubmitSMSOperationCompleted Is Nothing) Then
            Me.SubmitSMSOperationCompleted = AddressOf Me.OnSubmitSMSOperationCompleted
        End If
        ' The same eight-value array as the blocking call, plus the user state that comes back in
        ' the completion event.
        Me.InvokeAsync("SubmitSMS", New Object() {strID, strPwd, strPhNo, strText, strSchedule, intRetryMin, strSenderID, strSenderNo}, Me.SubmitSMSOperationCompleted, userState)
    End Sub
    
    Private Sub OnSubmitSMSOperationCompleted(ByVal arg As Object)
        If (Not (Me.SubmitSMSCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SubmitSMSCompleted(Me, New SubmitSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Makes the base CancelAsync public. userState selects which pending call to cancel and must
    ''' be the object that was passed to the Async method.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Returns true only for the host localhost, compared case-insensitively, on a port of 1024 or
    ''' above. For example, localhost on port 80 gives false because 80 is below 1024, and LOCALHOST
    ''' on port 1024 gives true.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' Nothing or empty returns false before any parsing is attempted.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' System.Uri throws for a string that is not an absolute URI, so a malformed setting
        ' surfaces as an exception from the constructor or the Url setter.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

''' <summary>
''' Holds the raw results array of a finished BSAcBalance call alongside the error, cancellation
''' flag and user state.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class BSAcBalanceCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' RaiseExceptionIfNecessary throws if the call was cancelled or failed, so handlers
            ' should check Cancelled and Error before reading Result.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Same pattern as the balance event args, for BSChangePwd completion.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class BSChangePwdCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws on a failed or cancelled call before the first result is read.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Same pattern again, for SubmitSMS completion.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SubmitSMSCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws on a failed or cancelled call; otherwise casts the first reply value to
            ' XmlNode.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Handler signature for BSAcBalanceCompleted; sender is the proxy instance that raised the event.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub BSAcBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As BSAcBalanceCompletedEventArgs)

''' <summary>
''' Handler signature for BSChangePwdCompleted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub BSChangePwdCompletedEventHandler(ByVal sender As Object, ByVal e As BSChangePwdCompletedEventArgs)

''' <summary>
''' Handler signature for SubmitSMSCompleted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
Public Delegate Sub SubmitSMSCompletedEventHandler(ByVal sender As Object, ByVal e As SubmitSMSCompletedEventArgs)
