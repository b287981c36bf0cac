' Stand-in for the SMS gateway that the configuration's SMSGatewayURL names: no real gateway can be
' had here. A small local HTTP program written from its callers (SMSAlert.InvokeSMSAlert,
' SMSUser.GetSMSUserDetails, WebRequest.MakeWebRequest): it holds one SMS account, takes each
' message and each validity/balance query, and answers from its own record of what it was sent.
Imports System.Collections.Specialized
Imports System.Net

''' <summary>One message the gateway accepted.</summary>
Public Class SmsMessage
    Public Property UmsgID As String
    Public Property FromNo As String
    Public Property ToNo As String
    Public Property Message As String
End Class

Public Class Gateway
    Public Property UserName As String
    Public Property Password As String
    Public Property DisplayName As String = ""
    Public Property ContactNo As String = ""
    Public Property EmailID As String = ""
    Public Property SMSLimit As Integer = 1000
    Public Property SMSReminderLimit As Integer = 100
    Public Property StartedOn As Date = Today
    Public Property ExpiresOn As Date = Today.AddYears(1)

    ''' <summary>The messages accepted, in the order they came.</summary>
    Public ReadOnly Property Messages As New List(Of SmsMessage)

    Private ReadOnly listener As New HttpListener()

    ''' <param name="url">where to listen, such as http://127.0.0.1:5080/</param>
    Public Sub New(ByVal url As String, ByVal userName As String, ByVal password As String)
        listener.Prefixes.Add(url)
        Me.UserName = userName
        Me.Password = password
    End Sub

    Public Sub Start()
        listener.Start()
        Dim worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            ' Stop closes the listener, which ends a wait for a request or a reply being written.
            Try
                Dim context As HttpListenerContext = listener.GetContext()
                Dim answer As Byte() = Text.Encoding.UTF8.GetBytes(Reply(context.Request.QueryString) & vbCrLf)
                context.Response.ContentType = "text/plain"
                context.Response.OutputStream.Write(answer, 0, answer.Length)
                context.Response.Close()
            Catch ex As HttpListenerException
                Exit While
            End Try
        End While
    End Sub

    ''' <summary>
    ''' A message gets "status;remark" (1 sent, 6 failed); a validity query gets ten "key=value"
    ''' parts; any other request (a check that the gateway answers) gets "OK".
    ''' </summary>
    Public Function Reply(ByVal query As NameValueCollection) As String
        Dim knownUser As Boolean = query("UserName") = UserName And query("Password") = Password
        SyncLock Messages
            If query("CheckUserValidityAndBalance") = "1" Then
                If Not knownUser Then Return "Status=Invalid user name or password"
                Return String.Join(";", {"Status=Valid", "DisplayName=" & DisplayName, "ContactNo=" & ContactNo, "EmailID=" & EmailID,
                    "SMSLimit=" & SMSLimit, "SMSUsed=" & Messages.Count, "SMSBalance=" & (SMSLimit - Messages.Count),
                    "SMSReminderLimit=" & SMSReminderLimit, "StartedOn=" & StartedOn.ToString("yyyy-MM-dd"),
                    "ExpiresOn=" & ExpiresOn.ToString("yyyy-MM-dd")})
            End If
            If query("ToNo") Is Nothing Then Return "OK"
            If Not knownUser Then Return "6;Invalid user name or password"
            If query("ToNo").Trim() = "" Then Return "6;Invalid mobile number"
            If Messages.Count >= SMSLimit Then Return "6;No balance left"
            Messages.Add(New SmsMessage With {.UmsgID = query("UmsgID"), .FromNo = query("FromNo"), .ToNo = query("ToNo"), .Message = query("Message")})
            Return "1;Sent"
        End SyncLock
    End Function
End Class

Module Program
    ''' <summary>SmsGateway url user password [limit]: serves until Enter is pressed.</summary>
    Sub Main(ByVal args As String())
        If args.Length < 3 Then
            Console.WriteLine("usage: SmsGateway url user password [limit]")
            Return
        End If
        Dim gateway As New Gateway(args(0), args(1), args(2))
        If args.Length > 3 Then gateway.SMSLimit = CInt(args(3))
        gateway.Start()
        Console.WriteLine("SMS gateway on " & args(0) & "; press Enter to stop.")
        Console.ReadLine()
        gateway.Stop()
    End Sub
End Module
