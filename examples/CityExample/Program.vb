Imports BusinessLogicLayer

' Connects the back end to the local database (scripts/start-database.sh), adds two cities and
' prints the city list.
Module Program
    Sub Main()
        DBConnectionBL.SetConnectionString = "Server=127.0.0.1;Port=3307;Database=backend;User ID=backend;Password=backend"
        Dim cities As New CityBL()
        cities.InsertUpdateCity(0, "Pune", 1)
        cities.InsertUpdateCity(0, "Mumbai", 1)
        For Each city As DataRow In cities.GetAllRecord(0, 10, 1).Tables(0).Rows
            Console.WriteLine("{0}  {1}", city("City_Id"), city("City"))
        Next
    End Sub
End Module
