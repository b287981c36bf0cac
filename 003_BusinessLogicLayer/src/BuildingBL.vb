' Passes building operations to a BuildingDL held for the life of the object and keeps loaded data
' in two properties. The constructor with project, building and GUID loads BuildingEntity at once,
' while the parameterless one starts with a blank Building. GetBuildingList stores its result in
' BuildingListEntity instead of returning it, so callers read that property after the call.
Imports EntityFramework
Imports DataAccessLayer

Public Class BuildingBL

    ''' <summary>
    ''' Set by both constructors and used by every building method, so each instance works through a
    ''' single data-access object.
    ''' </summary>
    Dim mobjBuildingDL As BuildingDL
    Property BuildingEntity() As Building
    Property BuildingListEntity() As List(Of Building)

    ''' <summary>
    ''' The lookup runs during construction, so a failed query surfaces from New itself.
    ''' </summary>
    Public Sub New(ByVal intProjectNumber As Integer, ByVal intBuildingID As Integer, ByVal intGUID As Integer)
        mobjBuildingDL = New BuildingDL
        Me.BuildingEntity = mobjBuildingDL.GetBuildingEntity(intProjectNumber, intBuildingID, intGUID)
    End Sub

    Public Sub New()
        Me.BuildingEntity = New Building()
        mobjBuildingDL = New BuildingDL
    End Sub

    Function InsertUpdateBuilding(ByVal objBuilding As Building) As Integer
        Return mobjBuildingDL.InsertUpdateBuilding(objBuilding)

    End Function

#Region "Is Building already used or not"
    Function IsBuildingUsed(ByVal intBuildingId As Integer) As DataTable
        Return mobjBuildingDL.IsBuildingUsed(intBuildingId)
    End Function
#End Region

    ''' <summary>
    ''' True when the lookup returns at least one row. The project and building numbers go to the
    ''' query unchanged.
    ''' </summary>
    Function IsBuildingPresent(ByVal strBuildingName As String, ByVal intProjNo As Integer, ByVal intBuildingNo As Integer) As Boolean
        Dim dTable As DataTable = mobjBuildingDL.IsBuildingPresent(strBuildingName, intProjNo, intBuildingNo)
        If dTable.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Function DeleteBuilding(ByVal intBldgID As Integer) As Integer
        Return mobjBuildingDL.DeleteBuilding(intBldgID)
    End Function

    'Units of a building
    Public Function GetUnitList(ByVal BldgId As Integer) As List(Of Unit)
        ' A new SaleUnitDefinationDL on every call. The shared BuildingDL is not used here.
        Dim mobjSaleUnitDefinationDL As New SaleUnitDefinationDL
        Return mobjSaleUnitDefinationDL.GetUnitBuildingWise(BldgId)
    End Function

    'Wings of a building
    Public Function GetWingList(ByVal intBldgID As Integer) As List(Of Wing)
        Dim mobjWingDL As New WingDL
        Return mobjWingDL.GetWingList(intBldgID)
    End Function

    ''' <summary>
    ''' Replaces BuildingListEntity on every call, so earlier results are lost.
    ''' </summary>
    Sub GetBuildingList(ByVal Projno As Integer, ByVal intGUID As Integer)
        BuildingListEntity = mobjBuildingDL.GetBuildingList(Projno, intGUID)
    End Sub

    Public Function GetBuildingType() As DataTable
        Return mobjBuildingDL.GetBuildingType()
    End Function

    Function GetBuilding(ByVal intBuildingId As Integer, ByVal intProjectId As Integer, ByVal intPageIndex As Integer, ByVal intPagesize As Integer) As DataSet
        Return mobjBuildingDL.GetBuilding(intBuildingId, intProjectId, intPageIndex, intPagesize)
    End Function

End Class
