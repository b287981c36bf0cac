' Serves a set of secondary master lists through one MasterotherinfoDL field. DeleteRecord and
' InsertUpdateRecord take an extra inttag, and GetAllMaster and CheckDelete take a type string,
' which the data layer receives unchanged with the ids. The Get_..._Count methods each forward a
' name, an id and intGUID to a matching data-layer count query. Nothing here validates or
' transforms values.
Imports System.Data.SqlClient
Imports DataAccessLayer
Imports System.Data
Public Class MasterotherinfoBL
    Dim objMasterinfoDL As MasterotherinfoDL = New MasterotherinfoDL

    ''' <summary>
    ''' The public name differs from the data layer's ShowAllRecord, and the DataSet comes back
    ''' unchanged.
    ''' </summary>
    Public Function ShowAll(ByVal intGUID As Integer) As DataSet

        Return objMasterinfoDL.ShowAllRecord(intGUID)

    End Function
    ''' <summary>
    ''' Deletion takes inttag but no intGUID, unlike the listing and count methods.
    ''' </summary>
    Public Function DeleteRecord(ByVal intId As Integer, ByVal inttag As Integer) As Integer
        Return objMasterinfoDL.DeleteRecord(intId, inttag)


    End Function
    ''' <summary>
    ''' All thirteen arguments go to the data layer in the same order. strCreatedBy and
    ''' dtCreatedDate must come from the caller, because nothing here fills them in.
    ''' </summary>
    Public Function InsertUpdateRecord(ByVal intId As Integer, ByVal intId2 As Integer, ByVal strDec1 As String, ByVal strDec2 As String, _
                                       ByVal strDec3 As String, ByVal strDec4 As String, ByVal strDec5 As String, _
                                       ByVal strDec6 As String, _
                                       ByVal strCreatedBy As String, ByVal dtCreatedDate As Date, _
                                       ByVal inttag As Integer, _
                                             ByVal intCityId As Integer, ByVal intGUID As Integer) As Integer


        Return objMasterinfoDL.InsertUpdateRecord(intId, intId2, strDec1, strDec2, strDec3, strDec4, strDec5, strDec6, strCreatedBy, dtCreatedDate, inttag, intCityId, intGUID)

    End Function

    Public Function GetAllMaster(ByVal intPageIndex As Integer, _
                            ByVal intPageSize As Integer, ByVal strType As String, ByVal intGUID As Integer) As DataSet
        Return objMasterinfoDL.GetAllMaster(intPageIndex, intPageSize, strType, intGUID)

    End Function


    ''' <summary>
    ''' id is a String here, although the other methods take integer ids; it reaches
    ''' CheckDeleteRecord unchanged.
    ''' </summary>
    Public Function CheckDelete(ByVal id As String, ByVal Type As String, ByVal intGUID As Integer) As DataTable
        Return objMasterinfoDL.CheckDeleteRecord(id, Type, intGUID)

    End Function


    ''' <summary>
    ''' Returns the city table for intGUID exactly as the data layer builds it.
    ''' </summary>
    Public Function GetAllCity(ByVal intGUID As Integer) As DataTable
        Return objMasterinfoDL.GetAllCity(intGUID)
    End Function


    ''' <summary>
    ''' Each count method forwards a name, its id and intGUID and returns the integer unchanged.
    ''' What is counted is decided entirely by the data-layer query.
    ''' </summary>
    Public Function Get_Area_Requirement_Count(ByVal Area_Requirement As String, ByVal AreaRequirement_Id As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_Area_Requirement_Count(Area_Requirement, AreaRequirement_Id, intGUID)
    End Function
    Public Function Get_Community_Count(ByVal Community As String, ByVal Community_Id As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_Community_Count(Community, Community_Id, intGUID)
    End Function
    Public Function Get_Enquiry_Source_Count(ByVal SourceEnquiry As String, ByVal SOEnquiry_Id As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_Enquiry_Source_Count(SourceEnquiry, SOEnquiry_Id, intGUID)
    End Function
    Public Function Get_Enquiry_Stage_Count(ByVal EnquiryStage As String, ByVal EnquiryStage_Id As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_Enquiry_Stage_Count(EnquiryStage, EnquiryStage_Id, intGUID)
    End Function
    Public Function Get_Funding_Count(ByVal FundingName As String, ByVal Funding_Id As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_Funding_Count(FundingName, Funding_Id, intGUID)
    End Function
    ''' <summary>
    ''' This is the only count with an extra argument: Parking_Type is passed between the id and
    ''' intGUID.
    ''' </summary>
    Public Function Get_Parking_Count(ByVal ParkingName As String, ByVal Parking_Id As Integer, ByVal Parking_Type As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_Parking_Count(ParkingName, Parking_Id, Parking_Type, intGUID)
    End Function
    Public Function Get_ParkingType_Count(ByVal ParkingTypeName As String, ByVal ParkingTypeId As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_ParkingType_Count(ParkingTypeName, ParkingTypeId, intGUID)
    End Function
   
    Public Function Get_ProspectGrade_Count(ByVal CustomerGrade As String, ByVal CustomerGrade_Id As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_ProspectGrade_Count(CustomerGrade, CustomerGrade_Id, intGUID)
    End Function
    Public Function Get_ProspectLocation_Count(ByVal ProspectLocation As String, ByVal ProspectLocationID As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_ProspectLocation_Count(ProspectLocation, ProspectLocationID, intGUID)
    End Function
    Public Function Get_FollowupMode_Count(ByVal FollowupMode As String, ByVal FollowupModeId As Integer, ByVal intGUID As Integer) As Integer
        Return objMasterinfoDL.Get_FollowupMode_Count(FollowupMode, FollowupModeId, intGUID)
    End Function

End Class
