''' <summary>
''' Holds the input for one alert: sender, recipient address and name, body, subject, two
''' attachments and the account to send from.
''' </summary>
Public Class EmailAlertFactory

  Public Property IsNewAlert As Boolean
  Private EmailAlert As EmailAlert

  Public Property From_email As String


  Public Property EmailAccount As Infrastructure.EmailAccount

  '''' <summary>
  '''' Email to be send
  '''' </summary>
  '''' <value></value>
  '''' <returns></returns>
  '''' <remarks></remarks>
  Public Property email_msg As String

  Public Property To_email As String

  Public Property Name As String

  Public Property Attach1 As String

  Public Property Attach2 As String
  Public Property emailsubject As String

#Region "Email alert   preocessing "

  '''' <summary>
  '''' Get Available EmailAlert from the pool. If Not available then it instantiated it.
  '''' </summary>
  '''' <returns></returns>
  '''' <remarks></remarks>
  Private Function GetEmailAlertFromPool() As EmailAlert

  End Function

#End Region


End Class
