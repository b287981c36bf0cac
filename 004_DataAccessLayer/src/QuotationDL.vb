Imports EntityFramework

''' <summary>
''' Quotations of a unit for an enquiry: the masters and price lists they are made from, the
''' quotation itself and its payment schedule rows.
''' </summary>
Public Class QuotationDL
    ''' <summary>
    ''' One SqlHelper per instance, shared by every method of the class.
    ''' </summary>
    Dim objSqlHelper As New SqlHelper

    ''' <summary>
    ''' Returns every result set of the master-data procedure for the enquiry and unit, so callers
    ''' pick tables by index.
    ''' </summary>
    Public Function LoadMasterData(ByVal intEnqId As Integer, ByVal intUnitNo As Integer, ByVal intGUID As Integer) As DataSet
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Enquiry_Id", intEnqId)
        objParams.Add("@Unit_No", intUnitNo)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetQuotationMasterData", objParams)
    End Function

    Public Function GetPriceListUnitCategoryWise(ByVal intUnitCategroyID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@UnitCat_Id", intUnitCategroyID)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetPriceListUnitCategoryWise", objParams).Tables(0)
    End Function

    Public Function GetPriceListRateDetails(ByVal intPLHID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@PLH_Id", intPLHID)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetPriceListRateDetails", objParams).Tables(0)
    End Function

    Public Function GetPayTypes() As DataTable
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetPayTypes").Tables(0)
    End Function

    Public Function GetPSTDetsilsforQuotation(ByVal intPSTID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@PST_Id", intPSTID)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetPSTDetailsForQuotation", objParams).Tables(0)
    End Function

    Public Function GetOtherChargeDetsilsforQuotation(ByVal intOCTemplateID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@OCT_Id", intOCTemplateID)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetOtherChargeDetailsForQuotation", objParams).Tables(0)
    End Function

    ''' <summary>
    ''' Returns the id of the new quotation.
    ''' </summary>
    Public Function InsertQuotation(ByVal objQuotation As Quotation) As Integer
        Dim objParams As New Dictionary(Of String, Object)
        ' Starts at 0 and is also named in lstOutParams, so the procedure can fill it as an output
        ' parameter.
        objParams.Add("@Quotation_Id", 0)
        objParams.Add("@Enquiry_Id", objQuotation.EnquiryID)
        objParams.Add("@Unit_Id", objQuotation.UnitID)
        objParams.Add("@Quotation_Date", objQuotation.Quotation_Date)
        objParams.Add("@Price_List_Id", objQuotation.Price_List_ID)
        objParams.Add("@PST_Id", objQuotation.PST_ID)
        objParams.Add("@OCT_Id", objQuotation.OCT_ID)
        ' The four area, applicability, rate and discount sets, along with the aggregate and
        ' government values, are passed exactly as the caller computed them; nothing is derived
        ' here.
        objParams.Add("@Area1", objQuotation.Area1)
        objParams.Add("@Area2", objQuotation.Area2)
        objParams.Add("@Area3", objQuotation.Area3)
        objParams.Add("@Area4", objQuotation.Area4)
        objParams.Add("@Area1_Applicable", objQuotation.Area1_Applicable)
        objParams.Add("@Area2_Applicable", objQuotation.Area2_Applicable)
        objParams.Add("@Area3_Applicable", objQuotation.Area3_Applicable)
        objParams.Add("@Area4_Applicable", objQuotation.Area4_Applicable)
        objParams.Add("@Rate1", objQuotation.Rate1)
        objParams.Add("@Rate2", objQuotation.Rate2)
        objParams.Add("@Rate3", objQuotation.Rate3)
        objParams.Add("@Rate4", objQuotation.Rate4)
        objParams.Add("@Discount1", objQuotation.Discount1)
        objParams.Add("@Discount2", objQuotation.Discount2)
        objParams.Add("@Discount3", objQuotation.Discount3)
        objParams.Add("@Discount4", objQuotation.Discount4)
        objParams.Add("@Agg_Value", objQuotation.Agg_Value)
        objParams.Add("@Government_Rate", objQuotation.Government_Rate)
        objParams.Add("@Government_Value", objQuotation.Government_Value)
        objParams.Add("@Remark", objQuotation.Remark)
        objParams.Add("@Status", objQuotation.Status)
        objParams.Add("@UserName", objQuotation.UserName)
        objParams.Add("@HostName", objQuotation.HostName)
        Dim lstOutParams As New List(Of String)
        lstOutParams.Add("@Quotation_Id")
        objSqlHelper.ExecuteStoredProcedure("SP_Web_Quotation_Insert", objParams, lstOutParams)
        ' The new id is read back from the dictionary after the call, not taken from
        ' ExecuteStoredProcedure's return, so this relies on the helper writing output values into
        ' objParams; if it does not, the initial 0 is returned. The Object is converted implicitly
        ' to Integer.
        Return objParams("@Quotation_Id")
    End Function

    ''' <summary>
    ''' Adds one payment schedule row to the quotation.
    ''' </summary>
    Public Function InsertQuotationPS(ByVal objQuotation As Quotation) As Integer
        ' Each call adds one schedule row linked by objQuotation.QuotationID, so that id must
        ' already be set, for example from the value InsertQuotation returned.
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Quotation_Id", objQuotation.QuotationID)
        objParams.Add("@Installment_Id", objQuotation.InstallmentID)
        objParams.Add("@IsSchedule", objQuotation.IsSchedule)
        objParams.Add("@Payment_Type", objQuotation.PaymentType)
        objParams.Add("@Payment_Date", objQuotation.PaymentDate)
        objParams.Add("@Task_No", objQuotation.TaskNo)
        objParams.Add("@Remarks", objQuotation.Remarks)
        objParams.Add("@Amount", objQuotation.Amount)
        ' The helper's return value is converted implicitly to the Integer result.
        Return objSqlHelper.ExecuteStoredProcedure("SP_Web_QuotationPS_Insert", objParams, Nothing)
    End Function

    Public Function QuotationPSRowDelete(ByVal intInstallmentId As Integer, ByVal intIsSchedule As Integer, ByVal intQuotationId As Integer) As Integer
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Installment_Id", intInstallmentId)
        objParams.Add("@IsSchedule", intIsSchedule)
        objParams.Add("@Quotation_Id", intQuotationId)
        Return objSqlHelper.ExecuteStoredProcedure("SP_Web_QuotationPS_Delete", objParams, Nothing)
    End Function

    ''' <summary>
    ''' Returns every result set of the quotation details procedure for the given quotation id.
    ''' </summary>
    Public Function GetQuotationDetails(ByVal intQuotatinNo As Integer, ByVal intGUID As Integer) As DataSet
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Quotation_Id", intQuotatinNo)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetQuotationDetails", objParams)
    End Function

    ''' <summary>
    ''' Looks up quotations by enquiry; the caller reads the id from the first table, which may be
    ''' empty.
    ''' </summary>
    Public Function GetQuotationId(ByVal intEnquiryId As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Enquiry_Id", intEnquiryId)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetQuotationId", objParams).Tables(0)
    End Function
End Class
