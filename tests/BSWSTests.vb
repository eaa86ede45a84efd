Public Class BSWSTests
    Private Const LocalUrl As String = "http://localhost:8080/WebService/BSWS.asmx"

    <Fact>
    Public Sub UrlComesFromTheSettingAndOnlyALocalAddressTurnsOnDefaultCredentials()
        Dim remote As New BSWS()
        Assert.Equal("http://www.businesssms.co.in/WebService/BSWS.asmx", remote.Url)
        Assert.False(remote.UseDefaultCredentials)
        remote.Url = LocalUrl
        Assert.False(remote.UseDefaultCredentials)

        WindowsApplication1.BSWS.My.MySettings.Default("WindowsApplication1_BSWS_BSWS") = LocalUrl
        Dim local As New BSWS()
        Assert.Equal(LocalUrl, local.Url)
        Assert.True(local.UseDefaultCredentials)
        local.Url = "http://localhost:80/WebService/BSWS.asmx"
        Assert.False(local.UseDefaultCredentials)

        Dim chosen As New BSWS()
        chosen.UseDefaultCredentials = True
        chosen.Url = "http://gateway.example/WebService/BSWS.asmx"
        Assert.True(chosen.UseDefaultCredentials)
    End Sub
End Class
