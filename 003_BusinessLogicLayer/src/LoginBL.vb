' Gives access to LoginDL for authentication, employee lookup, the master menu list and user
' agreement records. One constructor first points SqlHelper at a given connection string. Both
' constructors then create the LoginDL that every method uses.
Imports DataAccessLayer
Public Class LoginBL
    Dim objLoginDL As LoginDL
    Public Sub New()
        objLoginDL = New LoginDL()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        ' Assigned through the type name, so this is shared state rather than per instance. It is
        ' set before LoginDL is constructed.
        SqlHelper.strConnectionString = strConnectionString
        objLoginDL = New LoginDL()
    End Sub
    Public Function Authenticate(ByVal strUserName As String, ByVal strPassword As String) As DataSet
        Return objLoginDL.Authenticate(strUserName, strPassword)

    End Function

    Public Function GetEmployeeId(ByVal Empname As String, ByVal intGUID As Integer) As Integer
        Dim datatableemp As DataTable = objLoginDL.GetEmployeeId(Empname, intGUID)
        ' Returns the first row's Employee_Id, or 0 when there are no rows. The table must not be
        ' Nothing, because Rows is read directly.
        If datatableemp.Rows.Count > 0 Then
            Return datatableemp.Rows(0)("Employee_Id")
        End If
        Return 0
    End Function
    Public Function GetEmployeeIdAndTreeId(ByVal Login_Id As String, ByVal intGUID As Integer) As DataTable
        ' Runs the same data-layer query as GetEmployeeId but returns the whole table instead of
        ' one id.
        Return objLoginDL.GetEmployeeId(Login_Id, intGUID)
    End Function
    Public Function GetMasterMenuList() As DataTable
        Return objLoginDL.GetMasterMenuList()
    End Function

    Public Function CheckIsAgreementDone(ByVal strLoginName As String) As DataTable
        Return objLoginDL.CheckIsAgreementDone(strLoginName)
    End Function
    Public Function InsertUserAgreement(ByVal AgreementDone As Boolean, ByVal AgreementDate As Date, ByVal IPAdress As String, ByVal UserName As String) As Integer

        Return objLoginDL.InsertUserAgreement(AgreementDone, AgreementDate, IPAdress, UserName)

    End Function




End Class
