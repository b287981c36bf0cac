''' <summary>
''' Holds an embedded image's path, display size (400 by 600 unless set) and one clickable rectangle
''' with its link, which EmailAlert writes into the mail's img tag and image map.
''' </summary>
Public Class EmbeddeImage

  Public Property EmbeddeImageID As Integer

  Public Property Path As String
  Public Property Height As Integer
  Public Property Width As Integer
  Public Property URL As String

  Public Property X1Coordinate As Integer
  Public Property X2Coordinate As Integer
  Public Property Y1Coordinate As Integer
  Public Property Y2Coordinate As Integer
  Public Property Type() As String
  Public Property TrayID As Integer


    Public Sub New()
    Me.Width = 400
    Me.Height = 600
  End Sub

End Class
