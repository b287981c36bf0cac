''' <summary>
''' Holds one login's id, name and category, as GetLoginDetails fills them.
''' </summary>
Public Class clsLogin

#Region "Declaration"
    Public Property LoginID As String
    Public Property CategoryID As Integer
    Public Property LoginName As String

#End Region

End Class
