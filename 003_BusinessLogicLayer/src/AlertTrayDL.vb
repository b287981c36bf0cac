' Handles data access for alert trays, their embedded images and tray error logging, with each
' method building a dictionary of stored-procedure parameters and passing it to a new SQLHelper.
' Output values come back through the same dictionary: the caller lists output parameter names in
' a key list, runs the procedure, then reads those keys from the dictionary. Read methods copy
' only the first row of the first result table into a business object, and leave default values
' when no row comes back.
Imports Infrastructure
Imports System.Net
Imports System.Net.Mail
Imports System.IO
Imports BusinessLogicLayer

Public Class AlertTrayDL
    Implements IAlertTrayRepository
    ''' <summary>
    ''' The tray arrives as Object, so each property read below is resolved at run time, and a
    ''' missing property fails only when its line runs.
    ''' </summary>
    Public Function InsertUpdate(ByVal AlertTray As Object) As Integer Implements IAlertTrayRepository.InsertUpdate
        Dim objHelper As New SQLHelper()
        Dim spname As String = "SP_Web_InsertUpdateAlertTray"
        Dim parameter As New Dictionary(Of String, Object)()
        parameter.Add("@TrayId", AlertTray.TrayId)
        parameter.Add("@TrayStatus", AlertTray.TrayStatus)
        parameter.Add("@Total", AlertTray.TotalRecordsForTray)
        parameter.Add("@SuccessInNos", AlertTray.SuccessInNos)
        parameter.Add("@FailureInNos", AlertTray.FailureInNos)
        parameter.Add("@ProcessedBy", AlertTray.ProcessedBy)
        parameter.Add("@ScheduledOn", AlertTray.ScheduledOn)
        parameter.Add("@StartedOn", AlertTray.StartedOn)
        parameter.Add("@CompletedOn", AlertTray.CompletedOn)
        parameter.Add("@Remark", AlertTray.Remark)
        parameter.Add("@Pending", AlertTray.Pending)
        parameter.Add("@AlertType", AlertTray.Type)
        parameter.Add("@EmailAccountID", AlertTray.EmailAccountID)
        parameter.Add("@HTMLFilePath", AlertTray.HTMLFilePath)
        parameter.Add("@Prioroty", AlertTray.Priority)
        ' These two entries are seeds for output values; the procedure's results replace them once
        ' the call returns, because both names are listed in Listkeys below.
        parameter.Add("@NewId", 0)
        parameter.Add("@DiscardTrayRequested", 0)

        Dim Listkeys As New List(Of String)()
        Listkeys.Add("@NewId")
        Listkeys.Add("@DiscardTrayRequested")
        ' The call's own return value is ignored; the result is taken from the dictionary entries
        ' named in Listkeys.
        objHelper.GetSingleResult(spname, parameter, Listkeys)
        ' A TrayId of 0 means a new tray, so the generated id is returned; for an existing tray
        ' the discard flag is returned instead. For example, TrayId 0 gives back the new row's id,
        ' while TrayId 42 gives back the @DiscardTrayRequested output converted to an integer.
        If AlertTray.TrayId = 0 Then
            Return Convert.ToInt32(parameter("@NewId").ToString())
        Else
            Return Convert.ToInt32(parameter("@DiscardTrayRequested").ToString())
        End If

    End Function

    ''' <summary>
    ''' Sends only status, completion time and remark, with no tray id, and returns the helper's
    ''' single result. It has no Implements clause, so it is reachable only through AlertTrayDL
    ''' itself.
    ''' </summary>
    Function ClearAlertTray(ByVal AlertTray As BusinessLogicLayer.AlertTray) As Integer
        Dim objHelper As New SQLHelper()
        Dim spname As String = "SP_Web_ClearAlertTray"
        Dim parameter As New Dictionary(Of String, Object)()
        parameter.Add("@TrayStatus", AlertTray.TrayStatus)
        parameter.Add("@CompletedOn", AlertTray.CompletedOn)
        parameter.Add("@Remark", AlertTray.Remark)
        Return objHelper.GetSingleResult(spname, parameter, Nothing)
    End Function

    Public Function CheckAlertTrayAvailability() As Boolean Implements IAlertTrayRepository.CheckAlertTrayAvailability
        Dim objhelper As New SQLHelper()
        Dim spName As String = "SP_Web_CheckTrayAvailability"
        Dim parameter As New Dictionary(Of String, Object)()
        parameter.Add("@OUT", 0)
        Dim Listkeys As New List(Of String)()
        Listkeys.Add("@OUT")
        objhelper.GetSingleResult(spName, parameter, Listkeys)
        Return Convert.ToInt32(parameter("@OUT").ToString())
    End Function

    ''' <summary>
    ''' Fills the passed tray in place from the first report row and returns that same object; when
    ''' no row matches, it comes back unchanged. ScheduledOn, EmailAccountID, HTMLFilePath and
    ''' Priority are not read back here.
    ''' </summary>
    Public Function GetAlertTrayReport(ByVal AlertTray) As BusinessLogicLayer.AlertTray Implements IAlertTrayRepository.GetAlertTrayReport
        Dim objhelper As New SQLHelper()
        Dim spname As String = "sp_webGetAlertTrayReport"
        Dim parameter As New Dictionary(Of String, Object)()
        Dim dt As New DataTable()
        parameter.Add("@TrayId", AlertTray.TrayId)
        ' Only the first table of the returned result sets is used.
        dt = objhelper.GetMultipleResultSets(spname, parameter, Nothing).Tables(0)
        If dt.Rows.Count > 0 Then
            AlertTray.TrayId = dt.Rows(0)("TrayId")
            AlertTray.TrayStatus = dt.Rows(0)("TrayStatus")
            AlertTray.TotalRecordsForTray = dt.Rows(0)("Total")
            AlertTray.SuccessInNos = dt.Rows(0)("SuccessInNos")
            AlertTray.FailureInNos = dt.Rows(0)("FailureInNos")
            AlertTray.ProcessedBy = dt.Rows(0)("ProcessedBy")
            AlertTray.StartedOn = dt.Rows(0)("StartedOn")
            AlertTray.CompletedOn = dt.Rows(0)("CompletedOn")
            AlertTray.Remark = dt.Rows(0)("Remark")
            AlertTray.Pending = dt.Rows(0)("Pending")
            AlertTray.Type = dt.Rows(0)("Type")
        End If
        Return AlertTray
    End Function

    ''' <summary>
    ''' Logs an error through a connection taken from the logger rather than the default helper,
    ''' tags it with a local IP address and the current time, and returns the new error record's id.
    ''' </summary>
    Public Function SaveTrayException(ByVal ErrorLogger As Infrastructure.ErrorLogger) As Integer Implements IAlertTrayRepository.SaveTrayException
        Dim Hostname As String
        Dim Address() As IPAddress = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())
        Hostname = ""
        Try
            ' Uses the second address when the host has more than one, otherwise the first; for
            ' example, addresses [A, B] give B, and a single [A] gives A.
            If Address.Length > 1 Then
                Hostname = Address(1).ToString
            Else
                Hostname = Address(0).ToString
            End If
            Dim objsql As New Infrastructure.SQLHelper(ErrorLogger.ErrorHandlerconnection)
            Dim resext As Integer
            Dim strSQL As String = "SP_InsertUpdate_ErrorMessage"
            Dim parameter As New Dictionary(Of String, Object)()
            Dim Listkeysext As New List(Of String)()
            parameter.Add("@ErrorMessageID", 0)
            parameter.Add("@ErrorMessageDescription", ErrorLogger.ErrorMessageDescription)
            parameter.Add("@ProductName", ErrorLogger.ProductName)
            parameter.Add("@ProductVersion", ErrorLogger.ProductVersion)
            parameter.Add("@ModuleName", ErrorLogger.ModuleName)
            parameter.Add("@ModuleVersion", ErrorLogger.ModuleVersion)
            parameter.Add("@ErrorHostAddress", Hostname)
            parameter.Add("@ErrorMessageDate", Now)
            Listkeysext.Add("@ErrorMessageID")
            ' The value returned by the helper is kept in resext, but the method's result is the
            ' @ErrorMessageID output read back from the dictionary.
            resext = objsql.ExecuteStoredProcedure(strSQL, parameter, Listkeysext)
            Return Convert.ToInt32(parameter("@ErrorMessageID").ToString())
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Takes the first row of the procedure's first table and sends no parameters. When no row is
    ''' returned, the caller gets a new AlertTray with default values rather than Nothing.
    ''' </summary>
    Public Function GetAlertTray() As BusinessLogicLayer.AlertTray
        Dim objhelper As New SQLHelper()
        Dim spname As String = "sp_WebGetAlertTray"
        Dim param As New Dictionary(Of String, Object)()
        Dim dt As New DataTable()
        Dim AlertTray As New BusinessLogicLayer.AlertTray()
        dt = objhelper.GetMultipleResultSets(spname, param, Nothing).Tables(0)
        If dt.Rows.Count > 0 Then
            AlertTray.TrayId = dt.Rows(0)("TrayId")
            AlertTray.TrayStatus = dt.Rows(0)("TrayStatus")
            AlertTray.TotalRecordsForTray = dt.Rows(0)("Total")
            AlertTray.SuccessInNos = dt.Rows(0)("SuccessInNos")
            AlertTray.FailureInNos = dt.Rows(0)("FailureInNos")
            AlertTray.ProcessedBy = dt.Rows(0)("ProcessedBy")
            AlertTray.StartedOn = dt.Rows(0)("StartedOn")
            AlertTray.CompletedOn = dt.Rows(0)("CompletedOn")
            AlertTray.Remark = dt.Rows(0)("Remark")
            AlertTray.Pending = dt.Rows(0)("Pending")
            AlertTray.Type = dt.Rows(0)("Type")
        End If
        Return AlertTray
    End Function

    ''' <summary>
    ''' Returns whatever single value the helper yields for this tray, passed through without
    ''' conversion.
    ''' </summary>
    Public Function GetHtmlFilePath1(ByVal TrayId As Integer) As String Implements IAlertTrayRepository.GetHtmlFilePath
        Dim objhelper As New SQLHelper()
        Dim spname As String = "SP_Web_GetHTMLFilePath"
        Dim paramCust As New Dictionary(Of String, Object)()
        paramCust.Add("@TrayId", TrayId)
        Return objhelper.GetSingleResult(spname, paramCust, Nothing)
    End Function


    ''' <summary>
    ''' Declared without a return type, so the helper's result is returned as Object.
    ''' </summary>
    Public Function UpdateAlertTray(ByVal TrayId As Integer, ByVal UpdateFor As Integer, ByVal AlertType As Integer) Implements IAlertTrayRepository.UpdateAlertTray
        Dim objhelper As New SQLHelper()
        Dim spname As String = "sp_web_UpdateAlertTray"
        Dim paramCust As New Dictionary(Of String, Object)()
        paramCust.Add("@TrayId", TrayId)
        paramCust.Add("@UpdateFor", UpdateFor)
        paramCust.Add("@AlertType", AlertType)
        Return objhelper.ExecuteStoredProcedure(spname, paramCust, Nothing)
    End Function

    ''' <summary>
    ''' Sends the tray's new pending count and passes the helper's result back unchanged.
    ''' </summary>
    Public Function UpdatePendingAlertTray(ByVal TrayId As Integer, ByVal Pending As Integer) Implements IAlertTrayRepository.UpdatePendingAlertTray
        Dim objhelper As New SQLHelper()
        Dim spname As String = "SP_Web_UpdatePendingAlerts"
        Dim paramCust As New Dictionary(Of String, Object)()
        paramCust.Add("@TrayId", TrayId)
        paramCust.Add("@Pending", Pending)
        Return objhelper.ExecuteStoredProcedure(spname, paramCust, Nothing)
    End Function

    ''' <summary>
    ''' Only the tray id is sent; what discarding involves is left to the procedure.
    ''' </summary>
    Public Function DiscardAlertTray(ByVal TrayId As Integer) Implements IAlertTrayRepository.DiscardAlertTray
        Dim objhelper As New SQLHelper()
        Dim spname As String = "SP_Web_DiscardAlertTray"
        Dim paramCust As New Dictionary(Of String, Object)()
        paramCust.Add("@TrayId", TrayId)
        Return objhelper.ExecuteStoredProcedure(spname, paramCust, Nothing)
    End Function

    Public Function AddEmbededImageToTray(ByVal Image) As Integer Implements IAlertTrayRepository.AddEmbededImageToTray
        Dim objhelper As New SQLHelper()
        Dim spname As String = "Sp_Web_InsertEmbeddeImage"
        Dim paramCust As New Dictionary(Of String, Object)()

        paramCust.Add("@Path", Image.Path)
        paramCust.Add("@Height", Image.Height)
        paramCust.Add("@Width", Image.Width)
        paramCust.Add("@URL", Image.URL)
        paramCust.Add("@X1Coordinate", Image.X1Coordinate)
        paramCust.Add("@X2Coordinate", Image.X2Coordinate)
        paramCust.Add("@Y1Coordinate", Image.Y1Coordinate)
        paramCust.Add("@Y2Coordinate", Image.Y2Coordinate)
        paramCust.Add("@ContentType", Image.Type)
        paramCust.Add("@TrayID", Image.TrayID)
        Return objhelper.ExecuteStoredProcedure(spname, paramCust, Nothing)
    End Function

    ''' <summary>
    ''' Returns only the first image row for the tray, so a tray with several images yields just one
    ''' of them; when there are no rows, a default EmbeddeImage is returned.
    ''' </summary>
    Public Function GetEmbededImageForTray(ByVal TrayID As Integer) Implements IAlertTrayRepository.GetEmbededImageForTray
        Dim objhelper As New SQLHelper()
        Dim spname As String = "Sp_Web_GetEmbeddeImage"
        Dim paramCusts As New Dictionary(Of String, Object)()
        Dim dt As New DataTable()
        Dim Image As New BusinessLogicLayer.EmbeddeImage()
        paramCusts.Add("@TrayId", TrayID)
        dt = objhelper.GetMultipleResultSets(spname, paramCusts, Nothing).Tables(0)
        If dt.Rows.Count > 0 Then
            Image.Path = dt.Rows(0)("Path")
            Image.Height = dt.Rows(0)("Height")
            Image.Width = dt.Rows(0)("Width")
            Image.URL = dt.Rows(0)("URL")
            Image.X1Coordinate = dt.Rows(0)("X1Coordinate")
            Image.Y1Coordinate = dt.Rows(0)("Y1Coordinate")
            Image.X2Coordinate = dt.Rows(0)("X2Coordinate")
            Image.Y2Coordinate = dt.Rows(0)("Y2Coordinate")
            Image.Type = dt.Rows(0)("ContentType")
        End If
        Return Image

    End Function


End Class
