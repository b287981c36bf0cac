' Wraps broker and broker-category stored procedures. Each public method creates its own SqlHelper
' and a name-to-value parameter dictionary, then either fetches a DataSet of result sets or
' executes a procedure and returns an integer. No state is kept between calls, so the methods can
' be called in any order. Most methods forward the caller's integer GUID as @GUID, but the two
' delete methods send only an id. The insert/update method reads the broker id back through an
' output parameter, and the count method unwraps a single scalar from the first result table.
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System
Imports System.Data

Public Class BrokerDL
    '' used in master page
    Public Function GetMastersForBroker(ByVal BrokerCategoryid As Integer, ByVal intGUID As Integer) As DataSet
        ' Both ids are sent unchanged, and the whole DataSet comes back, so callers choose the
        ' tables they need by index.
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        Dicparam.Add("@Broker_Category_id", BrokerCategoryid)
        Dicparam.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_web_GetMastersForBroker", Dicparam)
    End Function

    '' used in master page 
    Public Function GetBrokersList(ByVal BrokerCategoryid As Integer, ByVal parentId As Integer, ByVal intGUID As Integer) As DataSet
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        ' Same category and GUID parameters as GetMastersForBroker, plus @Parent_id; every result
        ' set is passed through untouched.
        Dicparam.Add("@Broker_Category_id", BrokerCategoryid)
        Dicparam.Add("@Parent_id", parentId)
        Dicparam.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_web_GetBrokersList", Dicparam)
    End Function

    '' used in master page 
    Public Function GetBrokerCategoryList(ByVal intGUID As Integer) As DataSet
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        Dicparam.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_web_GetBrokerCategoryList", Dicparam)
    End Function

    Public Function GetBrokerDetails(ByVal Broker_Id As Integer, ByVal intGUID As Integer) As DataSet
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        Dicparam.Add("@Broker_id", Broker_Id)
        Dicparam.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetBrokerDetails", Dicparam)
    End Function

    Public Function BrokerInsertUpdate(ByVal arrlist As ArrayList) As Integer
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        ' Parameters are mapped by position: index 0 is @Id and index 28 is @GUID. The list must
        ' hold at least 29 items in exactly this order. A shorter list makes Item throw
        ' ArgumentOutOfRangeException, and any extra items are ignored.
        Dicparam.Add("@Id", arrlist.Item(0))
        Dicparam.Add("@Broker_Name", arrlist.Item(1))
        Dicparam.Add("@Ph", arrlist.Item(2))
        Dicparam.Add("@Address", arrlist.Item(3))
        Dicparam.Add("@Fax", arrlist.Item(4))
        Dicparam.Add("@email", arrlist.Item(5))
        Dicparam.Add("@Agency", arrlist.Item(6))
        Dicparam.Add("@Location_Id", arrlist.Item(7))
        Dicparam.Add("@Parent_Id", arrlist.Item(8))
        Dicparam.Add("@SMEmployee_Id", arrlist.Item(9))
        Dicparam.Add("@Bdate", arrlist.Item(10))
        Dicparam.Add("@SOEnquiry_Id", arrlist.Item(11))
        Dicparam.Add("@Source_id", arrlist.Item(12))
        Dicparam.Add("@Code", arrlist.Item(13))
        Dicparam.Add("@Broker_Category_id", arrlist.Item(14))
        Dicparam.Add("@Broker_Level_id", arrlist.Item(15))
        Dicparam.Add("@Parent_is_Category", arrlist.Item(16))
        Dicparam.Add("@FatherName", arrlist.Item(17))
        Dicparam.Add("@SpouseName", arrlist.Item(18))
        Dicparam.Add("@DOB", arrlist.Item(19))
        Dicparam.Add("@MaritalStatus", arrlist.Item(20))
        Dicparam.Add("@Photo", arrlist.Item(21))
        Dicparam.Add("@PAN", arrlist.Item(22))
        Dicparam.Add("@Gender", arrlist.Item(23))
        Dicparam.Add("@SelfEmp_Id", arrlist.Item(24))
        Dicparam.Add("@City_Id", arrlist.Item(25))
        Dicparam.Add("@ST_Applicable", arrlist.Item(26))
        Dicparam.Add("@CST_No", arrlist.Item(27))
        Dicparam.Add("@GUID", arrlist.Item(28))
        ' @Id goes in from arrlist.Item(0) and is also the only name listed as an output
        ' parameter.
        Dim lstOutParams As New List(Of String)
        lstOutParams.Add("@Id")

        objSqlHelper.ExecuteStoredProcedure("SP_Broker_InsertUpdate", Dicparam, lstOutParams)
        ' The result is read from the same dictionary entry after execution, so it is whatever the
        ' helper leaves in @Id. If nothing is written back, it is still the input from index 0.
        ' CType throws if the value is DBNull or not convertible to Integer.
        Return CType(Dicparam("@Id"), Integer)
    End Function

    Public Function BrokerDelete(ByVal brokerId As Integer) As Integer
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        Dicparam.Add("@Id", brokerId)
        ' Unlike most methods here, no @GUID is sent, and the helper's integer result is returned
        ' unchanged.
        Return objSqlHelper.ExecuteStoredProcedure("SP_Broker_Delete", Dicparam, Nothing)
    End Function

    Public Function CheckBrokerUsed(ByVal brokerId As Integer, ByVal intGUID As Integer) As DataSet
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        Dicparam.Add("@Broker_Id", brokerId)
        Dicparam.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_CheckBrokerUsed", Dicparam)
       
    End Function

    '' Funtion for broker category

    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Dim objSqlhelper As New SqlHelper
        Dim dicSearch As New Dictionary(Of String, Object)
        ' Page index and page size are forwarded unchanged, so any bounds on them are left to the
        ' procedure.
        dicSearch.Add("@PageIndex", intPageIndex)
        dicSearch.Add("@PageSize", intPageSize)
        dicSearch.Add("@GUID", intGUID)
        Dim ds As DataSet
        ds = objSqlhelper.GetMultipleResultSets("SP_Web_GetBrokerCategory", dicSearch)
        Return ds
    End Function

    Public Function BrokerCategoryInsertUpdate(ByVal arrlist As ArrayList) As Integer
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        ' Items 0 to 3 become id, name, parent id and GUID, so the list needs at least four
        ' entries in that order. Unlike BrokerInsertUpdate, no output parameter is read back.
        Dicparam.Add("@Broker_Category_Id", arrlist.Item(0))
        Dicparam.Add("@Broker_Category", arrlist.Item(1))
        Dicparam.Add("@Parent_ID", arrlist.Item(2))
        Dicparam.Add("@GUID", arrlist.Item(3))
        Return objSqlHelper.ExecuteStoredProcedure("SP_BrokerCategory_InsertUpdate", Dicparam, Nothing)
    End Function

    Public Function BrokerCategoryDelete(ByVal brokerCategoryId As Integer) As Integer
        Dim objSqlHelper As New SqlHelper
        Dim Dicparam As New Dictionary(Of String, Object)
        ' Only the id is sent, under @Id, with no GUID.
        Dicparam.Add("@Id", brokerCategoryId)
        Return objSqlHelper.ExecuteStoredProcedure("SP_BrokerCategory_Delete", Dicparam, Nothing)
    End Function

    Public Function CheckBrokerDetails(ByVal brokerId As Integer, ByVal brokerName As String, ByVal brokerCategoryId As Integer, ByVal code As String, ByVal intGUID As Integer) As DataSet
        Dim objSqlhelper As New SqlHelper
        Dim dicSearch As New Dictionary(Of String, Object)
        ' All five values go in one call and the raw DataSet is returned; this method does no
        ' checking of its own.
        dicSearch.Add("@Broker_Id", brokerId)
        dicSearch.Add("@Broker_Name", brokerName)
        dicSearch.Add("@Broker_Category_Id", brokerCategoryId)
        dicSearch.Add("@Code", code)
        dicSearch.Add("@GUID", intGUID)
        Dim ds As DataSet
        ds = objSqlhelper.GetMultipleResultSets("Sp_web_CheckBrokerDetails", dicSearch)
        Return ds
    End Function

    Public Function Get_Broker_Category_Count(ByVal Broker_Category As String, ByVal Broker_Category_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim objSqlhelper As New SqlHelper
        Dim dicSearch As New Dictionary(Of String, Object)
        dicSearch.Add("@Broker_Category", Broker_Category)
        dicSearch.Add("@Broker_Category_Id", Broker_Category_Id)
        dicSearch.Add("@GUID", intGUID)
        Dim ds As DataSet
        ds = objSqlhelper.GetMultipleResultSets("SP_Web_Broker_Category_Count", dicSearch)
        ' Returns the first column of the first row of the first table, implicitly converted to
        ' Integer. An empty result throws on Rows(0), and a DBNull or non-numeric value throws on
        ' conversion.
        Return ds.Tables(0).Rows(0).Item(0)

    End Function

End Class
