' Declares one query that returns the Project list for a given user name.
Imports EntityFramework
Public Interface IProject
    Function GetProjectList(ByVal userName As String) As List(Of Project)
End Interface
