' Carries a floor's numeric id and its name through two plain properties, where each getter
' returns exactly what its setter last stored, starting from 0 and Nothing.
Imports Microsoft.VisualBasic

Public Class Floor
    Private intFTID As Integer
    Private strFloor As String
    Private intFloorId As Integer
    Public Property FloorID() As Integer
        Get
            Return intFloorId
        End Get
        Set(ByVal value As Integer)
            intFloorId = value
        End Set
    End Property
    Public Property Floor() As String
        Get
            Return strFloor
        End Get
        Set(ByVal value As String)
            strFloor = value
        End Set
    End Property
End Class
