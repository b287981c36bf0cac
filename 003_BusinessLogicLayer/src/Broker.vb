''' <summary>
''' Each instance is both a broker record and an entry point to broker data. The query and command
''' methods create a new BrokerDL on every call, pass their arguments on unchanged (intGUID
''' included) and return its result as is, so they share no state with the instance's fields.
''' GetBrokersList turns the rows of the first returned table into Broker objects, filling only id,
''' name, tree id and parent id. Every property reads and writes one private field with no checks.
''' Id and Name use the same fields as Broker_id and Broker_Name, so a write through either name is
''' seen by the other.
''' </summary>
Public Class Broker

    ''' <summary>
    ''' Backing fields for the properties below, several declared in one statement. Until a setter
    ''' runs, numbers hold 0, strings Nothing and dates DateTime.MinValue.
    ''' </summary>
    Private brokerId, brokerCategoryId, smemployeeId, soenquiryId, sourceId As Integer, brokerName, brokerPH, brokerAddress As String, bfax As String, bemail As String, bagency As String,
               bstatus As Integer, locationId As Integer, treeId As String, bcode As String, spouseName As String, fathersName As String, bdob As DateTime, maritalStatus As String, bphoto As String, panNumber As String,
               bgender As String, selfEmployeeId As Integer, brokerDate As DateTime, cityId As Integer, parentId As Integer, brokerLevelId As Integer
    ''' <summary>
    ''' Commission amounts are Decimal rather than Double, so stored values are not subject to
    ''' binary rounding. Both start at 0.
    ''' </summary>
    Dim bdirectSaleCommission, bchannelSaleCommission As Decimal

    ''' <summary>
    ''' Returns the lookup data set for a category unchanged, so callers must know its table layout.
    ''' </summary>
    Public Function GetMastersForBroker(ByVal BrokerCategoryid As Integer, ByVal intGUID As Integer) As DataSet
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.GetMastersForBroker(BrokerCategoryid, intGUID)
    End Function

    ''' <summary>
    ''' Builds typed Broker objects rather than returning the raw data set. If BrokerDL returns
    ''' Nothing, the result is an empty list, not Nothing, so callers can loop over it without a
    ''' check.
    ''' </summary>
    Public Function GetBrokersList(ByVal BrokerCategoryid As Integer, ByVal parentId As Integer, ByVal intGUID As Integer) As List(Of Broker)
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Dim objBroker As DataSet = objBrokerDL.GetBrokersList(BrokerCategoryid, parentId, intGUID)
        Dim objBrokerList As New List(Of Broker)
        ' Guards only against a missing data set. A set with no tables would still fail at
        ' Tables(0).
        If Not objBroker Is Nothing Then
            ' Only the first table is read. Any further tables the query returns are ignored.
            For Each objEachRow As DataRow In objBroker.Tables(0).Rows
                objBrokerList.Add(CreateBroker(objEachRow))
            Next
        End If
        Return objBrokerList
    End Function
    ''' <summary>
    ''' Copies four columns into a fresh Broker through implicit conversion, so a row missing one of
    ''' these columns raises an error before the list is returned.
    ''' </summary>
    Private Function CreateBroker(ByVal objEachRow As DataRow) As Broker
        ' A new object for each row, so list entries never share fields. Every field not copied
        ' below keeps its default value.
        Dim obj As New Broker
        obj.Broker_id = objEachRow("Broker_id")
        obj.Broker_Name = objEachRow("Broker_Name")
        obj.Tree_Id = objEachRow("Tree_ID")
        ' Parent_Id is an Integer, so the column value must convert to a number.
        obj.Parent_Id = objEachRow("Parent_Id")
        Return obj
    End Function

    ''' <summary>
    ''' Returns only the first table of the set, so the caller gets a plain DataTable rather than a
    ''' DataSet.
    ''' </summary>
    Public Function GetBrokerCategoryList(ByVal intGUID As Integer) As DataTable
        Dim objBrokerDl As New DataAccessLayer.BrokerDL
        Return objBrokerDl.GetBrokerCategoryList(intGUID).Tables(0)
    End Function

    Public Function GetBrokerDetails(ByVal Broker_Id As Integer, ByVal intGUID As Integer) As DataSet
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.GetBrokerDetails(Broker_Id, intGUID)
    End Function

    ''' <summary>
    ''' The order and meaning of the ArrayList entries are set by BrokerDL.BrokerInsertUpdate. This
    ''' method passes the list on as given and returns its Integer result.
    ''' </summary>
    Public Function BrokerInsertUpdate(ByVal arrlist As ArrayList) As Integer
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.BrokerInsertUpdate(arrlist)
    End Function

    ''' <summary>
    ''' Deletes by id with no prior usage check. CheckBrokerUsed is a separate call, which callers
    ''' must make first if they need one.
    ''' </summary>
    Public Function BrokerDelete(ByVal brokerId As Integer) As Integer
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.BrokerDelete(brokerId)
    End Function

    Public Function CheckBrokerUsed(ByVal brokerId As Integer, ByVal intGUID As Integer) As DataSet
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.CheckBrokerUsed(brokerId, intGUID)
    End Function

    ''' <summary>
    ''' Paging is done by BrokerDL. The page index and page size reach it unchanged.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function

    ''' <summary>
    ''' Category records are saved through the same ArrayList convention as BrokerInsertUpdate.
    ''' </summary>
    Public Function BrokerCategoryInsertUpdate(ByVal arrlist As ArrayList) As Integer
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.BrokerCategoryInsertUpdate(arrlist)
    End Function

    Public Function BrokerCategoryDelete(ByVal brokerCategoryId As Integer) As Integer
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.BrokerCategoryDelete(brokerCategoryId)
    End Function

    ''' <summary>
    ''' Returns the raw matches for id, name, category and code. Deciding what counts as a duplicate
    ''' is left to the caller.
    ''' </summary>
    Public Function CheckBrokerDetails(ByVal brokerId As Integer, ByVal brokerName As String, ByVal brokerCategoryId As Integer, ByVal code As String, ByVal intGUID As Integer) As DataSet
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.CheckBrokerDetails(brokerId, brokerName, brokerCategoryId, code, intGUID)
    End Function

    ''' <summary>
    ''' Returns the count from BrokerDL for a category name and id.
    ''' </summary>
    Public Function Get_Broker_Category_Count(ByVal Broker_Category As String, ByVal Broker_Category_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim objBrokerDL As New DataAccessLayer.BrokerDL
        Return objBrokerDL.Get_Broker_Category_Count(Broker_Category, Broker_Category_Id, intGUID)
    End Function
    ''' <summary>
    ''' Reads and writes brokerId, the same field as Id. CreateBroker fills it from the Broker_id
    ''' column.
    ''' </summary>
    Public Property Broker_id() As Integer
        Get
            Return brokerId
        End Get
        Set(ByVal value As Integer)
            brokerId = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes brokerName, the same field as Name.
    ''' </summary>
    Public Property Broker_Name() As String
        Get
            Return brokerName
        End Get
        Set(ByVal value As String)
            brokerName = value
        End Set
    End Property

    ''' <summary>
    ''' Id and Name are Broker_id and Broker_Name under the names the lists of the front end bind to.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return brokerId
        End Get
        Set(ByVal value As Integer)
            brokerId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return brokerName
        End Get
        Set(ByVal value As String)
            brokerName = value
        End Set
    End Property

    Public Property Broker_PH() As String
        Get
            Return brokerPH
        End Get
        Set(ByVal value As String)
            brokerPH = value
        End Set
    End Property

    Public Property Broker_Address() As String
        Get
            Return brokerAddress
        End Get
        Set(ByVal value As String)
            brokerAddress = value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return bfax
        End Get
        Set(ByVal value As String)
            bfax = value
        End Set
    End Property

    Public Property email() As String
        Get
            Return bemail
        End Get
        Set(ByVal value As String)
            bemail = value
        End Set
    End Property

    Public Property Agency() As String
        Get
            Return bagency
        End Get
        Set(ByVal value As String)
            bagency = value
        End Set
    End Property

    Public Property Status() As Integer
        Get
            Return bstatus
        End Get
        Set(ByVal value As Integer)
            bstatus = value
        End Set
    End Property

    Public Property Location_id() As Integer
        Get
            Return locationId
        End Get
        Set(ByVal value As Integer)
            locationId = value
        End Set
    End Property

    ''' <summary>
    ''' The tree id is kept as a String, not a number. GetBrokersList fills it from the Tree_ID
    ''' column.
    ''' </summary>
    Public Property Tree_Id() As String
        Get
            Return treeId
        End Get
        Set(ByVal value As String)
            treeId = value
        End Set
    End Property

    ''' <summary>
    ''' Set from the Parent_Id column when the list is built. Otherwise it stays 0.
    ''' </summary>
    Public Property Parent_Id() As Integer
        Get
            Return parentId
        End Get
        Set(ByVal value As Integer)
            parentId = value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as assigned. This class computes nothing from the commission values.
    ''' </summary>
    Public Property DirectSaleCommission() As Decimal
        Get
            Return bdirectSaleCommission
        End Get
        Set(ByVal value As Decimal)
            bdirectSaleCommission = value
        End Set
    End Property

    Public Property ChannelSaleCommission() As Decimal
        Get
            Return bchannelSaleCommission
        End Get
        Set(ByVal value As Decimal)
            bchannelSaleCommission = value
        End Set
    End Property

    Public Property SMEmployee_Id() As Integer
        Get
            Return smemployeeId
        End Get
        Set(ByVal value As Integer)
            smemployeeId = value
        End Set
    End Property

    ''' <summary>
    ''' Left at DateTime.MinValue unless assigned, because CreateBroker does not fill it.
    ''' </summary>
    Public Property Broker_Date() As DateTime
        Get
            Return brokerDate
        End Get
        Set(ByVal value As DateTime)
            brokerDate = value
        End Set
    End Property

    Public Property SOEnquiry_Id() As Integer
        Get
            Return soenquiryId
        End Get
        Set(ByVal value As Integer)
            soenquiryId = value
        End Set
    End Property

    Public Property Source_id() As Integer
        Get
            Return sourceId
        End Get
        Set(ByVal value As Integer)
            sourceId = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return bcode
        End Get
        Set(ByVal value As String)
            bcode = value
        End Set
    End Property

    Public Property Broker_Category_id() As Integer
        Get
            Return brokerCategoryId
        End Get
        Set(ByVal value As Integer)
            brokerCategoryId = value
        End Set
    End Property

    Public Property Broker_Level_id() As Integer
        Get
            Return brokerLevelId
        End Get
        Set(ByVal value As Integer)
            brokerLevelId = value
        End Set
    End Property

    Public Property Spouse_Name() As String
        Get
            Return spouseName
        End Get
        Set(ByVal value As String)
            spouseName = value
        End Set
    End Property

    Public Property Fathers_Name() As String
        Get
            Return fathersName
        End Get
        Set(ByVal value As String)
            fathersName = value
        End Set
    End Property

    ''' <summary>
    ''' Left at DateTime.MinValue unless assigned. A caller cannot tell that default from a real
    ''' date.
    ''' </summary>
    Public Property DOB() As DateTime
        Get
            Return bdob
        End Get
        Set(ByVal value As DateTime)
            bdob = value
        End Set
    End Property

    Public Property Marital_Status() As String
        Get
            Return maritalStatus
        End Get
        Set(ByVal value As String)
            maritalStatus = value
        End Set
    End Property

    Public Property Photo() As String
        Get
            Return bphoto
        End Get
        Set(ByVal value As String)
            bphoto = value
        End Set
    End Property

    Public Property PAN_Number() As String
        Get
            Return panNumber
        End Get
        Set(ByVal value As String)
            panNumber = value
        End Set
    End Property

    Public Property Gender() As String
        Get
            Return bgender
        End Get
        Set(ByVal value As String)
            bgender = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer id that starts at 0, like the other id properties.
    ''' </summary>
    Public Property SelfEmployee_Id() As Integer
        Get
            Return selfEmployeeId
        End Get
        Set(ByVal value As Integer)
            selfEmployeeId = value
        End Set
    End Property

    Public Property City_Id() As Integer
        Get
            Return cityId
        End Get
        Set(ByVal value As Integer)
            cityId = value
        End Set
    End Property

End Class
