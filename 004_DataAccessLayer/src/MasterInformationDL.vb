' Gives data access to a set of small lookup tables (enquiry types, customer types, cities,
' budgets, floors, nationalities and others), each handled by its own stored procedures through a
' shared SqlHelper. GetAllRecord and CheckBeforeDelete take a type name string and map it to a
' paged read procedure or a usage check procedure for that table. UpdateData takes a DataSet of
' edited tables, turns each one into an XML document with CreateXML or CreateXMLExtraCol, and
' sends that XML to one InsertUpdateDelete procedure per table. The remaining methods wrap
' single-row insert, update or delete procedures and pass their arguments straight through as
' named parameters.
Imports Infrastructure
Imports System.Data.SqlClient
Imports System.Data
Imports System.Xml

Public Class MasterInformationDL

    ''' <summary>
    ''' One helper per MasterInformationDL instance, used by every method below; no other state is
    ''' kept, so calls may come in any order.
    ''' </summary>
    Dim objSqlHelper As New SqlHelper
#Region "Unused"
    Public Function InsertUpdateActionTaken(ByVal intId As Integer, ByVal strActionTaken As String, ByVal intGUID As Integer)
        Dim sProcedureName As String
        sProcedureName = "Sp_ActionTaken_InsertUpdate"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Actiontaken_id", intId)
        objParams.Add("@Action_taken", strActionTaken)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertUpdateBudget(ByVal intId As Integer, ByVal strBudget As String, ByVal intGUID As Integer)
        Dim sProcedureName As String
        sProcedureName = "Sp_Budget_InsertUpdate"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Id", intId)
        objParams.Add("@Name", strBudget)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertUpdateCity(ByVal intId As Integer, ByVal strCity As String, ByVal intGUID As Integer)
        Dim sProcedureName As String
        ' The square brackets are T-SQL identifier delimiters and are sent as part of the
        ' procedure name text.
        sProcedureName = "[SP_Web_City_InsertUpdate]"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@city_id", intId)
        objParams.Add("@city", strCity)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertUpdateCustomerType(ByVal intId As Integer, ByVal strCustomerType As String, ByVal intGUID As Integer)
        Dim sProcedureName As String
        sProcedureName = "Sp_CustomerType_InsertUpdate"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@CustType_Id", intId)
        objParams.Add("@CustomerType", strCustomerType)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertEnquiryType(ByVal strEnquiryType As String, ByVal intGUID As Integer)
        Dim sProcedureName As String
        sProcedureName = "Sp_EnquiryType_Insert"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Enquirytype", strEnquiryType)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function UpdateEnquiryType(ByVal intId As Integer, ByVal strEnquiryType As String, ByVal intGUID As Integer)
        Dim sProcedureName As String
        sProcedureName = "Sp_Enquirytype_Update"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Enquirytype_id", intId)
        objParams.Add("@Enquirytype", strEnquiryType)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)

    End Function
    Public Function InsertUpdateFirstQuestion(ByVal intId As Integer, ByVal strFirstQuestion As String)
        Dim sProcedureName As String
        sProcedureName = "Sp_FirstQuestion_InsertUpdate"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@FirstQuestion_Id", intId)
        objParams.Add("@FirstQuestion", strFirstQuestion)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertUpdateFloor(ByVal intId As Integer, ByVal strFloor As String)
        Dim sProcedureName As String
        sProcedureName = "Sp_Floor_InsertUpdate"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Id", intId)
        objParams.Add("@Name", strFloor)

        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function DeleteFloor(ByVal intId As Integer)
        Dim sProcedureName As String
        sProcedureName = "SP_Floor_Delete"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@FID", intId)

        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertUpdateNationality(ByVal intId As Integer, ByVal strNation As String, ByVal IntGUID As Integer)
        Dim sProcedureName As String
        sProcedureName = "[Sp_Nationality_InsertUpdate]"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Nation_Id", intId)
        objParams.Add("@Nation", strNation)
        objParams.Add("@GUID", IntGUID)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    ''' <summary>
    ''' Only the position text is sent, so any new id must be assigned by the procedure or the
    ''' table.
    ''' </summary>
    Public Function InsertPosition(ByVal strPosition As String)
        Dim sProcedureName As String
        sProcedureName = "[SP_Position_Insert]"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Position", strPosition)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function UpdatePosition(ByVal intId As Integer, ByVal strPosition As String)
        Dim sProcedureName As String
        sProcedureName = "[SP_Position_Update]"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Position_Id", intId)
        objParams.Add("@Position", strPosition)
        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function DeletePosition(ByVal intId As Integer)
        Dim sProcedureName As String
        sProcedureName = "SP_Position_Delete"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Position_Id", intId)

        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertUpdateRooms(ByVal intId As Integer, ByVal strRooms As String, ByVal strNoOfRooms As String, ByVal intGUID As Integer)
        Dim sProcedureName As String
        sProcedureName = "Sp_Rooms_InsertUpdate"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Id", intId)
        objParams.Add("@Name", strRooms)
        objParams.Add("@noof_rooms", strNoOfRooms)
        objParams.Add("@GUID", intGUID)

        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
    Public Function InsertUpdateSalesPoints(ByVal intId As Integer, ByVal strSalesPoints As String)
        Dim sProcedureName As String
        sProcedureName = "Sp_SalesPoints_InsertUpdate"
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@SalesPoints_Id", intId)
        objParams.Add("@SalesPoints", strSalesPoints)

        Return objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
    End Function
#End Region

    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal strType As String) As DataSet
        ' strType is matched against the exact strings in the cases below, the same names that
        ' UpdateData and CheckBeforeDelete use for the tables.
        Select Case strType
            Case "EnquiryType"
                Dim sProcedureName As String
                sProcedureName = "SP_GetEnquirytype"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "CustomerType"
                Dim sProcedureName As String
                sProcedureName = "SP_GetCustomerType"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "City"
                Dim sProcedureName As String
                sProcedureName = "SP_GetCityMaster"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "Budget"
                Dim sProcedureName As String
                sProcedureName = "SP_GetBudget"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "Floor"
                Dim sProcedureName As String
                sProcedureName = "SP_GetFloor"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "Nationality"
                Dim sProcedureName As String
                sProcedureName = "SP_GetNationality"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "ActionTaken"
                Dim sProcedureName As String
                sProcedureName = "SP_GetActionTaken"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "FirstQuestion"
                Dim sProcedureName As String
                sProcedureName = "SP_GetFirstQuestion"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            ' The key here is the singular "SalesPoint", while the procedure name is plural.
            ' Callers must pass the singular form.
            Case "SalesPoint"
                Dim sProcedureName As String
                sProcedureName = "SP_GetSalesPoints"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "Publication"
                Dim sProcedureName As String
                sProcedureName = "SP_GetPublication"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "Position"
                Dim sProcedureName As String
                sProcedureName = "SP_GetPosition"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            Case "Rooms"
                Dim sProcedureName As String
                sProcedureName = "SP_GetRooms"
                Dim objParams As New Dictionary(Of String, Object)
                objParams.Add("@PageIndex", intPageIndex)
                objParams.Add("@PageSize", intPageSize)
                Return objSqlHelper.GetMultipleResultSets(sProcedureName, objParams)
            ' A type name that matches no case gives Nothing rather than an exception, so callers
            ' must check for Nothing before reading tables.
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Saves every master table in ds as a batch. Each non-empty table goes to its
    ''' InsertUpdateDelete procedure as a single XML parameter, so the rows' Flag values decide what
    ''' the procedure does with each one. Returns the rows the procedures affected, all tables
    ''' together.
    ''' </summary>
    Public Function UpdateData(ByVal ds As DataSet) As Integer
        ' An Integer starts at 0, so a DataSet with no tables, or with only empty or unrecognised
        ' tables, returns 0.
        Dim intRowsAffected As Integer
        ' Tables are handled in collection order, and each matching table leads to its own
        ' procedure call. If a later call throws, the earlier tables have already been sent, and
        ' no total is returned for them.
        For intCounter As Integer = 0 To ds.Tables.Count - 1
            ' The name of the table picks the procedure. A table whose name matches no case is
            ' skipped without any error.
            Select Case ds.Tables(intCounter).TableName
                Case "EnquiryType"
                    ' This renames the caller's DataSet, and the new name stays after the method
                    ' returns. CreateXML builds its own document with the root Masters, so this
                    ' name does not reach the XML.
                    ds.DataSetName = "EnquiryTypes"
                    ' An empty table is skipped, so its procedure is never called with an empty
                    ' Masters document.
                    If ds.Tables("EnquiryType").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_EnquiryType_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        ' The whole table goes as one string parameter, OuterXml, meaning the
                        ' serialised document with one element per row.
                        objParams.Add("@vXML", CreateXML(ds.Tables("EnquiryType")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "CustomerType"
                    ds.DataSetName = "CustomerTypes"
                    If ds.Tables("CustomerType").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_CustomerType_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("CustomerType")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If

                ' From this case on, the DataSet is not renamed; only the table's own XML is built
                ' and sent.
                Case "City"
                    If ds.Tables("City").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_City_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("City")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "Budget"
                    If ds.Tables("Budget").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_Budget_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("Budget")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "Floor"
                    If ds.Tables("Floor").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_Floor_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("Floor")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "Nationality"
                    If ds.Tables("Nationality").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_Nationality_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("Nationality")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "ActionTaken"
                    If ds.Tables("ActionTaken").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_ActionTaken_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("ActionTaken")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "FirstQuestion"
                    If ds.Tables("FirstQuestion").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_FirstQuestion_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("FirstQuestion")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                ' The table name is "SalesPoint", but the procedure is
                ' Sp_SalesPoints_InsertUpdateDelete, matching the plural name GetAllRecord reads
                ' from.
                Case "SalesPoint"
                    If ds.Tables("SalesPoint").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_SalesPoints_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("SalesPoint")).OuterXml)

                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "Publication"
                    If ds.Tables("Publication").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_Publication_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("Publication")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "Position"
                    If ds.Tables("Position").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_Position_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        objParams.Add("@vXML", CreateXML(ds.Tables("Position")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
                Case "Rooms"
                    If ds.Tables("Rooms").Rows.Count > 0 Then
                        Dim sProcedureName As String
                        sProcedureName = "Sp_Rooms_InsertUpdateDelete"
                        Dim objParams As New Dictionary(Of String, Object)
                        ' Rooms is the only table serialised with CreateXMLExtraCol, so its rows
                        ' must carry an ExtraCol column besides Name, ID and Flag.
                        objParams.Add("@vXML", CreateXMLExtraCol(ds.Tables("Rooms")).OuterXml)
                        intRowsAffected += objSqlHelper.ExecuteStoredProcedure(sProcedureName, objParams, Nothing)
                    End If
            End Select
        Next
        ' The result adds up the values each procedure returned. For example, if the EnquiryType
        ' procedure reports 3 and the City procedure reports 2, the method returns 5.
        Return intRowsAffected
    End Function
    ''' <summary>
    ''' Builds one root element Masters with one child per row, in row order. Each child takes the
    ''' table's name as its element name and carries the Name, ID and Flag columns as attributes. A
    ''' City table with one row whose Name is North and whose ID is 7 gives &lt;Masters&gt;&lt;City
    ''' Name="North" ID="7" Flag="..."/&gt;&lt;/Masters&gt;. An empty table gives just &lt;Masters
    ''' /&gt;.
    ''' </summary>
    Public Function CreateXML(ByVal dt As DataTable) As XmlDocument
        Dim objXMLDoc As XmlDocument
        objXMLDoc = New XmlDocument
        Dim NewRoot As XmlElement
        NewRoot = objXMLDoc.CreateElement("Masters")
        objXMLDoc.AppendChild(NewRoot)
        For intCounter As Integer = 0 To dt.Rows.Count - 1
            Dim NewElement As XmlElement
            ' The element name comes from dt.TableName, so the receiving procedure must read
            ' elements with that same name, for example City or Floor.
            NewElement = objXMLDoc.CreateElement(dt.TableName)
            Dim newName As XmlAttribute = objXMLDoc.CreateAttribute("Name")
            ' ToString turns a DBNull value into an empty string, so a null column becomes an
            ' empty attribute rather than a missing one. A table with no Name, ID or Flag column
            ' throws when it is read here.
            newName.Value = dt.Rows(intCounter)("Name").ToString()
            NewElement.Attributes.Append(newName)
            Dim newId As XmlAttribute = objXMLDoc.CreateAttribute("ID")
            newId.Value = dt.Rows(intCounter)("ID").ToString()
            NewElement.Attributes.Append(newId)
            Dim newFlag As XmlAttribute = objXMLDoc.CreateAttribute("Flag")
            newFlag.Value = dt.Rows(intCounter)("Flag").ToString()
            NewElement.Attributes.Append(newFlag)
            NewRoot.AppendChild(NewElement)
        Next
        ' XmlDocument escapes characters such as & and quotes in attribute values when OuterXml is
        ' read, so names containing them stay well formed.
        Return objXMLDoc
    End Function
    ''' <summary>
    ''' Works the same as CreateXML but adds a fourth attribute, ExtraCol, taken from the row's
    ''' ExtraCol column. Any other columns in the table are left out.
    ''' </summary>
    Public Function CreateXMLExtraCol(ByVal dt As DataTable) As XmlDocument
        Dim objXMLDoc As XmlDocument
        objXMLDoc = New XmlDocument
        Dim NewRoot As XmlElement
        NewRoot = objXMLDoc.CreateElement("Masters")
        objXMLDoc.AppendChild(NewRoot)
        For intCounter As Integer = 0 To dt.Rows.Count - 1
            Dim NewElement As XmlElement
            NewElement = objXMLDoc.CreateElement(dt.TableName)
            Dim newName As XmlAttribute = objXMLDoc.CreateAttribute("Name")
            newName.Value = dt.Rows(intCounter)("Name").ToString()
            NewElement.Attributes.Append(newName)
            Dim newId As XmlAttribute = objXMLDoc.CreateAttribute("ID")
            newId.Value = dt.Rows(intCounter)("ID").ToString()
            NewElement.Attributes.Append(newId)
            Dim newFlag As XmlAttribute = objXMLDoc.CreateAttribute("Flag")
            newFlag.Value = dt.Rows(intCounter)("Flag").ToString()
            NewElement.Attributes.Append(newFlag)
            Dim newExtraCol As XmlAttribute = objXMLDoc.CreateAttribute("ExtraCol")
            ' The table must have an ExtraCol column. A null value becomes an empty attribute, in
            ' the same way as the other three.
            newExtraCol.Value = dt.Rows(intCounter)("ExtraCol").ToString()
            NewElement.Attributes.Append(newExtraCol)
            NewRoot.AppendChild(NewElement)
        Next
        Return objXMLDoc
    End Function
    Public Function InsertRecord(ByVal params As Dictionary(Of String, Object)) As Integer
        Dim procname As String = "Sp_EnquiryType_Insert"
        Return objSqlHelper.ExecuteStoredProcedure(procname, params, Nothing)
    End Function
    ''' <summary>
    ''' Runs the usage check procedure for the table named by Type with the given id, and returns
    ''' the first result table so the caller can decide whether the row may be deleted. It uses the
    ''' same type names as GetAllRecord.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal Type As String) As DataTable
        Select Case Type
            Case "EnquiryType"
                Dim sProcName As String = "Sp_EnquiryTypeIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@Enquirytype_id", Id)
                ' Only the first result set is returned, so the procedure must produce at least
                ' one; any further result sets are discarded.
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "CustomerType"
                Dim sProcName As String = "Sp_CustomerTypeIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@CustType_Id", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "City"
                Dim sProcName As String = "Sp_CityIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                ' Each check procedure takes its id under a different parameter name (@CityId,
                ' @budgetId, @floorId and so on), so each key must match its procedure's
                ' declaration exactly.
                objparam.Add("@CityId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "Budget"
                Dim sProcName As String = "Sp_BudgetIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@budgetId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "Floor"
                Dim sProcName As String = "Sp_FloorIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@floorId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "Nationality"
                Dim sProcName As String = "Sp_NationalityIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@nationalityId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "ActionTaken"
                Dim sProcName As String = "Sp_ActionTakenIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@actiontakenId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "FirstQuestion"
                Dim sProcName As String = "Sp_FirstQuestionIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@firstquestionId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "SalesPoint"
                Dim sProcName As String = "Sp_SalesPointIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@salespointsId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "Publication"
                Dim sProcName As String = "Sp_PublicationIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@PublicationId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "Position"
                Dim sProcName As String = "Sp_PositionIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@PositionId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            Case "Rooms"
                Dim sProcName As String = "Sp_RoomsIsUsed"
                Dim objparam As New Dictionary(Of String, Object)
                objparam.Add("@roomsId", Id)
                Return objSqlHelper.GetMultipleResultSets(sProcName, objparam).Tables(0)
            ' An unknown type gives Nothing instead of a table, the same as in GetAllRecord.
            Case Else
                Return Nothing
        End Select
    End Function
End Class
