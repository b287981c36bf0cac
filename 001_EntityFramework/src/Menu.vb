' Stores one string behind ValidFor, which has no As clause and is therefore typed Object.
Imports Microsoft.VisualBasic

Public Class Menu
    Private strValidFor As String
    Public Property ValidFor
        Get
            Return strValidFor
        End Get
        Set(ByVal value)
            strValidFor = value
        End Set
    End Property
End Class
