''' <summary>
''' Checks the BSWS proxy against an in-process BSWSStub: how Url and UseDefaultCredentials follow
''' the application setting, and each synchronous and asynchronous operation end to end. Gateway
''' starts a new stub on a free loopback port with account demo, password secret and 5 credits, so
''' each test using it starts from that state. Asynchronous tests feed each Completed event into a
''' TaskCompletionSource and await it through Within. The cancellation test aims at a listener that
''' accepts connections but never answers.
''' </summary>
Public Class BSWSTests
    Private Const LocalUrl As String = "http://localhost:8080/WebService/BSWS.asmx"

    <Fact>
    Public Sub UrlComesFromTheSettingAndOnlyALocalAddressTurnsOnDefaultCredentials()
        Dim remote As New BSWS()
        Assert.Equal("http://www.businesssms.co.in/WebService/BSWS.asmx", remote.Url)
        Assert.False(remote.UseDefaultCredentials)
        remote.Url = LocalUrl
        Assert.False(remote.UseDefaultCredentials)

        ' This writes into the shared default settings instance, so any BSWS made later in the
        ' same run starts at LocalUrl unless its Url is set.
        WindowsApplication1.BSWS.My.MySettings.Default("WindowsApplication1_BSWS_BSWS") = LocalUrl
        Dim local As New BSWS()
        Assert.Equal(LocalUrl, local.Url)
        Assert.True(local.UseDefaultCredentials)
        ' Default credentials are expected to be on only while the Url is the one taken from the
        ' setting. An explicit True is expected to survive a later Url change.
        local.Url = "http://localhost:80/WebService/BSWS.asmx"
        Assert.False(local.UseDefaultCredentials)

        Dim chosen As New BSWS()
        chosen.UseDefaultCredentials = True
        chosen.Url = "http://gateway.example/WebService/BSWS.asmx"
        Assert.True(chosen.UseDefaultCredentials)
    End Sub

    Private Shared Function Gateway() As BSWS
        ' Binding port 0 lets the system pick a free port. The probe is stopped again so the stub
        ' can listen on that port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return New BSWS() With {.Url = New BSWSStub(port, "demo", "secret", 5).Url}
    End Function

    Private Shared Async Function Within(Of T)(ByVal completed As Task(Of T)) As Task(Of T)
        ' WhenAny ends with whichever task finishes first, so Assert.Same fails if the ten-second
        ' delay wins. Result after it no longer blocks.
        Assert.Same(completed, Await Task.WhenAny(completed, Task.Delay(10000)))
        Return completed.Result
    End Function

    <Fact>
    Public Sub BalanceAnswersTheCreditsAndRefusesAWrongPassword()
        Dim proxy = Gateway()
        Assert.Equal("5", proxy.BSAcBalance("demo", "secret").InnerText)
        Assert.Throws(Of SoapException)(Function() proxy.BSAcBalance("demo", "wrong"))
    End Sub

    <Fact>
    Public Sub SubmitSMSAnswersTheMessageNumberAndTakesACredit()
        Dim proxy = Gateway()
        ' A fresh stub numbers its first message 1 and takes one of its 5 credits, leaving 4.
        Assert.Equal("1", proxy.SubmitSMS("demo", "secret", "9876543210", "Hello", "", 0, "", "").InnerText)
        Assert.Equal("4", proxy.BSAcBalance("demo", "secret").InnerText)
        Assert.Throws(Of SoapException)(Function() proxy.SubmitSMS("demo", "secret", "", "Hello", "", 0, "", ""))
    End Sub

    <Fact>
    Public Sub ChangePwdReplacesThePassword()
        Dim proxy = Gateway()
        proxy.BSChangePwd("demo", "secret", "newer")
        Assert.Equal("5", proxy.BSAcBalance("demo", "newer").InnerText)
        Assert.Throws(Of SoapException)(Function() proxy.BSAcBalance("demo", "secret"))
    End Sub

    <Fact>
    Public Async Function AsyncFormsRaiseTheirCompletedEvents() As Task
        Dim proxy = Gateway()
        Dim sms As New TaskCompletionSource(Of SubmitSMSCompletedEventArgs)
        Dim change As New TaskCompletionSource(Of BSChangePwdCompletedEventArgs)
        Dim balance As New TaskCompletionSource(Of BSAcBalanceCompletedEventArgs)
        AddHandler proxy.SubmitSMSCompleted, Sub(sender, e) sms.SetResult(e)
        AddHandler proxy.BSChangePwdCompleted, Sub(sender, e) change.SetResult(e)
        AddHandler proxy.BSAcBalanceCompleted, Sub(sender, e) balance.SetResult(e)
        proxy.SubmitSMSAsync("demo", "secret", "9876543210", "Hello", "", 0, "", "")
        Assert.Equal("1", (Await Within(sms.Task)).Result.InnerText)
        ' The password change must finish before the balance request that uses the old password,
        ' which then completes with Error set rather than throwing.
        proxy.BSChangePwdAsync("demo", "secret", "newer")
        Assert.NotNull((Await Within(change.Task)).Result)
        proxy.BSAcBalanceAsync("demo", "secret")
        Assert.IsType(Of SoapException)((Await Within(balance.Task)).Error)
    End Function

    <Fact>
    Public Async Function CancelAsyncEndsAPendingCallAsCancelled() As Task
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        Dim proxy As New BSWS() With {.Url = "http://localhost:" & CType(silent.LocalEndpoint, IPEndPoint).Port & "/WebService/BSWS.asmx"}
        Dim balance As New TaskCompletionSource(Of BSAcBalanceCompletedEventArgs)
        AddHandler proxy.BSAcBalanceCompleted, Sub(sender, e) balance.SetResult(e)
        Dim state As New Object()
        proxy.BSAcBalanceAsync("demo", "secret", state)
        ' Waiting for the accepted connection puts the request in flight before CancelAsync, which
        ' finds the call by the same state object.
        Using pending = silent.AcceptTcpClient()
            proxy.CancelAsync(state)
            Dim e = Await Within(balance.Task)
            Assert.True(e.Cancelled)
            Assert.Throws(Of InvalidOperationException)(Function() e.Result)
        End Using
        silent.Stop()
    End Function
End Class
