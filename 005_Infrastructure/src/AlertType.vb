''' <summary>
''' Numbers each alert delivery channel, from SMS at 1 up to WebCommunication at 6.
''' </summary>
Public Enum AlertType
    SMS = 1
    Email = 2
    HTMLEmail = 3
    EmbeddedEmail = 4
    AppPopup = 5
    WebCommunication = 6

End Enum
