' Shows a caller's use of BSWS: the balance, an SMS, then the balance again asynchronously.
' The service address comes from App.config.
Module Program
    Function Main(ByVal args() As String) As Integer
        ' Exit code 2 marks a usage error, 1 a failed call and 0 success, so a calling script can
        ' tell them apart.
        If args.Length < 4 Then
            Console.Error.WriteLine("Usage: Example ID PASSWORD PHONE TEXT")
            Return 2
        End If
        Dim gateway As New BSWS()
        Try
            Console.WriteLine("Balance: " & gateway.BSAcBalance(args(0), args(1)).InnerText)
            ' The last four arguments are passed as empty strings and zero, so only the phone
            ' number and the text are supplied.
            Console.WriteLine("SMS sent: " & gateway.SubmitSMS(args(0), args(1), args(2), args(3), "", 0, "", "").InnerText)
            ' BSAcBalanceAsync returns at once and raises BSAcBalanceCompleted later. The handler
            ' stores its arguments and signals this event, and WaitOne keeps Main from reading
            ' them too early.
            Dim done As New Threading.ManualResetEvent(False)
            Dim completed As BSAcBalanceCompletedEventArgs = Nothing
            AddHandler gateway.BSAcBalanceCompleted, Sub(sender, e)
                                                         completed = e
                                                         done.Set()
                                                     End Sub
            gateway.BSAcBalanceAsync(args(0), args(1))
            done.WaitOne()
            Console.WriteLine("Balance now: " & completed.Result.InnerText)
            Return 0
        Catch ex As Exception
            ' When an exception wraps another, the inner message is reported.
            Console.Error.WriteLine("Failed: " & If(ex.InnerException, ex).Message)
            Return 1
        End Try
    End Function
End Module
