' Gathers several unrelated id and description pairs (building type, floor, customer type and unit
' type) into one object with read/write properties. Each pair has its own backing fields, so
' setting one property never changes another, and a caller can fill only the pair it needs.
Imports Microsoft.VisualBasic

Public Class Master
    ''' <summary>
    ''' Integer ids start at 0 and string names at Nothing, so a pair that was never filled reads as
    ''' 0 with a null name.
    ''' </summary>
    Private intBuildingType As Integer
    Private strBuildingTypeDesc As String
    Private intFloorID As Integer
    Private strFloorName As String
    Private intCustTypeId As Integer
    Private strCustType As String
    Public Property BuildingTypeDesc As String
        Get
            Return strBuildingTypeDesc
        End Get
        Set(value As String)
            strBuildingTypeDesc = value
        End Set
    End Property
    Public Property BuildingType As Integer
        Get
            Return intBuildingType
        End Get
        Set(value As Integer)
            intBuildingType = value
        End Set
    End Property
    Public Property FloorName As String
        Get
            Return strFloorName
        End Get
        Set(value As String)
            strFloorName = value
        End Set
    End Property
    Public Property FloorID As Integer
        Get
            Return intFloorID
        End Get
        Set(value As Integer)
            intFloorID = value
        End Set
    End Property
    Public Property CustType As String
        Get
            Return strCustType
        End Get
        Set(value As String)
            strCustType = value
        End Set
    End Property
    Public Property CustTypeId As Integer
        Get
            Return intCustTypeId
        End Get
        Set(value As Integer)
            intCustTypeId = value
        End Set
    End Property
    Private intUnitTypeId As Integer
    Private strUnitTypeName As String
    Private strFloor As String
    ''' <summary>
    ''' UnitTypeName and UnitTypeId are declared after the other members but behave like the earlier
    ''' pairs, because member order does not affect the object.
    ''' </summary>
    Public Property UnitTypeName As String
        Get
            Return strUnitTypeName
        End Get
        Set(value As String)
            strUnitTypeName = value
        End Set
    End Property
    Public Property UnitTypeId As Integer
        Get
            Return intUnitTypeId
        End Get
        Set(value As Integer)
            intUnitTypeId = value
        End Set
    End Property
End Class
