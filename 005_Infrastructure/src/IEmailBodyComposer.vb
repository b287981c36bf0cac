''' <summary>
''' Contract for turning an email message string into the body string that is returned.
''' </summary>
Public Interface IEmailBodyComposer
    Function PrepareEmailBody(ByVal EmailMessage As String) As String
End Interface
