' Maps contact filters and alert data to named stored procedures and turns their result sets into
' typed lists. Each method fills a string-keyed parameter dictionary from a filter object or a
' late-bound object, then runs one procedure through SQLHelper. The paged readers return a
' two-item List(Of Object): a list of Contact or ContactType rows at index 0 and a count at index
' 1. The alert-insert methods read their count back from an output parameter in the same
' dictionary. Callers must cast the returned items back to their types.
Imports BusinessLogicLayer
Imports Infrastructure

''' <summary>
''' Holds no fields, and every method creates its own SQLHelper and dictionary. No state carries
''' from one call to the next, so the methods can be called in any order.
''' </summary>
Public Class ContactDL
    ''' <summary>
    ''' Reads one page of contacts matching the checklist filters. The procedure's first result set
    ''' holds the count in its first cell, and its second result set holds the page rows.
    ''' </summary>
    Public Function GetContactList(Contactchecklist As Infrastructure.Contactchecklist, pageIndex As Integer, pageSize As Integer, contactType As Integer) As List(Of Object)

        Dim ds As New DataSet
        Dim rowsAffected As Integer
        Dim contactList As New List(Of Contact)
        Dim listObject As New List(Of Object)()

        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_Web_GetAlertListPageWise"
        Dim helper As New SQLHelper()
        Dim contactItem As New Contact
        parameter = New Dictionary(Of String, Object)()
        rowsAffected = 0

        ' Dictionary keys go to the procedure exactly as written, @CotntactType included, so each
        ' key must match a parameter declared on the procedure.
        parameter.Add("@prjno", Contactchecklist.ProjNo)
        parameter.Add("@fromdt", Contactchecklist.FromDate)
        parameter.Add("@todate", Contactchecklist.ToDate)
        parameter.Add("@event_ID", Contactchecklist.EventId)
        parameter.Add("@Broker_id", Contactchecklist.Broker)
        parameter.Add("@IsCustomer", Contactchecklist.ISCustomer)
        parameter.Add("@IsContractor", Contactchecklist.ISContractor)
        parameter.Add("@IsEmployee", Contactchecklist.ISEmployees)
        parameter.Add("@IsSupplier", Contactchecklist.ISSupplier)
        parameter.Add("@IsEnquiries", Contactchecklist.ISEnquires)
        parameter.Add("@IsDatabase", Contactchecklist.ISDatabase)
        parameter.Add("@IsBroker", Contactchecklist.ISBroker)
        parameter.Add("@SOEnquiryStatus", Contactchecklist.Enquieries)

        ' The page index and page size go straight to the procedure, which does the paging, so no
        ' rows are skipped or trimmed here.
        parameter.Add("@PageIndex", pageIndex)
        parameter.Add("@PageSize", pageSize)
        parameter.Add("@CotntactType", contactType)
        parameter.Add("@LocationList", Contactchecklist.LocationList)

        ds = helper.GetMultipleResultSets(spName, parameter)
        ' Rows are read only when a second table exists. With a single table the contact list
        ' stays empty, but the count is still read below.
        If ds.Tables.Count > 1 Then

            For Each row As DataRow In ds.Tables(1).Rows
                contactItem = New Contact()
                ' ContactId is filled from the Row_num column, so it holds whatever that column
                ' returns rather than a separate id column.
                contactItem.ContactId = row("Row_num")
                ' Column values are copied without DBNull checks, so the procedure is expected to
                ' return non-null values in these four columns.
                contactItem.Name = row("Name")
                contactItem.MobileNo = row("Mobile")
                contactItem.EmailId = row("Email")
                contactItem.AlertType = row("AlertType")
                contactList.Add(contactItem)
            Next
        End If
        ' The first table is read whether or not rows were found, so the procedure must always
        ' return that table with at least one row. A non-numeric cell makes Convert.ToInt32 throw.
        rowsAffected = Convert.ToInt32(ds.Tables(0).Rows(0)(0).ToString)
        ' Example: if ten rows come back and the first cell holds 37, the result is {List of 10
        ' Contact, 37}.
        listObject.Add(contactList)
        listObject.Add(rowsAffected)
        Return listObject
    End Function
    Public Function GetContactListForTray(Contactchecklist As Infrastructure.Contactchecklist, pageIndex As Integer, pageSize As Integer, contactType As Integer) As List(Of Object)

    End Function
    ''' <summary>
    ''' Works like GetContactList but filters by the five category lists and GUID in place of
    ''' project, date, broker and location. It returns the same two-item shape from the same table
    ''' layout.
    ''' </summary>
    Public Function GetContactListForDatabase(Contactchecklist As Infrastructure.Contactchecklist, pageIndex As Integer, pageSize As Integer, contactType As Integer, GUID As Integer) As List(Of Object)
        Dim ds As New DataSet
        Dim rowsAffected As Integer
        Dim contactList As New List(Of Contact)
        Dim listObject As New List(Of Object)()

        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_Web_GetContactsFromDatabasePageWise"
        Dim helper As New SQLHelper()
        Dim contactItem As New Contact
        parameter = New Dictionary(Of String, Object)()
        rowsAffected = 0
        parameter.Add("@event_ID", Contactchecklist.EventId)
        parameter.Add("@CategoryList1", Contactchecklist.CategoryList1)
        parameter.Add("@CategoryList2", Contactchecklist.CategoryList2)
        parameter.Add("@CategoryList3", Contactchecklist.CategoryList3)
        parameter.Add("@CategoryList4", Contactchecklist.CategoryList4)
        parameter.Add("@CategoryList5", Contactchecklist.CategoryList5)
        parameter.Add("@IsDatabase", Contactchecklist.ISDatabase)
        parameter.Add("@PageIndex", pageIndex)
        parameter.Add("@PageSize", pageSize)
        parameter.Add("@CotntactType", contactType)
        parameter.Add("@GUID", GUID)
        ds = helper.GetMultipleResultSets(spName, parameter)
        If ds.Tables.Count > 1 Then

            For Each row As DataRow In ds.Tables(1).Rows
                contactItem = New Contact()
                contactItem.ContactId = row("Row_num")
                contactItem.Name = row("Name")
                contactItem.MobileNo = row("Mobile")
                contactItem.EmailId = row("Email")
                contactItem.AlertType = row("AlertType")
                contactList.Add(contactItem)
            Next
        End If
        ' As above, the count comes from the first table's first cell, so that table must be
        ' present even when the page is empty.
        rowsAffected = Convert.ToInt32(ds.Tables(0).Rows(0)(0).ToString)
        listObject.Add(contactList)
        listObject.Add(rowsAffected)
        Return listObject
    End Function
    Public Function GetContactListForDatabaseForTray(Contactchecklist As Infrastructure.Contactchecklist, pageIndex As Integer, pageSize As Integer, contactType As Integer) As List(Of Object)

    End Function
    Public Function AlertsSelectInsertForDatabase(Contactchecklist As Infrastructure.Contactchecklist, pageIndex As Integer, pageSize As Integer, alert As Object) As Integer
        Dim rowsAffected As Integer

        Dim parameter As Dictionary(Of String, Object)
        Dim outputParam As List(Of String)
        Dim spName As String = "SP_Web_AlertsSelectInsertFromContacts"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        rowsAffected = 0
        parameter.Add("@event_ID", Contactchecklist.EventId)
        parameter.Add("@IsDatabase", Contactchecklist.ISDatabase)
        parameter.Add("@PageIndex", pageIndex)
        parameter.Add("@PageSize", pageSize)
        'alert parameters
        parameter.Add("@From_email", alert.From_email.ToString())
        ' alert is typed Object, so each member is resolved by late binding at run time. A member
        ' missing on the passed object throws when its line runs, not at compile time.
        parameter.Add("@From_Mobile", alert.From_Mobile)
        parameter.Add("@SE_Type", alert.SE_Type)
        parameter.Add("@SMS_msg", alert.SMS_msg)
        parameter.Add("@Submit_date", alert.Submit_date)
        parameter.Add("@Sent_Date", alert.Sent_Date)
        parameter.Add("@Status", alert.EmailStatus)
        parameter.Add("@Submittedby", alert.Submittedby)
        parameter.Add("@email_msg", alert.email_msg)
        parameter.Add("@Attach1", alert.Attach1)
        parameter.Add("@Attach2", alert.Attach2)
        parameter.Add("@emailsubject", alert.emailsubject)
        parameter.Add("@RemarK", alert.Remark)
        parameter.Add("@SETypeinfo_Id", alert.SETypeinfo_Id)
        parameter.Add("@Alert_Type", alert.Alert_Type)
        parameter.Add("@Is_SMS", alert.Is_SMS)
        parameter.Add("@Is_Mail", alert.Is_Mail)
        parameter.Add("@Is_Popup", alert.Is_Popup)
        parameter.Add("@Close_Date", alert.Close_Date)
        parameter.Add("@Alert_to", alert.Alert_to)
        parameter.Add("@Alert_From", alert.Alert_From)
        parameter.Add("@Module_Name", alert.Module_Name)
        parameter.Add("@Schedule_Date", alert.schedule_date)
        parameter.Add("@GroupBy", alert.GroupBy)
        parameter.Add("@GroupOf", alert.GroupOf)
        parameter.Add("@CC_Email", alert.CCEmail)
        parameter.Add("@BCC_Email", alert.BCCEmail)
        parameter.Add("@SMSstatus", alert.SmsStatus)
        parameter.Add("@SMSRemark", alert.SmsRemark)
        parameter.Add("@SMSCount", alert.SMSCount)
        parameter.Add("@TrayId", alert.TrayUsed)
        ' @Rowaffected is seeded with 0 and named in outputParam. The count can then only come
        ' back through this dictionary entry.
        parameter.Add("@Rowaffected", 0)
        parameter.Add("@CategoryList1", Contactchecklist.CategoryList1)
        parameter.Add("@CategoryList2", Contactchecklist.CategoryList2)
        parameter.Add("@CategoryList3", Contactchecklist.CategoryList3)
        parameter.Add("@CategoryList4", Contactchecklist.CategoryList4)
        parameter.Add("@CategoryList5", Contactchecklist.CategoryList5)

        outputParam = New List(Of String)
        outputParam.Add("@Rowaffected")
        helper.ExecuteStoredProcedure(spName, parameter, outputParam)
        ' The value is read from the same dictionary after the call, so it depends on the helper
        ' writing the output back into it. If the helper does not, it stays 0. The string is
        ' converted to Integer implicitly, and non-numeric text would throw.
        rowsAffected = parameter("@Rowaffected").ToString
        Return rowsAffected
    End Function
    ''' <summary>
    ''' Same alert insert as AlertsSelectInsertForDatabase, but contacts are selected by the
    ''' project, date, broker, type-flag and location filters used in GetContactList, plus
    ''' contactType.
    ''' </summary>
    Public Function AlertSelectInsert(Contactchecklist As Infrastructure.Contactchecklist, pageIndex As Integer, pageSize As Integer, contactType As Integer, alert As Object) As Integer
        Dim rowsAffected As Integer

        Dim parameter As Dictionary(Of String, Object)
        Dim outputParam As List(Of String)
        Dim spName As String = "SP_Web_AlertSelectInsert"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        rowsAffected = 0

        ' These filter keys and values match GetContactList line for line. That lets the insert
        ' select from the same contact set a caller has just listed.
        parameter.Add("@prjno", Contactchecklist.ProjNo)
        parameter.Add("@fromdt", Contactchecklist.FromDate)
        parameter.Add("@todate", Contactchecklist.ToDate)
        parameter.Add("@event_ID", Contactchecklist.EventId)
        parameter.Add("@Broker_id", Contactchecklist.Broker)
        parameter.Add("@IsCustomer", Contactchecklist.ISCustomer)
        parameter.Add("@IsContractor", Contactchecklist.ISContractor)
        parameter.Add("@IsEmployee", Contactchecklist.ISEmployees)
        parameter.Add("@IsSupplier", Contactchecklist.ISSupplier)
        parameter.Add("@IsEnquiries", Contactchecklist.ISEnquires)
        parameter.Add("@IsDatabase", Contactchecklist.ISDatabase)
        parameter.Add("@IsBroker", Contactchecklist.ISBroker)
        parameter.Add("@SOEnquiryStatus", Contactchecklist.Enquieries)
        parameter.Add("@PageIndex", pageIndex)
        parameter.Add("@PageSize", pageSize)
        parameter.Add("@CotntactType", contactType)
        parameter.Add("@LocationList", Contactchecklist.LocationList)
        'alert parameters
        parameter.Add("@From_email", alert.From_email.ToString())
        parameter.Add("@From_Mobile", alert.From_Mobile)
        parameter.Add("@SE_Type", alert.SE_Type)
        parameter.Add("@SMS_msg", alert.SMS_msg)
        parameter.Add("@Submit_date", alert.Submit_date)
        parameter.Add("@Sent_Date", alert.Sent_Date)
        parameter.Add("@Status", alert.EmailStatus)
        parameter.Add("@Submittedby", alert.Submittedby)
        parameter.Add("@email_msg", alert.email_msg)
        parameter.Add("@Attach1", alert.Attach1)
        parameter.Add("@Attach2", alert.Attach2)
        parameter.Add("@emailsubject", alert.emailsubject)
        parameter.Add("@RemarK", alert.Remark)
        parameter.Add("@SETypeinfo_Id", alert.SETypeinfo_Id)
        parameter.Add("@Alert_Type", alert.Alert_Type)
        parameter.Add("@Is_SMS", alert.Is_SMS)
        parameter.Add("@Is_Mail", alert.Is_Mail)
        parameter.Add("@Is_Popup", alert.Is_Popup)
        parameter.Add("@Close_Date", alert.Close_Date)
        parameter.Add("@Alert_to", alert.Alert_to)
        parameter.Add("@Alert_From", alert.Alert_From)
        parameter.Add("@Module_Name", alert.Module_Name)
        parameter.Add("@Schedule_Date", alert.schedule_date)
        parameter.Add("@GroupBy", alert.GroupBy)
        parameter.Add("@GroupOf", alert.GroupOf)
        parameter.Add("@CC_Email", alert.CCEmail)
        parameter.Add("@BCC_Email", alert.BCCEmail)
        parameter.Add("@SMSstatus", alert.SmsStatus)
        parameter.Add("@SMSRemark", alert.SmsRemark)
        parameter.Add("@SMSCount", alert.SMSCount)
        parameter.Add("@TrayId", alert.TrayUsed)
        ' The output slot is seeded and registered the same way as in the database variant, and
        ' its value is read back below.
        parameter.Add("@Rowaffected", 0)

        outputParam = New List(Of String)
        outputParam.Add("@Rowaffected")
        helper.ExecuteStoredProcedure(spName, parameter, outputParam)
        rowsAffected = parameter("@Rowaffected").ToString
        Return rowsAffected
    End Function
    ''' <summary>
    ''' Returns True when the first table from SP_Web_ContactTypeIsUsed has any row, and False when
    ''' the dataset is Nothing or that table is empty.
    ''' </summary>
    Public Function CheckBeforeDelete(contactTypeId As Integer) As Boolean
        Dim delete As Boolean = False
        Dim ds As New DataSet
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_Web_ContactTypeIsUsed"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@id", contactTypeId)
        ds = helper.GetMultipleResultSets(spName, parameter)
        ' Only a Nothing dataset is guarded. A dataset with no tables would make Tables(0) throw.
        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
                delete = True
            End If
        End If
        Return delete
    End Function
    ''' <summary>
    ''' Returns the helper's result for the delete unchanged. It does not call CheckBeforeDelete, so
    ''' a caller that needs that check must run it first.
    ''' </summary>
    Public Function DeleteContactType(contactTypeId As Integer) As Integer
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_Web_ContactTypeDelete"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@id", contactTypeId)
        Return helper.ExecuteStoredProcedure(spName, parameter)
    End Function
    ''' <summary>
    ''' Reads categories for the GUID into ContactCategory items, taking Category_Id and Name from
    ''' the first result set.
    ''' </summary>
    Public Function GetCategoryMaster(GUID As Integer) As List(Of Object)
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_Web_GetContactCategories"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@GUID", GUID)
        Dim ds As New DataSet
        ds = helper.GetMultipleResultSets(spName, parameter)
        Dim contactCat As List(Of ContactCategory) = New List(Of ContactCategory)
        Dim category As ContactCategory
        Dim listObject As New List(Of Object)
        ' Each level is checked in turn, so a Nothing dataset, no tables or no rows all end with
        ' an empty category list rather than an exception.
        If Not IsNothing(ds) Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        category = New ContactCategory()
                        category.CategoryId = row("Category_Id")
                        category.CategoryName = row("Name").ToString()
                        contactCat.Add(category)
                    Next
                End If
            End If
        End If
        ' The result always has exactly one item, the category list, even when it is empty.
        listObject.Add(contactCat)
        Return listObject
    End Function
    ''' <summary>
    ''' Pages through contact types for the GUID. Unlike GetContactList, rows come from the first
    ''' table and the count from the second.
    ''' </summary>
    Public Function GetContactTypeMaster(PageNumber As Integer, Pagesize As Integer, GUID As Integer) As List(Of Object)
        Dim ds As New DataSet
        Dim contactList As New List(Of ContactType)
        Dim rowsAffected As Integer
        Dim listObject As New List(Of Object)
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_Web_GetContactTypes"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        rowsAffected = 0
        parameter.Add("@PageIndex", PageNumber)
        parameter.Add("@PageSize", Pagesize)
        parameter.Add("@GUID", GUID)
        ds = helper.GetMultipleResultSets(spName, parameter)
        ' Two tables are required before rows are read, yet the rows are taken from Tables(0),
        ' matching this procedure's layout of rows first, count second.
        If ds.Tables.Count > 1 Then
            Dim typeItem As ContactType
            For Each row As DataRow In ds.Tables(0).Rows
                typeItem = New ContactType()
                typeItem.ContactTypeId = row("Type_Id")
                typeItem.TypeName = row("Type_Name")
                ' Category_Id is copied with no DBNull check, so every returned type row is
                ' expected to carry a category.
                typeItem.CategoryId = row("Category_Id")
                contactList.Add(typeItem)
            Next
        End If

        ' Read outside the If above, so the procedure must always return a second table with a
        ' row. With only one table this line throws.
        rowsAffected = Convert.ToInt32(ds.Tables(1).Rows(0)(0).ToString)

        listObject.Add(contactList)
        listObject.Add(rowsAffected)
        Return listObject
    End Function
    ''' <summary>
    ''' ContactType is late-bound. Only TypeName and CategoryId are read, so any object exposing
    ''' those members can be passed.
    ''' </summary>
    Public Function InsertContactType(ContactType As Object) As Integer
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_ContactType_Insert"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@Type_Name", ContactType.TypeName)
        parameter.Add("@Category_Id", ContactType.CategoryId)
        Return helper.ExecuteStoredProcedure(spName, parameter)
    End Function
    Public Function UpdateContactType(ContactType As Object) As Integer
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "SP_ContactType_Update"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@id", ContactType.ContactTypeId)
        parameter.Add("@Type_Name", ContactType.TypeName)
        parameter.Add("@Category_ID", ContactType.CategoryId)
        Return helper.ExecuteStoredProcedure(spName, parameter)
    End Function
    ''' <summary>
    ''' Builds one ContactType list per result set returned for the GUID, each holding only Type_Id
    ''' and Type_Name. CategoryId is left unset.
    ''' </summary>
    Public Function GetContactTypeCategoryWise(GUID As Integer) As List(Of Object)
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "sp_Web_GetContactTypesCategoryWise"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@GUID", GUID)
        Dim ds As New DataSet
        ds = helper.GetMultipleResultSets(spName, parameter)
        If Not IsNothing(ds) Then
            If ds.Tables.Count > 0 Then
                Dim listObject As New List(Of Object)
                For Each table As DataTable In ds.Tables
                    ' Empty result sets are skipped, so positions in the returned list need not
                    ' match result-set positions. With tables of 2, 0 and 4 rows, the result holds
                    ' two lists of 2 and 4 items.
                    If table.Rows.Count > 0 Then
                        Dim typeItem As ContactType
                        Dim listContactType As New List(Of ContactType)
                        For Each row As DataRow In table.Rows
                            typeItem = New ContactType()
                            typeItem.ContactTypeId = row("Type_Id")
                            typeItem.TypeName = row("Type_Name")
                            listContactType.Add(typeItem)
                        Next
                        listObject.Add(listContactType)
                    End If
                Next
                ' Returns an empty outer list when every table is empty, but Nothing when the
                ' dataset is Nothing or has no tables. Callers must handle both cases.
                Return listObject
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Calls the helper's parameterless overload and returns the first table as-is. The procedure
    ''' must return at least one result set, or Tables(0) throws.
    ''' </summary>
    Public Function GetContactsTableMap() As DataTable
        Dim spName As String = "sp_Web_GetContactsTableSchema"
        Dim helper As New SQLHelper()
        Return helper.GetMultipleResultSets(spName).Tables(0)
    End Function
    ''' <summary>
    ''' Runs the duplicate-mobile cleanup for one GUID and passes back whatever integer the helper
    ''' returns.
    ''' </summary>
    Public Function DeleteDuplicateMobileNo(GUID As Integer) As Integer
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String
        Dim helper As New SQLHelper()
        spName = "SP_Web_Delete_DuplicateMobileNo"
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@GUID", GUID)

        Return helper.ExecuteStoredProcedure(spName, parameter)
    End Function
    ''' <summary>
    ''' Sends the whole XML document as one string built from OuterXml, through the helper's
    ''' XML-specific execute method.
    ''' </summary>
    Public Function ImportExcel(xmlImportExcel As Xml.XmlDocument) As Integer
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String
        Dim helper As New SQLHelper()
        spName = "SP_Web_ImportExcel"
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@xmlImportExcel", xmlImportExcel.OuterXml)

        Return helper.ExecuteXMLStoredProcedure(spName, parameter)
    End Function
    ''' <summary>
    ''' Inserts a single imported contact row for the GUID. contact is late-bound, so every member
    ''' named below must exist on the passed object.
    ''' </summary>
    Public Function ImportExcelRowWise(contact As Object, GUID As Integer) As Integer
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String
        Dim helper As New SQLHelper()
        spName = "SP_Web_ImportExcel_RowWise"
        parameter = New Dictionary(Of String, Object)()
        parameter.Add("@Title", contact.Title)
        parameter.Add("@Name", contact.Name)
        parameter.Add("@Mobile", contact.MobileNo)
        parameter.Add("@Email", contact.EmailId)
        parameter.Add("@GUID", GUID)
        ' A non-empty date string is parsed with Convert.ToDateTime under the current culture,
        ' then sent as yyyy-MM-dd text. An empty string sends DBNull, and unparseable text throws
        ' a FormatException before the procedure runs.
        If Not (contact.Birth_Date = "") Then
            parameter.Add("@Birth_Date", Convert.ToDateTime(contact.Birth_Date).ToString("yyyy-MM-dd"))
        Else
            parameter.Add("@Birth_Date", System.DBNull.Value)
        End If

        parameter.Add("@Spouse_Name", contact.Spouse_Name)
        ' Same rule as the birth date: it is parsed and re-formatted as yyyy-MM-dd when present,
        ' and sent as DBNull when empty.
        If Not (contact.Anniversary_Date = "") Then
            parameter.Add("@Anniversary_Date", Convert.ToDateTime(contact.Anniversary_Date).ToString("yyyy-MM-dd"))
        Else
            parameter.Add("@Anniversary_Date", System.DBNull.Value)
        End If
        parameter.Add("@Address", contact.Address)
        parameter.Add("@Location", contact.Location)
        parameter.Add("@City", contact.City)
        parameter.Add("@Country", contact.Country)
        ' Budget, income and the remaining fields are passed as the object holds them, with no
        ' conversion or empty-value handling here.
        parameter.Add("@Budget", contact.Budget)
        parameter.Add("@Income", contact.Income)
        parameter.Add("@Qualification", contact.Qualification)
        parameter.Add("@Occupation", contact.Occupation)
        parameter.Add("@Organization", contact.Organization)
        parameter.Add("@Community", contact.Community)
        parameter.Add("@Category1", contact.Category1)
        parameter.Add("@Category2", contact.Category2)
        parameter.Add("@Category3", contact.Category3)
        parameter.Add("@Category4", contact.Category4)
        parameter.Add("@Category5", contact.Category5)
        parameter.Add("@Remark", contact.Remark)
        Return helper.ExecuteStoredProcedure(spName, parameter)
    End Function
    ''' <summary>
    ''' Lists the contact types in one category for selection, always starting with a placeholder
    ''' entry.
    ''' </summary>
    Public Function GetcontactTypeFromCategory(CatId As Integer) As List(Of Object)
        Dim parameter As Dictionary(Of String, Object)
        Dim spName As String = "sp_web_GetContactTypeFromCategory"
        Dim helper As New SQLHelper()
        parameter = New Dictionary(Of String, Object)()
        Dim Dt As New DataTable()
        parameter.Add("@Category_Id", CatId)

        Dim listContactType As New List(Of ContactType)
        Dim listObject As New List(Of Object)
        Dim typeItem As ContactType
        typeItem = New ContactType()
        ' The placeholder with id 0 and the name "Not Assigned" is added before any database rows.
        ' It always sits at index 0, so the list is never empty. Three returned rows give four
        ' entries.
        typeItem.ContactTypeId = 0
        typeItem.TypeName = "Not Assigned"
        listContactType.Add(typeItem)
        ' Only the first table is used. This code assumes the dataset is returned with at least
        ' one table, since neither Nothing nor an empty table set is checked.
        Dt = helper.GetMultipleResultSets(spName, parameter).Tables(0)
        If Dt.Rows.Count > 0 Then
            For Each row As DataRow In Dt.Rows
                typeItem = New ContactType()
                ' The column names here are Type_id and Type_name, in a different case from other
                ' readers. DataRow lookup by name falls back to a case-insensitive match, so both
                ' spellings find the same column.
                typeItem.ContactTypeId = row("Type_id")
                typeItem.TypeName = row("Type_name")
                listContactType.Add(typeItem)
            Next
        End If
        listObject.Add(listContactType)
        Return listObject
    End Function
End Class
