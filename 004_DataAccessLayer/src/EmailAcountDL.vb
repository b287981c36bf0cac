' Maps email-account rows from stored procedures to EmailAccount objects and back. Unlike the
' other data classes, each method creates its own SQLHelper, so calls share no state. The
' single-account reader converts each column through its trimmed string form, while the list
' reader assigns raw column values. InsertUpdateEmailAccount sends every property plus a mode
' string and reads the resulting ID from an output parameter.
Imports Infrastructure

Public Class EmailAcountDL

    ''' <summary>
    ''' Get details of one EmailAccount
    ''' </summary>
    ''' <returns>EmailAccount</returns>
    Public Function GetEmailAccountDetail(ByVal EmailAccountID As Integer) As EmailAccount
        Dim dtEmailAccount As DataTable
        Dim objSQLHelper As New Infrastructure.SQLHelper
        Dim strProcedureName As String
        Dim arrParameters As Dictionary(Of String, Object)
        Dim objEmailAccount As EmailAccount
        strProcedureName = "SP_Web_GetEmailAccountDetails"

        arrParameters = New Dictionary(Of String, Object)
        objEmailAccount = New EmailAccount()
        arrParameters.Add("@EmailAccountID", EmailAccountID)
        ' Only Rows(0) is read, so an ID with no row throws here rather than returning an empty
        ' object. Tables(0) likewise throws if no result set comes back.
        dtEmailAccount = objSQLHelper.GetMultipleResultSets(strProcedureName, arrParameters, Nothing).Tables(0)
        ' Each column goes through ToString().Trim(), so a DBNull becomes an empty string and
        ' padding is removed. The ID and AccessTo are then parsed as integers, which fails on an
        ' empty string.
        objEmailAccount.EmailAccountID = Convert.ToInt32(dtEmailAccount.Rows(0).Item("EmailAccountID").ToString().Trim())
        objEmailAccount.EMailID = dtEmailAccount.Rows(0).Item("EMailID").ToString().Trim()
        objEmailAccount.EmailPassword = dtEmailAccount.Rows(0).Item("EmailPassword").ToString().Trim()
        objEmailAccount.DisplayName = dtEmailAccount.Rows(0).Item("DisplayName").ToString().Trim()
        objEmailAccount.MyMailServer = dtEmailAccount.Rows(0).Item("MyMailServer").ToString().Trim()
        objEmailAccount.MyMailServerPort = dtEmailAccount.Rows(0).Item("MyMailServerPort").ToString().Trim()
        objEmailAccount.SSLEnable = dtEmailAccount.Rows(0).Item("SSLEnable").ToString().Trim()
        objEmailAccount.DefaultCredinatial = dtEmailAccount.Rows(0).Item("DefaultCredinatial").ToString().Trim()
        objEmailAccount.SMTPDeliveryMethod = dtEmailAccount.Rows(0).Item("SMTPDeliveryMethod").ToString().Trim()
        objEmailAccount.LoginId = dtEmailAccount.Rows(0).Item("LoginId").ToString().Trim()
        objEmailAccount.AccessTo = CInt(dtEmailAccount.Rows(0).Item("AccessTo").ToString().Trim())
        Return objEmailAccount
    End Function
    ''' <summary>
    ''' Get list of EmailAccount
    ''' </summary>
    ''' <returns>List</returns>
    Public Function GetAllEmailAccount(ByVal LoginID As String, ByVal GUID As Integer) As List(Of Object)
        Dim objDs As New DataSet
        Dim objListEmailAccount As List(Of Object) = New List(Of Object)
        Dim strProcedureName As String = "SP_Web_GetEmailAccounts"
        Dim objSQLHelper As New Infrastructure.SQLHelper
        ' This first instance is replaced on every pass of the loop before it is used.
        Dim objEmailAccount As New EmailAccount()
        Dim arrParameters As New Dictionary(Of String, Object)

        arrParameters.Add("@LoginID", LoginID)
        arrParameters.Add("@GUID", GUID)
        objDs = objSQLHelper.GetMultipleResultSets(strProcedureName, arrParameters, Nothing)

        If objDs.Tables.Count > 0 Then
            For Each row As DataRow In objDs.Tables(0).Rows
                ' A fresh EmailAccount is needed for each row because the list holds references,
                ' and reusing one instance would leave every entry showing the last row.
                objEmailAccount = New EmailAccount()
                ' Values are assigned straight from the row, without the trimming done in
                ' GetEmailAccountDetail, and only AccessToName is trimmed. Subject and
                ' AccessToName are read here, although the detail method leaves them out.
                objEmailAccount.EmailAccountID = row("EmailAccountID")
                objEmailAccount.EMailID = row("EMailID")
                objEmailAccount.EmailPassword = row("EmailPassword")
                objEmailAccount.DisplayName = row("DisplayName")
                objEmailAccount.Subject = row("Subject")
                objEmailAccount.MyMailServer = row("MyMailServer")
                objEmailAccount.MyMailServerPort = row("MyMailServerPort")
                objEmailAccount.SSLEnable = row("SSLEnable")
                objEmailAccount.DefaultCredinatial = row("DefaultCredinatial")
                objEmailAccount.SMTPDeliveryMethod = row("SMTPDeliveryMethod")
                objEmailAccount.LoginId = row("LoginId")
                objEmailAccount.AccessTo = row("AccessTo")
                objEmailAccount.AccessToName = row("AccessToName").ToString().Trim()
                objListEmailAccount.Add(objEmailAccount)
            Next
        End If

        Return objListEmailAccount
    End Function
    Public Function GetEmailAccountID(ByVal TrayID As Integer) As Integer
        Dim objSQLHelper As New Infrastructure.SQLHelper
        Dim strProcedureName As String = "SP_Web_GetEmailAccountID"
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@TrayID", TrayID)
        ' The single result is converted implicitly to the Integer return type.
        Return objSQLHelper.GetSingleResult(strProcedureName, arrParameters, Nothing)
    End Function

    ''' <summary>
    ''' Insert email and their properties if already not exists
    ''' update email with their properties
    ''' </summary>
    ''' <returns>intStatus</returns>
    Public Function InsertUpdateEmailAccount(ByVal EmailAccount As EmailAccount, ByVal UpdateFor As String, ByVal GUID As Integer) As Integer
        Dim objSQLHelper As New Infrastructure.SQLHelper
        Dim strProcedureName As String = "SP_Web_EmailAccountMasterInsertUpdate"
        Dim arrParameters As New Dictionary(Of String, Object)
        Dim listOutParameters As New List(Of String)
        arrParameters.Add("@EmailAccountID", EmailAccount.EmailAccountID)
        arrParameters.Add("@EMailID", EmailAccount.EMailID)
        arrParameters.Add("@EmailPassword", EmailAccount.EmailPassword)
        arrParameters.Add("@DisplayName", EmailAccount.DisplayName)
        arrParameters.Add("@Subject", EmailAccount.Subject)
        arrParameters.Add("@MyMailServer", EmailAccount.MyMailServer)
        arrParameters.Add("@MyMailServerPort", EmailAccount.MyMailServerPort)
        arrParameters.Add("@SSLEnable", EmailAccount.SSLEnable)
        arrParameters.Add("@DefaultCredinatial", EmailAccount.DefaultCredinatial)
        arrParameters.Add("@SMTPDeliveryMethod", EmailAccount.SMTPDeliveryMethod)
        ' No pickup directory is ever sent, because this value is always an empty string.
        arrParameters.Add("@PickupDirectoryLocation", String.Empty)
        arrParameters.Add("@LoginId", EmailAccount.LoginId)
        arrParameters.Add("@AccessTo", EmailAccount.AccessTo)
        arrParameters.Add("@UpdateFor", UpdateFor)
        ' @Id is seeded with 0 and listed as an output parameter. The result is read back from the
        ' dictionary after the call, so if nothing is written the method returns 0.
        arrParameters.Add("@Id", 0)
        arrParameters.Add("@GUID", GUID)

        listOutParameters.Add("@Id")
        objSQLHelper.ExecuteStoredProcedure(strProcedureName, arrParameters, listOutParameters)
        ' Going through ToString lets Convert.ToInt32 accept whatever boxed numeric type is stored
        ' under @Id.
        Return Convert.ToInt32(arrParameters("@Id").ToString())
    End Function
    ''' <summary>
    ''' Get all Login Id
    ''' </summary>
    Public Function GetAllLoginIDs() As DataTable
        Dim objSQLHelper As New Infrastructure.SQLHelper
        Dim strProcedureName As String = "SP_Web_GetLoginIDs"
        Dim arrParameters As New Dictionary(Of String, Object)
        Return objSQLHelper.GetSingleTableResultSet(strProcedureName, arrParameters, Nothing)

    End Function
End Class
