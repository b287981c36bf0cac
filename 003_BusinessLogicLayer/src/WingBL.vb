' Passes wing operations straight to one WingDL created per instance and returns its results
' unchanged.
Imports DataAccessLayer
Imports System.Collections.Generic

Public Class WingBL

    Dim mobjWingDL As WingDL

#Region "Properties"
    Public Property WingEntity() As EntityFramework.Wing
#End Region


    Public Sub New()
        mobjWingDL = New WingDL
        ' WingEntity starts as a new empty Wing, while InsertUpdateWing takes its Wing as an
        ' argument rather than reading this property.
        WingEntity = New EntityFramework.Wing
    End Sub


    Public Function InsertUpdateWing(ByVal objWingEntity As EntityFramework.Wing) As Integer
        Return mobjWingDL.InsertUpdateWing(objWingEntity)
    End Function

    Public Function DeleteWing(ByVal intWingNumber As Integer) As Integer
        Return mobjWingDL.DeleteWing(intWingNumber)
    End Function


    ''' <summary>
    ''' Paging values go to WingDL unchanged, so their base and meaning follow its rules.
    ''' </summary>
    Public Function GetWings(ByVal intBldgId As Integer, ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return mobjWingDL.GetWings(intBldgId, intPageIndex, intPageSize)
    End Function

    ''' <summary>
    ''' Units are looked up by wing number and project number together.
    ''' </summary>
    Public Function GetUnitList(ByVal intWingno As Integer, ByVal intProjectno As Integer) As List(Of EntityFramework.Unit)
        Return mobjWingDL.GetUnitList(intWingno, intProjectno)
    End Function

    Public Function GetWingListProjectWise(ByVal intProjno As Integer) As List(Of EntityFramework.Wing)
        Return mobjWingDL.GetWingListProjectWise(intProjno)
    End Function

    Public Function GetWingList(ByVal intBldgID As Integer) As List(Of EntityFramework.Wing)
        Return mobjWingDL.GetWingList(intBldgID)
    End Function

End Class
