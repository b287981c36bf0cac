Public Class WebMessageBox

    ''' <summary>
    ''' When supportVB is True, this emits a VBScript MsgBox with style as its number. When False,
    ''' it emits a JavaScript alert and ignores style and strTitle.
    ''' </summary>
    Public Shared Function ShowMessageBox(ByVal strMessage As String, ByVal supportVB As Boolean, ByVal style As MsgBoxStyle, Optional ByVal strTitle As String = "") As String
        'supportVB means that the ASP page has to be encoded in vbScript. If it is the C# then supportVB = false
        If supportVB Then
            ' A double quote would end the VBScript string literal, so it becomes a single quote, in
            ' the title too.
            strMessage = strMessage.Replace("""", "'")
            strTitle = strTitle.Replace("""", "'")
            strMessage = strMessage.Replace(":", " ")
            ' A line break, which would also end the literal, is joined in as vbLf.
            strMessage = strMessage.Replace(vbCr, "").Replace(vbLf, """ & vbLf & """)
            Return "<script language=""vbscript"" type=""text/vbscript"" >MsgBox """ + strMessage + """," + CInt(style).ToString + ", """ + strTitle + """</script>"
        Else
            ' A single quote would end the JavaScript string, so it becomes a double quote, and
            ' backslashes become spaces; a line break becomes \n.
            strMessage = strMessage.Replace("'", """")
            strMessage = strMessage.Replace("\", " ")
            strMessage = strMessage.Replace(":", " ")
            strMessage = strMessage.Replace(vbCr, "").Replace(vbLf, "\n")
            Return "<script>window.alert('" + strMessage + "')</script>"

        End If
    End Function

    Public Shared Function ShowMessageBox(ByVal strMessage As String) As String
        Return ShowMessageBox(strMessage, False, MsgBoxStyle.Exclamation, "")
    End Function

    ''' <summary>
    ''' Posts the first form to strPageName with the OK/Cancel choice as Response, for example
    ''' "Page.aspx?Response=true".
    ''' </summary>
    Public Shared Function ShowConfirmation(ByVal strMessage As String, ByVal strPageName As String) As String
        strMessage = strMessage.Replace("'", """")
        strMessage = strMessage.Replace(":", "")
        strMessage = strMessage.Replace(vbCr, "").Replace(vbLf, "\n")
        Dim strJavascript As String = ""
        strJavascript += "<script>"
        strJavascript += "  var strResult = window.confirm('" + strMessage + "');"
        strJavascript += "  document.forms[0].action = '" + strPageName + "?Response='+ strResult + ''; "
        strJavascript += "  document.forms[0].submit(); "
        strJavascript += "</script>"

        Return strJavascript
    End Function

    Public Shared Function ShowFollowupConfirmation(ByVal strMessage As String, ByVal strPageName As String, ByVal prospectID As String) As String
        strMessage = strMessage.Replace("'", """")
        strMessage = strMessage.Replace(":", "")
        strMessage = strMessage.Replace(vbCr, "").Replace(vbLf, "\n")
        Dim strJavascript As String = ""
        strJavascript += "<script>"
        strJavascript += "  var strResult = window.confirm('" + strMessage + "');"
        ' Same as ShowConfirmation, but ProspectOwnerID is appended after Response.
        strJavascript += "  document.forms[0].action = '" + strPageName + "?Response='+ strResult + '&ProspectOwnerID=" + prospectID + "'; "
        strJavascript += "  document.forms[0].submit(); "
        strJavascript += "</script>"

        Return strJavascript
    End Function
End Class
