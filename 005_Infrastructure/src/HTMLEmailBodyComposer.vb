''' <summary>
''' HTML variant used through the IEmailBodyComposer interface.
''' </summary>
Public Class HTMLEmailBodyComposer
    Implements IEmailBodyComposer
    Public Function PrepareEmailBody(ByVal EmailMessage As String) As String Implements IEmailBodyComposer.PrepareEmailBody

    End Function
End Class
