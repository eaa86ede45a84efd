' A stand-in for the SMS gateway's web service, so that BSWS can be run and tested on this
' machine. It answers BSAcBalance, BSChangePwd and SubmitSMS as SOAP 1.1 document/literal on
' localhost only, keeping its accounts in memory. An error is answered as a SOAP fault.
Public Class BSWSStub
    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"

    Private ReadOnly listener As New HttpListener()
    Private ReadOnly passwords As New Dictionary(Of String, String)
    Private ReadOnly credits As New Dictionary(Of String, Integer)
    Private messageCount As Integer

    ' Usage: SmsGatewayStub ID PASSWORD CREDITS [PORT]
    Public Shared Sub Main(ByVal args() As String)
        Dim stub As New BSWSStub(If(args.Length > 3, CInt(args(3)), 8080), args(0), args(1), CInt(args(2)))
        Console.WriteLine("Listening on " & stub.Url & "; Ctrl+C stops.")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(ByVal port As Integer, ByVal id As String, ByVal password As String, ByVal credits As Integer)
        passwords(id) = password
        Me.credits(id) = credits
        Url = "http://localhost:" & port & "/WebService/BSWS.asmx"
        listener.Prefixes.Add(Url & "/")
        listener.Start()
        Dim serving As New Threading.Thread(AddressOf Serve)
        serving.IsBackground = True
        serving.Start()
    End Sub

    Public ReadOnly Property Url As String

    Private Sub Serve()
        Do
            Answer(listener.GetContext())
        Loop
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim operation = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
        Dim content As XElement
        Try
            content = <<%= operation.Name.Namespace + (operation.Name.LocalName & "Response") %>>
                          <<%= operation.Name.Namespace + (operation.Name.LocalName & "Result") %>>
                              <%= Perform(operation) %>
                          </>
                      </>
        Catch ex As ArgumentException
            context.Response.StatusCode = 500
            content = <soap:Fault xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">
                          <faultcode>soap:Client</faultcode>
                          <faultstring><%= ex.Message %></faultstring>
                          <detail/>
                      </soap:Fault>
        End Try
        context.Response.ContentType = "text/xml; charset=utf-8"
        Using writer As New StreamWriter(context.Response.OutputStream)
            Dim envelope = <soap:Envelope xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">
                               <soap:Body><%= content %></soap:Body>
                           </soap:Envelope>
            envelope.Save(writer)
        End Using
    End Sub

    Private Function Perform(ByVal operation As XElement) As XElement
        Dim value = Function(name As String) CStr(operation.Element(operation.Name.Namespace + name))
        Dim id = If(value("strID"), "")
        SyncLock passwords
            If Not passwords.ContainsKey(id) OrElse passwords(id) <> value("strPwd") Then
                Throw New ArgumentException("Wrong ID or password.")
            End If
            Select Case operation.Name.LocalName
                Case "BSAcBalance"
                    Return <Balance><%= credits(id) %></Balance>
                Case "BSChangePwd"
                    If value("strNewPwd") = "" Then Throw New ArgumentException("The new password is empty.")
                    passwords(id) = value("strNewPwd")
                    Return <Result>Password changed</Result>
                Case "SubmitSMS"
                    If value("strPhNo") = "" OrElse value("strText") = "" Then
                        Throw New ArgumentException("The phone number and the text are needed.")
                    End If
                    If credits(id) = 0 Then Throw New ArgumentException("No credits left.")
                    credits(id) -= 1
                    messageCount += 1
                    ' SubmitSMS here only writes the message to the console and hands back a
                    ' running count as its ID; no text is delivered to the phone, unlike a real
                    ' SMS gateway, and the schedule and retry values are printed but never acted
                    ' on.
                    Console.WriteLine("SMS {0} to {1}: {2} (schedule '{3}', retry {4} min, sender '{5}' {6})", messageCount,
                        value("strPhNo"), value("strText"), value("strSchedule"), value("intRetryMin"), value("strSenderID"), value("strSenderNo"))
                    Return <MessageID><%= messageCount %></MessageID>
            End Select
        End SyncLock
        Throw New ArgumentException("Unknown operation " & operation.Name.LocalName & ".")
    End Function
End Class
