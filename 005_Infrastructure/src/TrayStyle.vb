''' <summary>
''' Tray targeting mode: ToAll at 0, the enum default, or ToSelected at 1.
''' </summary>
Public Enum TrayStyle
    ToAll = 0
    ToSelected = 1
End Enum
