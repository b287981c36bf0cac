Imports BusinessLogicLayer
Imports Infrastructure
Imports Xunit

''' <summary>
''' Round-trips a string containing a space and a slash through one EncryptionBLL instance. The test
''' requires only that the cipher text differs from the input and that Decryptdata returns the input
''' exactly.
''' </summary>
Public Class EncryptionTests
    <Fact>
    Public Sub EncryptedIdDecryptsToTheSameText()
        Dim encryption As New EncryptionBLL()
        Dim encrypted As String = encryption.Encryptdata("Enquiry 42/Pune")
        Assert.NotEqual("Enquiry 42/Pune", encrypted)
        Assert.Equal("Enquiry 42/Pune", encryption.Decryptdata(encrypted))
    End Sub
End Class

''' <summary>
''' The expected strings show how each method rewrites its text before placing it in script. In the
''' alert, single quotes become double quotes, and C:\temp comes out as C, two spaces, then temp.
''' The VBScript form turns double quotes into single ones, replaces the colon with a space, and
''' follows the message with the numeric MsgBoxStyle and the title. The confirmation drops the colon
''' and posts the first form to the given page, with Response set to the answer.
''' </summary>
Public Class WebMessageBoxTests
    <Fact>
    Public Sub EachMethodReturnsItsScript()
        Assert.Equal("<script>window.alert('Saved ""A"" to C  temp')</script>", WebMessageBox.ShowMessageBox("Saved 'A' to C:\temp"))
        Assert.Equal("<script language=""vbscript"" type=""text/vbscript"" >MsgBox ""Say 'hi'  now""," & CInt(MsgBoxStyle.Information) & ", ""Title""</script>",
                     WebMessageBox.ShowMessageBox("Say ""hi"": now", True, MsgBoxStyle.Information, "Title"))
        Assert.Equal("<script>  var strResult = window.confirm('Delete ""Pune""?');  document.forms[0].action = 'City.aspx?Response='+ strResult + ''; " &
                     "  document.forms[0].submit(); </script>", WebMessageBox.ShowConfirmation("Delete: 'Pune'?", "City.aspx"))
        ' The follow-up form builds the same post-back as ShowConfirmation, then appends the third
        ' argument as ProspectOwnerID after the Response value.
        Assert.Equal("<script>  var strResult = window.confirm('Follow up?');  document.forms[0].action = 'Followup.aspx?Response='+ strResult + '&ProspectOwnerID=7'; " &
                     "  document.forms[0].submit(); </script>", WebMessageBox.ShowFollowupConfirmation("Follow up?", "Followup.aspx", "7"))
    End Sub
End Class

' Rewrites the app settings file, so it never runs beside the alert tests, which read it.
<Collection("App settings")>
Public Class SMSConstraintTests
    ''' <summary>
    ''' Both bounds are written as whole hours. Each check below builds a new SMSConstraint after
    ''' the settings are written, rather than reusing one made under the previous window.
    ''' </summary>
    Private Shared Sub SetBlockedHours(ByVal fromHour As Integer, ByVal toHour As Integer)
        SetAppSetting("SMSBlockFromTime", fromHour.ToString())
        SetAppSetting("SMSBlockToTime", toHour.ToString())
    End Sub

    <Fact>
    Public Sub BlocksOnlyHoursStrictlyBetweenTheBounds()
        ' Worked example at hour 14: the window 13 to 15 blocks. The windows 14 to 16 and 12 to 14
        ' both allow, because neither bound hour is itself blocked. The wrapped window 13 to 0
        ' blocks again. At hour 9 the wrapped window is 23 to 10 instead.
        Dim hour As Integer = Date.Now.Hour
        SetBlockedHours(hour - 1, hour + 1)
        Assert.False(New SMSConstraint().IsSMSAllowed())
        SetBlockedHours(hour, hour + 2)
        Assert.True(New SMSConstraint().IsSMSAllowed())
        SetBlockedHours(hour - 2, hour)
        Assert.True(New SMSConstraint().IsSMSAllowed())
        ' A window across midnight blocks the hours after its start and those before its end.
        If hour >= 12 Then SetBlockedHours(hour - 1, 0) Else SetBlockedHours(23, hour + 1)
        Assert.False(New SMSConstraint().IsSMSAllowed())
    End Sub
End Class

Public Class HTMLEmailBodyComposerTests
    <Fact>
    Public Sub WrapsTheMessageInHtmlWithLineBreaks()
        ' The expected text shows the CRLF between the two lines replaced by a single br tag, and
        ' the whole message placed in one paragraph inside html and body.
        Dim composer As IEmailBodyComposer = New HTMLEmailBodyComposer()
        Assert.Equal("<html><body><p>Dear Ann,<br/>Your site visit is on Monday.</p></body></html>",
                     composer.PrepareEmailBody("Dear Ann," & vbCrLf & "Your site visit is on Monday."))
    End Sub
End Class

Public Class SQLHelperTests
    <Fact>
    Public Sub XmlCallWithSizesReturnsRowsAffectedAndOutputValues()
        ' @ErrorMessageID starts at 0 and is named in the output list. The list of sizes, the
        ' fourth argument, is passed empty.
        Dim params As New Dictionary(Of String, Object) From {{"@ErrorMessageID", 0}, {"@ErrorMessageDescription", "<Tray Id=""7"" />"}}
        Dim rows As Integer = New SQLHelper(TestDatabase.ConnectionString).ExecuteXMLStoredProcedure("SP_InsertUpdate_ErrorMessage", params, New List(Of String) From {"@ErrorMessageID"}, New List(Of Integer))
        Assert.Equal(1, rows)
        ' The new id is read back from params itself, so the call is expected to write the output
        ' value into the caller's dictionary. The stored description must match the XML text
        ' character for character.
        Dim saved As DataTable = TestDatabase.Query("SELECT ErrorMessageDescription FROM ErrorMessage WHERE ErrorMessageID = @p0", params("@ErrorMessageID"))
        Assert.Equal("<Tray Id=""7"" />", CStr(saved.Rows(0)(0)))
    End Sub
End Class
