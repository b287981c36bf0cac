' An EmailAcountDL and one EmailAccount are supplied through the constructor. Registering and
' reading details act on that stored account, while the listing calls only forward their
' arguments. GetEmailAccountDetail looks the account up by the stored EmailAccountID, so that
' value must be set before the call.
#Region " Imports "

Imports Infrastructure
Imports DataAccessLayer

#End Region

Public Class EmailAccountService
#Region " Variable Declaration "

    ''' <summary>
    ''' The initialiser creates a data-layer object here, but the constructor always replaces it
    ''' with the one it is passed.
    ''' </summary>
    Private EmailAccountDL As New EmailAcountDL
    Private EmailAccount As EmailAccount

#End Region

#Region " Constructor "


    Public Sub New(ByVal objEmailAccountDL As EmailAcountDL, _
              ByVal objEmailAccount As EmailAccount)
        EmailAccountDL = objEmailAccountDL
        EmailAccount = objEmailAccount
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The stored account is saved together with UpdateFor and GUID exactly as given, and the data
    ''' layer's integer result is returned.
    ''' </summary>
    Public Function RegisterEmailAccount(ByVal UpdateFor As String, _
                                          ByVal GUID As Integer) As Integer


        Return EmailAccountDL.InsertUpdateEmailAccount(EmailAccount, UpdateFor, GUID)


    End Function

    Public Function GetAllEmailAccounts(ByVal LoginID As String, _
                                        ByVal GUID As Integer) As List(Of Object)


        Return EmailAccountDL.GetAllEmailAccount(LoginID, GUID)


    End Function

    Public Function GetEmailAccountDetail() As EmailAccount


        Return EmailAccountDL.GetEmailAccountDetail(EmailAccount.EmailAccountID)


    End Function

    Public Function GetAllLoginIds() As DataTable

        Return EmailAccountDL.GetAllLoginIDs()

    End Function

#End Region


End Class
