''' <summary>
''' HTML variant used through the IEmailBodyComposer interface.
''' </summary>
Public Class HTMLEmailBodyComposer
    Implements IEmailBodyComposer
    Public Function PrepareEmailBody(ByVal EmailMessage As String) As String Implements IEmailBodyComposer.PrepareEmailBody
        ' Line breaks of the text become <br/>, as EmailAlert.AddNewLineCharacter does.
        Return "<html><body><p>" & EmailMessage.Replace(vbCrLf, "<br/>") & "</p></body></html>"
    End Function
End Class
