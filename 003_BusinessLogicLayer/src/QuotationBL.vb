' Passes quotation reads and writes straight through to the data layer: master data, price lists
' and their rates, pay types, PST and other-charge details, quotation inserts, PS row deletes and
' quotation lookups. Each method builds a fresh QuotationDL for that single call and returns its
' result unchanged, so no state is shared between calls and they can be made in any order.
Imports DataAccessLayer
Imports EntityFramework
Public Class QuotationBL

    Function LoadMasterData(ByVal intEnqId As Integer, ByVal intUnitNo As Integer, ByVal intGUID As Integer) As DataSet
        Dim objQuotationDL As New QuotationDL
        ' Assigning to the function name sets the return value, so the data layer's DataSet is
        ' handed back as is, with no checks or changes here.
        LoadMasterData = objQuotationDL.LoadMasterData(intEnqId, intUnitNo, intGUID)
    End Function

    Function GetPriceListUnitCategoryWise(ByVal intUnitCategroyID As Integer, ByVal intGUID As Integer) As System.Data.DataTable
        Dim objQuotationDL As New QuotationDL
        GetPriceListUnitCategoryWise = objQuotationDL.GetPriceListUnitCategoryWise(intUnitCategroyID, intGUID)
    End Function

    Function GetPriceListRateDetails(ByVal intPLHID As Integer, ByVal intGUID As Integer) As System.Data.DataTable
        Dim objQuotationDL As New QuotationDL
        GetPriceListRateDetails = objQuotationDL.GetPriceListRateDetails(intPLHID, intGUID)
    End Function


    Function GetPayTypes() As System.Data.DataTable
        Dim objQuotationDL As New QuotationDL
        GetPayTypes = objQuotationDL.GetPayTypes()
    End Function

    Function GetPSTDetsilsforQuotation(ByVal intPSTID As Integer, ByVal intGUID As Integer) As System.Data.DataTable
        Dim objQuotationDL As New QuotationDL
        GetPSTDetsilsforQuotation = objQuotationDL.GetPSTDetsilsforQuotation(intPSTID, intGUID)
    End Function

    ''' <summary>
    ''' The Integer comes straight from QuotationDL.InsertQuotation; its meaning is set there, not
    ''' here.
    ''' </summary>
    Function InsertQuotation(ByVal objQuotation As Quotation) As Integer
        Dim objQuotationDL As New QuotationDL
        InsertQuotation = objQuotationDL.InsertQuotation(objQuotation)
    End Function

    ''' <summary>
    ''' Takes the same Quotation object as InsertQuotation but sends it to the data layer's PS
    ''' insert.
    ''' </summary>
    Function InsertQuotationPS(ByVal objQuotation As Quotation) As Integer
        Dim objQuotationDL As New QuotationDL
        InsertQuotationPS = objQuotationDL.InsertQuotationPS(objQuotation)
    End Function
    Function GetOtherChargeDetsilsforQuotation(ByVal intOCTemplateID As Integer, ByVal intGUID As Integer) As System.Data.DataTable
        Dim objQuotationDL As New QuotationDL
        GetOtherChargeDetsilsforQuotation = objQuotationDL.GetOtherChargeDetsilsforQuotation(intOCTemplateID, intGUID)
    End Function
    ''' <summary>
    ''' The three ids are passed on in the same order they arrive, so callers must keep that order.
    ''' </summary>
    Function QuotationPSRowDelete(ByVal intInstallmentId As Integer, ByVal intIsSchedule As Integer, ByVal intQuotationId As Integer) As Integer
        dim objQuotationDL as new QuotationDL
        QuotationPSRowDelete = objQuotationDL.QuotationPSRowDelete(intInstallmentId ,intIsSchedule ,intQuotationId )
    End Function

    Function GetQuotationDetails(ByVal intQuotatinNo As Integer, ByVal intGUID As Integer) As System.Data.DataSet
        Dim objQuotationDL As New QuotationDL
        GetQuotationDetails = objQuotationDL.GetQuotationDetails(intQuotatinNo, intGUID)
    End Function
    ''' <summary>
    ''' Returns a DataTable rather than a single Integer, so callers read the id from its rows.
    ''' </summary>
    Function GetQuotationId(ByVal intEnquiryId As Integer, ByVal intGUID As Integer) As System.Data.DataTable
        Dim objQuotationDL As New QuotationDL
        GetQuotationId = objQuotationDL.GetQuotationId(intEnquiryId, intGUID)
    End Function
End Class
