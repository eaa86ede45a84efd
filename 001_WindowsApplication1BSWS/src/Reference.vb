Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' SOAP client proxy for a remote service with three operations. Each operation has a blocking form
''' that returns the response body as an XmlNode, and an Async form that reports its result through
''' a matching Completed event. Url and UseDefaultCredentials are shadowed so that default
''' credentials are used only while the endpoint is a localhost port of 1024 or higher, unless the
''' caller has set them explicitly.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="BSWSSoap", [Namespace]:="http://www.businesssms.co.in/")>  _
Public Class BSWS
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callbacks are created lazily on the first Async call and then reused for every
    ''' later call of the same operation.
    ''' </summary>
    Private BSAcBalanceOperationCompleted As System.Threading.SendOrPostCallback
    
    Private BSChangePwdOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SubmitSMSOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' True once the caller has assigned UseDefaultCredentials, or when construction starts on a
    ''' non-local endpoint; the Url setter then leaves the credential setting alone.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' The endpoint comes from application settings, and the assignment runs through the shadowed
    ''' Url setter below.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = Global.WindowsApplication1.BSWS.My.MySettings.Default.WindowsApplication1_BSWS_BSWS
        ' A local endpoint switches default credentials on but leaves the flag False, so a later
        ' move to a non-local Url switches them off again.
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
            ' Default credentials are dropped only when three things hold: the client leaves an
            ' automatically enabled local endpoint, the caller never set them, and the new Url is
            ' not local. For example, going from localhost:8080 to a remote host turns them off.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
            ' Any explicit assignment, even of the current value, stops the Url setter from
            ' changing credentials afterwards.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    Public Event BSAcBalanceCompleted As BSAcBalanceCompletedEventHandler
    
    Public Event BSChangePwdCompleted As BSChangePwdCompletedEventHandler
    
    Public Event SubmitSMSCompleted As SubmitSMSCompletedEventHandler
    
    ''' <summary>
    ''' Invoke finds this method by the name passed to it and reads this attribute to build the
    ''' request, so the name string and the method name must stay the same.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.businesssms.co.in/BSAcBalance", RequestNamespace:="http://www.businesssms.co.in/", ResponseNamespace:="http://www.businesssms.co.in/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BSAcBalance(ByVal strID As String, ByVal strPwd As String) As System.Xml.XmlNode
        ' The object array must list the arguments in the same order as the method's parameters;
        ' the response holds one element, the returned XmlNode.
        Dim results() As Object = Me.Invoke("BSAcBalance", New Object() {strID, strPwd})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    ''' <summary>
    ''' Passing Nothing as the user state means this call cannot be singled out later by
    ''' CancelAsync.
    ''' </summary>
    Public Overloads Sub BSAcBalanceAsync(ByVal strID As String, ByVal strPwd As String)
        Me.BSAcBalanceAsync(strID, strPwd, Nothing)
    End Sub
    
    Public Overloads Sub BSAcBalanceAsync(ByVal strID As String, ByVal strPwd As String, ByVal userState As Object)
        If (Me.BSAcBalanceOperationCompleted Is Nothing) Then
            Me.BSAcBalanceOperationCompleted = AddressOf Me.OnBSAcBalanceOperationCompleted
        End If
        ' The request runs in the background; when it ends, the base class calls
        ' BSAcBalanceOperationCompleted with an InvokeCompletedEventArgs.
        Me.InvokeAsync("BSAcBalance", New Object() {strID, strPwd}, Me.BSAcBalanceOperationCompleted, userState)
    End Sub
    
    Private Sub OnBSAcBalanceOperationCompleted(ByVal arg As Object)
        ' BSAcBalanceCompletedEvent is the backing field of the event, so with no handlers
        ' attached the result is dropped and nothing is raised.
        If (Not (Me.BSAcBalanceCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors and cancellation are passed through and not thrown here; they surface only
            ' when a handler reads Result.
            RaiseEvent BSAcBalanceCompleted(Me, New BSAcBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.businesssms.co.in/BSChangePwd", RequestNamespace:="http://www.businesssms.co.in/", ResponseNamespace:="http://www.businesssms.co.in/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BSChangePwd(ByVal strID As String, ByVal strPwd As String, ByVal strNewPwd As String) As System.Xml.XmlNode
        ' Same pattern as BSAcBalance, with the new password added as a third positional argument.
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
        ' Shares the lazy callback pattern of BSAcBalanceAsync, with its own cached delegate and
        ' event.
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
        ' intRetryMin is boxed into the argument array, and the eight values must keep the
        ' parameter order.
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
        ' The user state travels with the request and comes back unchanged in the completion
        ' arguments' UserState.
        Me.InvokeAsync("SubmitSMS", New Object() {strID, strPwd, strPhNo, strText, strSchedule, intRetryMin, strSenderID, strSenderNo}, Me.SubmitSMSOperationCompleted, userState)
    End Sub
    
    Private Sub OnSubmitSMSOperationCompleted(ByVal arg As Object)
        ' As with the other operations, a completion with no subscribers is silently discarded.
        If (Not (Me.SubmitSMSCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SubmitSMSCompleted(Me, New SubmitSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Cancels only the pending call that was started with this same userState object.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Decides whether a Url counts as local: it is local only when its host is "localhost" in any
    ''' letter case and its port is at least 1024.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            ' A missing Url is treated as not local, so no credential change follows from it.
            Return false
        End If
        ' A relative or malformed Url makes this constructor throw UriFormatException, which
        ' reaches the Url setter or the constructor.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

''' <summary>
''' Carries the outcome of BSAcBalanceAsync to BSAcBalanceCompleted handlers.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class BSAcBalanceCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the raw response array from the invoke; element 0 is the XmlNode, and the array is
    ''' read only through Result.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            ' Throws if the call failed or was cancelled, so results(0) is read only after a
            ' successful call.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Same shape as BSAcBalanceCompletedEventArgs, for BSChangePwdAsync.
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
            ' A failed or cancelled password change throws here rather than returning a node.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Same shape again, for SubmitSMSAsync completions.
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
            ' Handlers should check Error and Cancelled before reading Result, to avoid this
            ' throw.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Xml.XmlNode)
        End Get
    End Property
End Class

''' <summary>
''' Signature that BSAcBalanceCompleted handlers must match; sender is the BSWS instance that made
''' the call.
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
