''' <summary>
''' Declares email account saving, lookup by login, account or tray id, and a DataTable of login
''' ids.
''' </summary>
Public Interface IEmailAccount
    Function InsertUpdateEmailAccount(ByVal EmailAccount As Infrastructure.EmailAccount, ByVal UpdateFor As String) As Integer
    Function GetAllEmailAccount(ByVal LoginID As String) As List(Of Object)
    Function GetEmailAccountDetail(EmailAccountID As Integer) As Infrastructure.EmailAccount
    Function GetEmailAccountID(ByVal TrayID As Integer) As Integer
    Function GetAllLoginIDs() As DataTable
End Interface
