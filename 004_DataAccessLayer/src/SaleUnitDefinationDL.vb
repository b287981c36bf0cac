' Handles data access for sale units, unit categories and their remarks, with each public method
' mapping to one stored procedure. Methods fill a parameter dictionary and pass it to one shared
' SqlHelper. Writes return the Integer from ExecuteStoredProcedure, and most reads return the
' first table of GetMultipleResultSets. The unit-list readers turn each row into an
' EntityFramework.Unit through CreateUnit or CreateUnitWingwise. Instance state matters:
' SaveRemarkDetail and GetRemarkDetail remember their entity, and DeleteRemark uses that entity
' later. DeleteRemark should therefore follow one of them on the same instance; if it runs first,
' it uses the RefrenceID of a freshly constructed entity.
Imports System.Data.SqlClient
Imports Infrastructure

Public Class SaleUnitDefinationDL
    ''' <summary>
    ''' One helper is created per instance and used by every method below.
    ''' </summary>
    Dim objDataAccessLayer As New SqlHelper()
    ''' <summary>
    ''' Only DeleteRemark reads this field. It takes its reference id from here, not from an
    ''' argument: the unit whose remarks were last saved or read.
    ''' </summary>
    Dim SaleUnitDefinationEntity As New EntityFramework.SaleUnitDefination()

#Region "MASTER DETAILS PRIVATE METHODS"
    ''' <summary>
    ''' Maps one unit row in column order. Columns read with CInt, CDbl or CStr must not be null, or
    ''' the conversion throws. Only the category and the sale and customer columns are guarded.
    ''' </summary>
    Private Function CreateUnit(ByVal eachRow As DataRow) As EntityFramework.Unit
        Dim objUnit As New EntityFramework.Unit()

        objUnit.UnitID = CInt(eachRow("Iunitno"))
        objUnit.UnitNoOrName = CStr(eachRow("Unitno"))
        objUnit.ProjectNumber = CInt(eachRow("projno"))
        objUnit.UnitTypeNo = CInt(eachRow("Unittypeno"))
        objUnit.BuildingID = CInt(eachRow("Buildno"))
        objUnit.Floor = CInt(eachRow("Floor"))
        objUnit.Area1 = CDbl(eachRow("Area_1"))
        objUnit.Area2 = CDbl(eachRow("Area_2"))
        objUnit.Area3 = CDbl(eachRow("Area_3"))
        objUnit.Rate1 = CDbl(eachRow("Rate_1"))
        objUnit.Rate2 = CDbl(eachRow("Rate_2"))
        objUnit.Rate3 = CDbl(eachRow("Rate_3"))
        objUnit.Area4 = CDbl(eachRow("Area_4"))
        objUnit.Area5 = CDbl(eachRow("Area_5"))
        objUnit.Area6 = CDbl(eachRow("Area_6"))
        objUnit.Area7 = CDbl(eachRow("Area_7"))
        objUnit.Rate4 = CDbl(eachRow("Rate_4"))
        objUnit.Amenities = CStr(eachRow("Amenities"))
        objUnit.Tag = CInt(eachRow("Tag"))
        objUnit.RoomsID = CInt(eachRow("Rooms_Id"))
        objUnit.CarpetArea = CDbl(eachRow("Carpet_Area"))
        objUnit.WingNo = CInt(eachRow("wingno"))
        objUnit.DisplaysEqNo = CInt(eachRow("DISPLAYSEQNO"))
        ' A null category maps to 0 here, as in CreateUnitWingwise.
        If Not IsDBNull(eachRow("UnitCat_Id")) Then
            objUnit.UnitCategoryID = CInt(eachRow("UnitCat_Id"))
        Else
            objUnit.UnitCategoryID = 0
        End If

        objUnit.UnitStatus = CInt(eachRow("Unit_Status"))
        objUnit.SanctionStatus = CInt(eachRow("Sanction_Status"))
        ' IIf evaluates both branches and returns Object, so a null saleStatus becomes 0 and a
        ' value such as 2 passes through. The result is then converted implicitly to the property
        ' type.
        objUnit.UnitSaleStatus = IIf(IsDBNull(eachRow("saleStatus")), 0, eachRow("saleStatus"))
        ' A null customerName becomes an empty string, so an unsold unit carries "" rather than
        ' Nothing.
        objUnit.CustomerName = IIf(IsDBNull(eachRow("customerName")), "", eachRow("customerName"))
        objUnit.SaleId = IIf(IsDBNull(eachRow("saleID")), 0, eachRow("saleID"))
        objUnit.CustomerId = IIf(IsDBNull(eachRow("customer_ID")), 0, eachRow("customer_ID"))
        objUnit.CustTypeId = IIf(IsDBNull(eachRow("CustType_id")), 0, eachRow("CustType_id"))
        Return objUnit
    End Function

    ''' <summary>
    ''' Same mapping as CreateUnit; a null category becomes 0 here too.
    ''' </summary>
    Private Function CreateUnitWingwise(ByVal eachRow As DataRow) As EntityFramework.Unit
        Dim objUnit As New EntityFramework.Unit()

        objUnit.UnitID = CInt(eachRow("Iunitno"))
        objUnit.UnitNoOrName = CStr(eachRow("Unitno"))
        objUnit.ProjectNumber = CInt(eachRow("projno"))
        objUnit.UnitTypeNo = CInt(eachRow("Unittypeno"))
        objUnit.BuildingID = CInt(eachRow("Buildno"))
        objUnit.Floor = CInt(eachRow("Floor"))
        objUnit.Area1 = CDbl(eachRow("Area_1"))
        objUnit.Area2 = CDbl(eachRow("Area_2"))
        objUnit.Area3 = CDbl(eachRow("Area_3"))
        objUnit.Rate1 = CDbl(eachRow("Rate_1"))
        objUnit.Rate2 = CDbl(eachRow("Rate_2"))
        objUnit.Rate3 = CDbl(eachRow("Rate_3"))
        objUnit.Area4 = CDbl(eachRow("Area_4"))
        objUnit.Area5 = CDbl(eachRow("Area_5"))
        objUnit.Area6 = CDbl(eachRow("Area_6"))
        objUnit.Area7 = CDbl(eachRow("Area_7"))
        objUnit.Rate4 = CDbl(eachRow("Rate_4"))
        objUnit.Amenities = CStr(eachRow("Amenities"))
        objUnit.Tag = CInt(eachRow("Tag"))
        objUnit.RoomsID = CInt(eachRow("Rooms_Id"))
        objUnit.CarpetArea = CDbl(eachRow("Carpet_Area"))
        objUnit.WingNo = CInt(eachRow("wingno"))
        objUnit.DisplaysEqNo = CInt(eachRow("DISPLAYSEQNO"))
        ' IIf reads the column in both cases; for a null it yields 0, the same result as the If
        ' block in CreateUnit.
        objUnit.UnitCategoryID = IIf(IsDBNull(eachRow("UnitCat_Id")), 0, eachRow("UnitCat_Id"))
        objUnit.UnitStatus = CInt(eachRow("Unit_Status"))
        objUnit.SanctionStatus = CInt(eachRow("Sanction_Status"))
        objUnit.UnitSaleStatus = IIf(IsDBNull(eachRow("saleStatus")), 0, eachRow("saleStatus"))
        objUnit.CustomerName = IIf(IsDBNull(eachRow("customerName")), "", eachRow("customerName"))
        objUnit.SaleId = IIf(IsDBNull(eachRow("saleID")), 0, eachRow("saleID"))
        objUnit.CustomerId = IIf(IsDBNull(eachRow("customer_ID")), 0, eachRow("customer_ID"))
        objUnit.CustTypeId = IIf(IsDBNull(eachRow("CustType_id")), 0, eachRow("CustType_id"))
        Return objUnit
    End Function
#End Region

#Region "Functions of Unit and Unit Category"
    Public Function InsertUpdateUnit(ByVal objSalesUnitEntity As EntityFramework.SaleUnitDefination) As Integer
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@Iunitno", objSalesUnitEntity.Iunitno)
        dictParam.Add("@Projno", objSalesUnitEntity.ProjectNo)
        dictParam.Add("@Unittypeno", objSalesUnitEntity.UnitTypeNo)
        dictParam.Add("@Unitno", objSalesUnitEntity.UnitNo)
        dictParam.Add("@Buildno", objSalesUnitEntity.BuildNo)
        dictParam.Add("@Floor", objSalesUnitEntity.Floor)
        dictParam.Add("@Amenities", objSalesUnitEntity.Amenities)
        dictParam.Add("@Tag", objSalesUnitEntity.Tag)
        dictParam.Add("@Rooms_Id", objSalesUnitEntity.RoomsId)
        dictParam.Add("@Carpet", objSalesUnitEntity.Carpet)
        dictParam.Add("@wingNO", objSalesUnitEntity.wingNO)
        dictParam.Add("@UnitCat_Id", objSalesUnitEntity.UnitCatId)
        dictParam.Add("@Unit_Status", objSalesUnitEntity.UnitStatus)
        dictParam.Add("@Sanction_Status", objSalesUnitEntity.SanctionStatus)
        dictParam.Add("@Area_1", objSalesUnitEntity.Area_1)
        dictParam.Add("@Rate_1", objSalesUnitEntity.Rate_1)
        dictParam.Add("@Area_2", objSalesUnitEntity.Area_2)
        dictParam.Add("@Rate_2", objSalesUnitEntity.Rate_2)
        dictParam.Add("@Area_3", objSalesUnitEntity.Area_3)
        dictParam.Add("@Rate_3", objSalesUnitEntity.Rate_3)
        dictParam.Add("@Area_4", objSalesUnitEntity.Area_4)
        dictParam.Add("@Area_5", objSalesUnitEntity.Area_5)
        dictParam.Add("@Area_6", objSalesUnitEntity.Area_6)
        dictParam.Add("@Area_7", objSalesUnitEntity.Area_7)
        dictParam.Add("@Rate_4", objSalesUnitEntity.Rate_4)

        Dim strStoredProcName As String = "SP_Unit_Insertupdate"
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcName, dictParam, Nothing)
    End Function

    ''' <summary>
    ''' Saves a category with its seven areas, amenities, remark and status.
    ''' </summary>
    Public Function InsertUpdateUnitCategory(ByVal objSalesUnit As EntityFramework.SaleUnitDefination) As Integer
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@UnitCat_No", objSalesUnit.UnitCatId)
        dictParam.Add("@UnitCat_Name", objSalesUnit.UnitCategoryName)
        dictParam.Add("@Buildno", objSalesUnit.BuildNo)
        dictParam.Add("@Area_1", objSalesUnit.Area_1)
        dictParam.Add("@Area_2", objSalesUnit.Area_2)
        dictParam.Add("@Area_3", objSalesUnit.Area_3)
        dictParam.Add("@Area_4", objSalesUnit.Area_4)
        dictParam.Add("@Area_5", objSalesUnit.Area_5)
        dictParam.Add("@Area_6", objSalesUnit.Area_6)
        dictParam.Add("@Area_7", objSalesUnit.Area_7)
        dictParam.Add("@Amenities", objSalesUnit.Amenities)
        dictParam.Add("@Remark", objSalesUnit.Remark)
        dictParam.Add("@Status", objSalesUnit.status)
        ' The entry date is the application's local clock at the moment of the call, not a value
        ' from the entity.
        dictParam.Add("@Entry_Date", Now())
        dictParam.Add("@User_Name", objSalesUnit.useName)
        ' The company name is always sent as an empty string.
        dictParam.Add("@Comp_Name", "")

        Dim strStoredProcName As String = "Sp_UnitCategory_InsertUpdate"
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcName, dictParam, Nothing)
    End Function

    ''' <summary>
    ''' Saves one remark, keyed by RemarkId and RefrenceID.
    ''' </summary>
    Public Function SaveRemarkDetail(ByVal objSalesUnit As EntityFramework.SaleUnitDefination) As Integer
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@REMARK_ID", objSalesUnit.RemarkId)
        dictParam.Add("@REF_ID", objSalesUnit.RefrenceID)
        dictParam.Add("@REMARK", objSalesUnit.Remark)
        ' The entity is recorded before the procedure runs, so a later DeleteRemark targets this
        ' RefrenceID even if the save fails.
        SaleUnitDefinationEntity = objSalesUnit
        Dim strStoredProcName As String = "SP_RemarkDetails_InsertUpdate"
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcName, dictParam, Nothing)
    End Function

    ''' <summary>
    ''' Reads remarks by type and reference id and returns only the first result set. Tables(0)
    ''' throws if the procedure returns no table.
    ''' </summary>
    Public Function GetRemarkDetail(ByVal objSalesUnit As EntityFramework.SaleUnitDefination) As DataTable
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@Remark_Type", objSalesUnit.RemarkType)
        dictParam.Add("@Ref_Id", objSalesUnit.RefrenceID)
        ' Remembered for DeleteRemark in the same way as in SaveRemarkDetail.
        SaleUnitDefinationEntity = objSalesUnit
        Dim strStoredProcName As String = "Sp_GetRemarkDetails"
        Return objDataAccessLayer.GetMultipleResultSets(strStoredProcName, dictParam).Tables(0)
    End Function


    ''' <summary>
    ''' Returns the first table of categories filtered by building number and category number.
    ''' </summary>
    Public Function GetUnitCategory(ByVal intBuildingNo As Integer, ByVal intUnitCategory As Integer) As DataTable
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@buildingNo", intBuildingNo)
        dictParam.Add("@unitCategory", intUnitCategory)
        Dim strStoredProcName As String = "SP_GetUnitCategory"
        Return objDataAccessLayer.GetMultipleResultSets(strStoredProcName, dictParam).Tables(0)
    End Function

    ''' <summary>
    ''' Takes no argument. The reference id comes from the SaleUnitDefinationEntity field, so this
    ''' deletes the remarks of the unit whose remarks were last saved or read.
    ''' </summary>
    Public Function DeleteRemark() As Integer
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@REF_ID", SaleUnitDefinationEntity.RefrenceID)
        Dim strStoredProcName As String = "SP_Remark_Details_Delete"
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcName, dictParam, Nothing)
    End Function

    ''' <summary>
    ''' Deletes one unit by its Iunitno; the return value is whatever ExecuteStoredProcedure
    ''' reports.
    ''' </summary>
    Public Function DeleteUnit(ByVal intUnitId As Integer) As Integer
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@Iunitno", intUnitId)

        Dim strStoredprocName As String = "SP_Unit_Delete"
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredprocName, dictParam, Nothing)
    End Function

    ''' <summary>
    ''' Returns the first table for the caller to inspect. It does not turn the result into a
    ''' Boolean.
    ''' </summary>
    Public Function IsUnitUsed(ByVal intUnitId As Integer) As DataTable

        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@iunitNo", intUnitId)
        Dim strStoredprocName As String = "Sp_IsUnitUsed"
        Return objDataAccessLayer.GetMultipleResultSets(strStoredprocName, dictParam).Tables(0)

    End Function

    ''' <summary>
    ''' Builds one Unit per row, in the order the procedure returns them, through CreateUnit.
    ''' </summary>
    Public Function GetUnitBuildingWise(ByVal intBldgID As Integer) As List(Of EntityFramework.Unit)
        Dim listUnit As New List(Of EntityFramework.Unit)()

        Dim dtUnit As DataTable

        Dim dictParam As New Dictionary(Of String, Object)
        Dim strStoredprocName As String = "Sp_Web_GetUnitBuildingWise"

        dictParam.Add("@BuildNo", intBldgID)
        dtUnit = objDataAccessLayer.GetMultipleResultSets(strStoredprocName, dictParam).Tables(0)

        For Each eachRow As DataRow In dtUnit.Rows
            listUnit.Add(CreateUnit(eachRow))
        Next
        Return listUnit

    End Function

    ''' <summary>
    ''' Rows go through CreateUnitWingwise, so a null UnitCat_Id becomes 0. With no
    ''' rows the list is empty.
    ''' </summary>
    Public Function GetUnitWingWise(ByVal intWingNumber As Integer, ByVal intprojectno As Integer) As List(Of EntityFramework.Unit)
        Dim listUnit As New List(Of EntityFramework.Unit)()

        Dim dtUnit As DataTable

        Dim dictParam As New Dictionary(Of String, Object)
        Dim strStoredprocName As String = "Sp_Web_GetUnitWingWise"

        dictParam.Add("@WingNo", intWingNumber)
        dictParam.Add("@ProjectNo", intprojectno)
        dtUnit = objDataAccessLayer.GetMultipleResultSets(strStoredprocName, dictParam).Tables(0)

        ' The loop runs only when a table came back, leaving the list empty otherwise.
        If Not dtUnit Is Nothing Then
            For Each eachRow As DataRow In dtUnit.Rows
                listUnit.Add(CreateUnitWingwise(eachRow))
            Next
        End If

        Return listUnit

    End Function

    ''' <summary>
    ''' The caller's dictionary is passed straight to the procedure, so it must already contain the
    ''' parameter names Sp_GetUnitProjectWise expects.
    ''' </summary>
    Public Function GetUnitProjectWise(ByVal params As Dictionary(Of String, Object)) As List(Of EntityFramework.Unit)
        Dim dtUnit As DataTable

        Dim strStoredprocName As String = "Sp_GetUnitProjectWise"

        dtUnit = objDataAccessLayer.GetMultipleResultSets(strStoredprocName, params).Tables(0)

        Dim listUnit As New List(Of EntityFramework.Unit)()

        If Not dtUnit Is Nothing Then
            For Each eachRow As DataRow In dtUnit.Rows
                listUnit.Add(CreateUnit(eachRow))
            Next
        End If
        Return listUnit
    End Function


    ''' <summary>
    ''' Same result as GetUnitBuildingWise, called with the same building id.
    ''' </summary>
    Public Function GetBuildingUnitList(ByVal intBuildingID As Integer) As List(Of EntityFramework.Unit)
        Return GetUnitBuildingWise(intBuildingID)
    End Function

#End Region

    ''' <summary>
    ''' Returns every result set from SP_GetMasterUnit, not just the first, so the caller picks
    ''' tables by position.
    ''' </summary>
    Public Function GetMasterData(ByVal buildingNo As Integer) As DataSet
        Dim strStoredProcName As String = "SP_GetMasterUnit"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@buildingNo", buildingNo)
        Return objDataAccessLayer.GetMultipleResultSets(strStoredProcName, params)
    End Function

    ''' <summary>
    ''' Unlike the other readers, this returns Nothing instead of throwing when there is no DataSet
    ''' or the DataSet has no tables.
    ''' </summary>
    Public Function GetUnit(ByVal intProjectId As Integer, ByVal intBuildingNo As Integer, ByVal intUnitId As Integer) As DataTable
        Dim params As New Dictionary(Of String, Object)
        params.Add("@projNo", intProjectId)
        params.Add("@BuildNo", intBuildingNo)
        params.Add("@iUnitNo", intUnitId)

        Dim strStoredProcName As String = "Sp_GetUnit"
        Dim ds As New DataSet()
        ds = objDataAccessLayer.GetMultipleResultSets(strStoredProcName, params)
        If (Not ds Is Nothing) Then
            If (ds.Tables.Count > 0) Then
                Return ds.Tables(0)
            Else
                Return Nothing
            End If

        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Same result as GetUnitWingWise, including the empty list when there are no rows.
    ''' </summary>
    Public Function GetWingUnitList(ByVal intWingNumber As Integer, ByVal intprojectno As Integer) As List(Of EntityFramework.Unit)
        Return GetUnitWingWise(intWingNumber, intprojectno)
    End Function
    ''' <summary>
    ''' The four flag strings are passed to the procedure unchanged alongside the category and sale
    ''' ids.
    ''' </summary>
    Public Function updateSoldAndUnsoldUnit(ByVal intUnitCategory As Integer, ByVal intSaleId As Integer, ByVal flagArea As String, ByVal flagAgreement As String, ByVal flagReallocatePS As String, ByVal flagReallocateRec As String) As Integer
        Dim params As New Dictionary(Of String, Object)
        params.Add("@unitCategory", intUnitCategory)
        params.Add("@saleId", intSaleId)
        params.Add("@flagArea", flagArea)
        params.Add("@flagAgreement", flagAgreement)
        params.Add("@flagReallocatePS", flagReallocatePS)
        params.Add("@flagReallocateRec", flagReallocateRec)
        Dim strStoredProcName As String = "SP_updateSoldAndUnsoldUnit"
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcName, params, Nothing)

    End Function

    Public Function DeleteUnitCategory(ByVal intUnitCatId As Integer) As Integer
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@UnitCat_No", intUnitCatId)
        Dim strStoredprocName As String = "Sp_UnitCategory_Delete"
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredprocName, dictParam, Nothing)
    End Function

    ''' <summary>
    ''' Returns the first table for the caller to decide whether the category is still referenced.
    ''' </summary>
    Public Function UnitCategoryIsUsed(ByVal intUnitCatId As Integer) As DataTable
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@unitCategory", intUnitCatId)
        Dim strStoredprocName As String = "SP_UnitCategoryIsUsed"
        Return objDataAccessLayer.GetMultipleResultSets(strStoredprocName, dictParam).Tables(0)
    End Function

    ''' <summary>
    ''' Checks a category by name, number and building together. Returns the first table rather than
    ''' a Boolean, leaving the caller to interpret its rows.
    ''' </summary>
    Public Function IsUnitCategoryPresent(strUnitCatName As String, intUnitcatNo As Integer, intBuildingNo As Integer) As DataTable
        Dim dictParam As New Dictionary(Of String, Object)
        dictParam.Add("@UnitCatName", strUnitCatName)
        dictParam.Add("@UnitcatNo", intUnitcatNo)
        dictParam.Add("@Buildno", intBuildingNo)
        Dim strSPName As String = "Sp_IsUnitCategoryPresent"
        Return objDataAccessLayer.GetMultipleResultSets(strSPName, dictParam).Tables(0)
    End Function

End Class
