Imports System.IO

''' <summary>
''' CreateEmailMessage must run before PrepareAlternativeView and InvokeEmailAlert, which both use
''' objMailMessage. Message reaches MessageBody only in AddReciverName, so later edits to Message
''' are not sent. AddUnsubscriber appends to MessageBody after that.
''' </summary>
Public Class EmailAlert

  Public Property MessageBody As String

  '''' <summary>
  ''''  Varaible to get Email IDs of Recipients
  '''' </summary>
  '''' <value></value>
  '''' <returns></returns>
  '''' <remarks></remarks>


  'Variabel to pass the email ID
  Public Property RecipientEmailID As String

  'Varibale to pass Names of recipeints
  Public Property RecipientName As String

  Public Property AttachmentFile1 As String

  Public Property AttachmentFile2 As String

  '''' <summary>
  '''' Varaible to get Type of Email
  '''' </summary>
  '''' <value>Value decides Email is "HTML, Text, Embedded with  Image/Button"</value>
  '''' <returns></returns>
  '''' <remarks></remarks>
  Public Property EmailType As Integer

  Public Property EmailUnsubscribeURL As String

  Public Property DisplayName As String

  '''' <summary>
  '''' 
  '''' </summary>
  '''' <value>From Email</value>
  '''' <returns></returns>
  '''' <remarks></remarks>
  Public Property Sender As String

  '''' <summary>
  '''' Varaible to get Email Message Body
  '''' </summary>
  '''' <value></value>
  '''' <returns></returns>
  '''' <remarks></remarks>
  Public Property Message As String
  ''' <summary>
  ''' Attachments are added only while demand equals "Yes". Any other value sends the mail without
  ''' them.
  ''' </summary>
  Public demand As String = "Yes"

  Public Property Subject As String
  Public Property objMailMessage As System.Net.Mail.MailMessage

  Public Property EmailAccount As Infrastructure.EmailAccount
  Public Property EmailAgent As Infrastructure.EmailAgent

  Private MessageText As String
  Private objLinkedResource As System.Net.Mail.LinkedResource

  'All coordinate value of Image hot spot 
  Public Property EmbeddeImage As EmbeddeImage

  '''' <summary>
  '''' HTML file we have to read to send the attachement with email.
  ''''  File name should give input this situation when we need to send email attachement
  '''' </summary>
  '''' <value>file name along with the path</value>
  '''' <returns></returns>
  '''' <remarks></remarks>
  Public Property HTMLRootFilePath As String

  '''' <summary>
  '''' Create an instance of '' Mail Message
  '''' </summary>
  '''' <remarks></remarks>
  Public Sub CreateEmailMessage()
    ' Each call makes a new message, so attachments and views added to an earlier one are not
    ' kept.
    objMailMessage = New System.Net.Mail.MailMessage()
    ' From email ID from Email config 
    objMailMessage.From = New System.Net.Mail.MailAddress(EmailAccount.EMailID, EmailAccount.DisplayName)

  End Sub

  '''' <summary>
  '''' Compose the email message body
  '''' </summary>
  '''' <remarks></remarks>
  Public Sub ComposeMessage()
    ' Any failure below, such as a missing template file or EmbeddeImage not being set, reaches
    ' the caller, so no mail goes out with uncomposed text.
    Try

      ' Type 3 result: the caller's text in its own html wrapper, followed by the whole file read
      ' from HTMLRootFilePath.
      If EmailType = Infrastructure.AlertType.HTMLEmail Then 'HTML 

        'Set the message delivered body required to loaded with HTML page  
        Dim myReader As StreamReader = New StreamReader(HTMLRootFilePath)

        Dim MessageText As String = myReader.ReadToEnd()
        Message = "<Html><body></br><p>" & Message & "</P></body></Html>"

        Message = Message & " </br>" & MessageText

        myReader.Dispose()
      ElseIf EmailType = Infrastructure.AlertType.Email Then ' Text mail formating

        Message = "<html><body><br> <p> " & Trim(Message) & System.Environment.NewLine & " </p></body></html>"

      ElseIf EmailType = Infrastructure.AlertType.EmbeddedEmail Then
        Dim MessageText As String
        ' With a blank image path every hotspot is fixed and has an empty link. Otherwise the
        ' first hotspot takes X1, Y1, X2, Y2 and URL from EmbeddeImage.
        If Me.EmbeddeImage.Path.Trim = String.Empty Then
          MessageText = "<html xmlns:v=""urn:schemas-microsoft-com:vml"" xmlns:o=""urn:schemas-microsoft-com:office:office"" xmlns:w=""urn:schemas-microsoft-com:office:word"" xmlns:st1=""urn:schemas-microsoft-com:office:smarttags"" xmlns=""http://www.w3.org/TR/REC-html40""><head><meta http-equiv=Content-Type content=""text/html; charset=us-ascii""><meta name=Generator content=""Microsoft Word 11 (filtered medium)""></head><body lang=EN-US link=blue vlink=purple> <br>  <Br> <p> " & Trim(Message) & " </p> <br><p style=""text-align:center"">" & "<img src='cid:msgimage' align=""middle""  width=" & Me.EmbeddeImage.Width & " height=" & Me.EmbeddeImage.Height & "" & " border=""0"" usemap=""#green"" /><map name=""green""><area shape=""rect"" coords=""170,845,225,900"" href=""""><area shape=""rect"" coords=""390,845,445,900"" href=""""><area shape=""rect"" coords=""595,845,650,900"" href=""""><area shape=""rect"" coords=""810,845,865,900"" href=""""></map> </p>  </body> </html>"
        Else
          ' The cid:msgimage reference must match the ContentId set in PrepareAlternativeView.
          MessageText = "<html xmlns:v=""urn:schemas-microsoft-com:vml"" xmlns:o=""urn:schemas-microsoft-com:office:office"" xmlns:w=""urn:schemas-microsoft-com:office:word"" xmlns:st1=""urn:schemas-microsoft-com:office:smarttags"" xmlns=""http://www.w3.org/TR/REC-html40""><head><meta http-equiv=Content-Type content=""text/html; charset=us-ascii""><meta name=Generator content=""Microsoft Word 11 (filtered medium)""></head><body lang=EN-US link=blue vlink=purple>  <p> " & Trim(Message) & " </p><br><p style=""text-align:center""><img src='cid:msgimage' align=""middle"" width=""" & Me.EmbeddeImage.Width.ToString & "px"" height=""" & Me.EmbeddeImage.Height.ToString & "px"" border=""0"" usemap=""#green"" /> <map name=""green""><area shape=""rect"" coords=""" & Me.EmbeddeImage.X1Coordinate.ToString & "," & Me.EmbeddeImage.Y1Coordinate.ToString & "," & Me.EmbeddeImage.X2Coordinate.ToString & "," & Me.EmbeddeImage.Y2Coordinate.ToString & """ href=""" & Me.EmbeddeImage.URL.Trim & """ > <area shape=""rect"" coords=""390,845,445,900"" href=""""><area shape=""rect"" coords=""595,845,650,900"" href=""""><area shape=""rect"" coords=""810,845,865,900"" href=""""></map> </p> </body> </html>"
        End If
        ' Message is replaced whole, so calling this again wraps the text that was already
        ' composed.
        Me.Message = MessageText
      End If

    Catch ex As Exception
      Throw
    End Try

  End Sub

  Public Sub AddReciverName()
    ' RecipientName must not be Nothing, because Trim on it throws here.
    Dim MsgBody As String = "<html><body><p> Dear " & RecipientName.Trim & ",<p /></body></html>"
    ' This overwrites MessageBody, dropping anything appended to it earlier.
    MessageBody = MsgBody & Me.Message

  End Sub

  '''' <summary>
  '''' Add unsubscription in the email body message
  '''' </summary>
  '''' <remarks></remarks>
  Public Sub AddUnsubscriber()

    ' Id and Name are URL-encoded and the href below is quoted, so a space or "&" keeps the link
    ' whole. For example, URL "u", Id "a@b" and Name "Ann Lee" give "u?Id=a%40b&Name=Ann%20Lee".
    EmailUnsubscribeURL = Infrastructure.EmailAccount.UnsubscribeEmailURL & "?Id=" & Uri.EscapeDataString(RecipientEmailID) & "&Name=" & Uri.EscapeDataString(Trim(RecipientName))

    Dim str As String = "<html><body ><br> <p> " & System.Environment.NewLine & " </p><br><p />" & "Please click <a href=""" & EmailUnsubscribeURL & """>here</a> to Unsubscribe.<p /></body></html>"
    ' This appends a second html document after the body. It must run after AddReciverName, which
    ' would otherwise overwrite it.
    MessageBody = MessageBody & str
  End Sub
  '''' <summary>
  '''' Prepair Alternative and normal view of the email
  '''' </summary>
  '''' <remarks></remarks>
  Public Sub PrepareAlternativeView()

    ' Blank or Nothing paths and missing files are skipped without error. A file that exists but
    ' cannot be read throws from the Attachment constructor.
    If Not Convert.ToString(Trim(AttachmentFile1)) = "" And (demand = "Yes") Then

      Dim filepicture1 As String = Trim(AttachmentFile1)

      If File.Exists(AttachmentFile1) Then

        objMailMessage.Attachments.Add(New System.Net.Mail.Attachment(Trim(filepicture1)))
      End If

    End If


    If Not Convert.ToString(Trim(AttachmentFile2)) = "" And (demand = "Yes") Then
      Dim filepicture2 As String = Trim(AttachmentFile2)
      If File.Exists(AttachmentFile2) Then
        objMailMessage.Attachments.Add(New System.Net.Mail.Attachment(Trim(filepicture2)))
      End If

    End If

    ' Only types 2, 3 and 4 set a body or views. Any other type, including 5, sends no body text.
    Select Case EmailType

      Case Infrastructure.AlertType.Email

        objMailMessage.IsBodyHtml = True

        Dim htmlView As System.Net.Mail.AlternateView
        Dim plainTextView As System.Net.Mail.AlternateView

        plainTextView = System.Net.Mail.AlternateView.CreateAlternateViewFromString( _
                        MessageBody _
                         , System.Text.Encoding.UTF8 _
                        , "text/plain")

        htmlView = System.Net.Mail.AlternateView.CreateAlternateViewFromString( _
                  MessageBody _
                  , System.Text.Encoding.UTF8 _
                  , "text/html")

        plainTextView.TransferEncoding = System.Net.Mime.TransferEncoding.SevenBit
        htmlView.TransferEncoding = System.Net.Mime.TransferEncoding.SevenBit

        ' Order matters here: mail clients show the last alternative they support, so the HTML
        ' view goes after the plain one.
        objMailMessage.AlternateViews.Add(plainTextView)
        objMailMessage.AlternateViews.Add(htmlView)

      Case Infrastructure.AlertType.HTMLEmail 'HTML 
        objMailMessage.Body = MessageBody
        objMailMessage.IsBodyHtml = True

      Case Infrastructure.AlertType.EmbeddedEmail
        ' This method has no Try, so a missing image file throws to the caller. The ContentId must
        ' stay "msgimage" to match the img src.
        objLinkedResource = New System.Net.Mail.LinkedResource(Me.EmbeddeImage.Path, "image/jpeg")
        objLinkedResource.ContentId = "msgimage"

        Dim plainTextView As System.Net.Mail.AlternateView
        plainTextView = System.Net.Mail.AlternateView.CreateAlternateViewFromString( _
        MessageBody _
         , Nothing _
        , "text/plain")

        'Create the HTML view with embedded image

        Dim htmlView As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString(MessageBody, Nothing, "text/html")
        ' The image goes with the HTML view as the resource its cid:msgimage names.
        htmlView.LinkedResources.Add(objLinkedResource)
        objMailMessage.AlternateViews.Add(plainTextView)
        objMailMessage.AlternateViews.Add(htmlView)

      Case Infrastructure.AlertType.AppPopup
    End Select

  End Sub
  '''' <summary>
  '''' Replace the Enter key with <br>
  '''' </summary>
  '''' <remarks></remarks>
  Public Sub AddNewLineCharacter()
    ' Only CR LF pairs become breaks, and a lone CR or LF stays as it is. Run this before
    ' AddReciverName so the change reaches MessageBody.
    Message = Message.Replace(vbCrLf, "<br/>")
  End Sub


  '''' <summary>
  '''' Finally Submit the email alert
  '''' </summary>
  '''' <returns></returns>
  '''' <remarks></remarks>
  Public Function InvokeEmailAlert() As Boolean
    ' Only NullReferenceException is caught, for example when EmailAgent is not set, and the
    ' function then returns False. Other exceptions reach the caller.
    Try
      InvokeEmailAlert = EmailAgent.EmailRequest(objMailMessage)

    Catch ex As NullReferenceException

    End Try
  End Function

End Class
