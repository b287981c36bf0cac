' Reads and writes wing records through stored procedures run by a shared SqlHelper, and maps
' result rows into EntityFramework.Wing objects whose Units come from SaleUnitDefinationDL. The
' entity-based InsertUpdateWing turns a Wing into a parameter dictionary and hands it to the
' dictionary overload, which reads the new id back out of that dictionary. DeleteWing returns its
' status the same way. GetWingList runs the building-wise procedure once, then calls CreateWing
' for each row, which runs the same procedure again and rebuilds that wing.
Imports System.Data.SqlClient
Imports EntityFramework
Imports System.Collections.Generic

Public Class WingDL
    ''' <summary>
    ''' Created once in the constructor and used by every query and command in this class.
    ''' </summary>
    Private mobjSqlHelper As SqlHelper

#Region "LifeTime of Class"

    Public Sub New()
        mobjSqlHelper = New SqlHelper
    End Sub

#End Region

    ' *********************************************************************************
    ' InsertUpdate Wing This template as given below is used to insert and update records in table
    ' Specifed class name can be used to customize functionalities of insert and update
    ' Multiple insert and update functions can be defined 
    ' 
    ' Returns:      Integer
    ' Created on:   10/20/2012
    ' *********************************************************************************

    Public Function InsertUpdateWing(ByVal params As Dictionary(Of String, Object), ByVal outparams As List(Of String)) As Integer
        Dim strCommandName As String = "Sp_Wing_InsertUpdateweb"
        Dim intRetVal As Integer

        ' The result is taken from the params dictionary after the call, so the caller gets
        ' whatever value sits under @WingId once the procedure has run. The key must be present,
        ' or the lookup throws KeyNotFoundException.
        intRetVal = mobjSqlHelper.ExecuteStoredProcedure(strCommandName, params, outparams)
        Return params("@WingId")
    End Function

    Public Function CheckWingExists() As DataTable
        Dim objDs As DataSet
        Dim strCommandName As String = "SP_CheckWingExists"

        objDs = mobjSqlHelper.GetMultipleResultSets(strCommandName)

        ' Only the first result table is returned. If the procedure yields no tables, Tables(0)
        ' throws.
        Return objDs.Tables(0)

    End Function

    Public Function GetWingListProjectWise(ByVal intProjectID As Integer) As List(Of EntityFramework.Wing)
        Dim strCommandName As String = "SP_GetWingListProjectwise"
        Dim objWings As New DataTable
        Dim objSaleUnitDefinationDL As New SaleUnitDefinationDL
        Dim objWing As EntityFramework.Wing
        Dim objWingList As New List(Of EntityFramework.Wing)
        Dim DICT As New Dictionary(Of String, Object)
        ' The dictionary is empty, so the procedure runs without parameters. Every row comes back
        ' and the project filter is applied here in code.
        objWings = mobjSqlHelper.GetMultipleResultSets(strCommandName, DICT).Tables(0)

        For Each objRow As DataRow In objWings.Rows
            ' CInt throws if Proj_no is DBNull or not numeric, which stops the whole list.
            If (intProjectID = CInt(objRow("Proj_no"))) Then
                objWing = New EntityFramework.Wing
                objWing.Wingno = objRow("Wing_no")
                objWing.Wing = objRow("Wing")
                objWing.Projno = objRow("Proj_no")
                objWing.BldgNo = objRow("Bldg_No")
                objWing.Status = objRow("Status")
                ' Each matching wing costs one more unit query, so a project with 3 wings runs 4
                ' queries in total.
                objWing.Units = objSaleUnitDefinationDL.GetWingUnitList(objRow("Wing_no"), objRow("Proj_no"))

                objWingList.Add(objWing)
            End If

        Next
        Return objWingList
    End Function

    Public Function CreateWing(ByVal intBuildingID As Integer, ByVal intWingNumber As Integer) As EntityFramework.Wing
        Dim strCommandName As String = "SP_Web_GetWingBuidingwise"
        Dim objWing As DataTable
        Dim DICT As New Dictionary(Of String, Object)
        Dim objSaleUnitDefinationDL As New SaleUnitDefinationDL
        DICT.Add("@BldgNo", intBuildingID)
        ' The procedure is filtered by building only. The wing number is matched client-side
        ' below.
        objWing = mobjSqlHelper.GetMultipleResultSets(strCommandName, DICT).Tables(0)
        ' Created before the loop, so when no row matches, the caller gets an empty Wing rather
        ' than Nothing.
        Dim objwingEntity As EntityFramework.Wing = New EntityFramework.Wing
        For Each objRow As DataRow In objWing.Rows

            If (intWingNumber = CInt(objRow("Wing_no"))) Then
                objwingEntity.Wingno = objRow("Wing_no")
                objwingEntity.Wing = objRow("Wing")
                objwingEntity.Projno = objRow("Proj_no")
                objwingEntity.BldgNo = objRow("Bldg_No")
                objwingEntity.Status = objRow("Status")
                objwingEntity.Units = objSaleUnitDefinationDL.GetWingUnitList(objRow("Wing_no"), objRow("Proj_no"))
                ' The first row whose Wing_no matches wins. For rows with Wing_no 1, 2 and 3 and
                ' intWingNumber 2, the loop stops at the second row.
                Exit For
            End If

        Next

        Return objwingEntity

    End Function

    Public Function InsertUpdateWing(ByVal objWingEntity As EntityFramework.Wing) As Integer
        Dim DICT As New Dictionary(Of String, Object)
        ' Wingno is sent as @Id. @WingId is seeded with 0 and registered as the output below, so
        ' the dictionary overload can return the id the procedure writes there.
        DICT.Add("@Id", objWingEntity.Wingno)
        DICT.Add("@Name", objWingEntity.Wing)
        DICT.Add("@Projno", objWingEntity.Projno)
        DICT.Add("@BldgNo", objWingEntity.BldgNo)
        DICT.Add("@WingId", 0)
        Dim outparams As New List(Of String)
        outparams.Add("@WingId")
        Return InsertUpdateWing(DICT, outparams)
    End Function


    ' *********************************************************************************
    ' Delete Wing This template can be used to delete records in Wing table 
    ' It accepts an Integer(intWingID)  reference as an input parameter 
    ' 
    ' Returns:      Integer
    ' Created on:   10/20/2012
    ' *********************************************************************************

    Public Function DeleteWing(ByVal intWingID As Integer) As Integer
        Dim strCommandName As String = "Sp_Wing_DeleteWeb"
        Dim intRetVal As Integer
        Dim DICT As New Dictionary(Of String, Object)
        DICT.Add("@Id", intWingID)
        ' @Flag is seeded with 0 and registered as an output. The value read back at the end is
        ' the procedure's result, not the row count from ExecuteStoredProcedure.
        DICT.Add("@Flag", 0)
        Dim outparams As New List(Of String)
        outparams.Add("@Flag")
        intRetVal = mobjSqlHelper.ExecuteStoredProcedure(strCommandName, DICT, outparams)
        Return DICT("@Flag")
    End Function

    ' *********************************************************************************
    ' Get Wing This template can be used to get records from Wing table 
    ' It accepts an Integer(intBldgId)  reference as an input parameter 
    ' It accepts page index (intPageIndex)  reference as an input parameter 
    ' It accepts page size(intPageSize)  reference as an input parameter 
    ' Returns:       DataSet
    ' Created on:   10/25/2012
    ' *********************************************************************************

    Public Function GetWings(ByVal intBldgId As Integer, ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim ObjDS As DataSet
        Dim DICT As New Dictionary(Of String, Object)
        DICT.Add("@BldgNo", intBldgId)
        DICT.Add("@PageIndex", intPageIndex)
        DICT.Add("@PageSize", intPageSize)
        Dim strCommandName As String = "SP_GetWingList"
        ' The whole DataSet is returned untouched. The page index and page size are applied by the
        ' procedure, not here.
        ObjDS = mobjSqlHelper.GetMultipleResultSets(strCommandName, DICT)
        Return ObjDS
    End Function

    Public Function GetUnitList(ByVal Wingno As Integer, ByVal intProjectno As Integer) As List(Of EntityFramework.Unit)
        Dim objSaleUnitDefinationDL As New SaleUnitDefinationDL
        ' Hands the lookup to SaleUnitDefinationDL unchanged, with a new instance on each call.
        Return objSaleUnitDefinationDL.GetUnitWingWise(Wingno, intProjectno)
    End Function

    Public Function GetWingList(ByVal intBldgId As Integer) As List(Of EntityFramework.Wing)
        Dim objWings As DataTable
        Dim objwingList As New List(Of EntityFramework.Wing)
        Dim DICT As New Dictionary(Of String, Object)
        DICT.Add("@BldgNo", intBldgId)
        Dim strCommandName As String = "SP_Web_GetWingBuidingwise"
        objWings = mobjSqlHelper.GetMultipleResultSets(strCommandName, DICT).Tables(0)
        For Each objRow As DataRow In objWings.Rows
            ' Each row triggers a full CreateWing, which runs SP_Web_GetWingBuidingwise again plus
            ' a unit query. A building with 4 wings therefore runs the procedure 5 times and the
            ' unit lookup 4 times. If Wing_no is not numeric, passing it to the Integer parameter
            ' throws.
            objwingList.Add(CreateWing(intBldgId, objRow("Wing_no")))
        Next
        Return objwingList
    End Function

End Class
