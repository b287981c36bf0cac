''' <summary>
''' Declares the SMS send call, whose result comes back as a String.
''' </summary>
Public Interface ISMSAlert
    Function InvokeSMSAlert() As String
End Interface
