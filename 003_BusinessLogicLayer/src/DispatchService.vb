''' <summary>
''' Keeps the Dispatcher and Alert given to its constructor and defines no other behaviour.
''' </summary>
Public Class DispatchService

    Dim Dispatch As Dispatcher
    Dim alert As Alert

    Public Sub New(ByVal _Dispatch As Dispatcher, ByVal _alert As Alert)
        Me.Dispatch = _Dispatch
        Me.alert = _alert
    End Sub
End Class
