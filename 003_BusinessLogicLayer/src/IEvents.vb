' Declares one parameterless query that returns a list of Events entities.
Imports EntityFramework
Public Interface IEvents
    Function GetEventsList() As List(Of Events)
End Interface
