' Declares one parameterless query that returns a list of Location entities.
Imports EntityFramework
Public Interface ILocation
    Function GetLocationList() As List(Of Location)
End Interface
