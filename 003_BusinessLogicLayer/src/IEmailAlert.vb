''' <summary>
''' Declares the email send call, which reports its outcome only as a Boolean.
''' </summary>
Public Interface IEmailAlert
    Function InvokeEmailAlert() As Boolean
End Interface
