''' <summary>
''' Provides login and session lookups through stored procedures called via the shared SqlHelper
''' field. These cover credential checks, right checks for a form, employee and login id lookups,
''' the master menu, and recording and checking a user's agreement. Most methods return the first
''' table. Authenticate returns the whole DataSet, and CheckUserRights reduces its result to a
''' Boolean. InsertUserAgreement returns the write's result as Integer.
''' </summary>
Public Class LoginDL

    ''' <summary>
    ''' A single helper instance is shared by every call made through this LoginDL object.
    ''' </summary>
    Private objSqlHelper As SqlHelper = New SqlHelper

    ''' <summary>
    ''' Get's Username(login) based on entered Name and Password of user
    ''' </summary>
    Public Function Authenticate(ByVal strUserName As String, ByVal strPassword As String) As DataSet
        Dim objDs As DataSet
        Dim objDictionary As Dictionary(Of String, Object)
        objDictionary = New Dictionary(Of String, Object)

        objDictionary.Add("@UserName", strUserName)
        objDictionary.Add("@Password", strPassword)

        ' The full DataSet is returned, so reading the result, such as whether any row matched, is
        ' left to the caller.
        objDs = objSqlHelper.GetMultipleResultSets("Sp_Web_GetLoginDetails", objDictionary)
        Return objDs
    End Function

    ''' <summary>
    ''' Check user rights of logged in user against MASTER/TRANS form
    ''' </summary>
    Public Function CheckUserRights(intRightType As Integer, intRightID As Integer, strUserName As String) As Boolean
        Dim blnHasRights As Boolean = False
        Const strProc As String = "SP_Web_CheckUserRights"
        Dim objds As DataSet
        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@rightId", intRightID)
        ' The user name is trimmed before sending, so " admin " goes out as "admin". A Nothing
        ' user name throws here before any procedure call.
        Params.Add("@PCUSer_Id", strUserName.Trim)
        Params.Add("@rightType", intRightType)
        ' @right is always sent as 1, so callers cannot ask for any other right value.
        Params.Add("@right", 1)

        objds = objSqlHelper.GetMultipleResultSets(strProc, Params)
        ' Rights are granted only when a DataSet comes back and its first table has at least one
        ' row. For example, one row gives True, while zero rows or a Nothing result gives False.
        If Not objds Is Nothing Then
            If objds.Tables(0).Rows.Count > 0 Then
                blnHasRights = True
            End If
        End If
        Return blnHasRights
    End Function

    Public Function GetEmployeeId(ByVal Login_Id As String, ByVal intGUID As Integer) As DataTable
        Dim objDT As DataSet
        Const strProc As String = "SP_Web_GetEmployeeID"

        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@Login_Id", Login_Id)
        Params.Add("@GUID", intGUID)

        ' Only the first result set is returned to the caller.
        objDT = objSqlHelper.GetMultipleResultSets(strProc, Params)
        Return objDT.Tables(0)
    End Function

    ''' <summary>
    ''' On the basis of entered LoginName(Username) fetches LoginId[PCUser_ID]
    ''' </summary>
    Public Function GetLoginIDFromLoginName(strLoginName As String) As DataTable
        Dim objds As DataSet
        Dim Params As Dictionary(Of String, Object)
        Const SP As String = "SP_Web_GetLoginIDFromLoginName"
        Params = New Dictionary(Of String, Object)
        Params.Add("@LoginName", strLoginName)
        objds = objSqlHelper.GetMultipleResultSets(SP, Params)

        Return objds.Tables(0)
    End Function

    ''' <summary>
    ''' Get Menu List For Site Master Page.
    ''' </summary>
    Public Function GetMasterMenuList() As DataTable
        Dim objds As DataSet
        Const SP As String = "SP_Web_GetMasterMenuList"
        ' This uses the overload that takes only the procedure name, so no parameters are sent.
        objds = objSqlHelper.GetMultipleResultSets(SP)
        Return objds.Tables(0)
    End Function


    ''' <summary>
    ''' Checks whether the user has accepted the terms and conditions.
    ''' </summary>
    Public Function CheckIsAgreementDone(strLoginName As String) As DataTable
        Dim objds As DataSet
        Dim Params As Dictionary(Of String, Object)
        Const SP As String = "SP_Web_CheckIsAgreementDone"
        Params = New Dictionary(Of String, Object)
        Params.Add("@LoginName", strLoginName)
        ' The procedure gets only the login name; its first table is handed back for the caller to
        ' test.
        objds = objSqlHelper.GetMultipleResultSets(SP, Params)

        Return objds.Tables(0)
    End Function

    Public Function InsertUserAgreement(AgreementDone As Boolean, AgreementDate As Date, IPAdress As String, UserName As String) As Integer
        Dim rowaffected As Integer
        Const SP As String = "SP_Web_AgreementInsert"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@AgreementDone", AgreementDone)
        params.Add("@AgreementDate", AgreementDate)
        params.Add("@IPAdress", IPAdress)
        params.Add("@UserName", UserName)
        ' All four values are sent as given, with no default date or address. The helper's result
        ' is converted to Integer.
        rowaffected = objSqlHelper.ExecuteStoredProcedure(SP, params)
        Return rowaffected
    End Function


End Class
