' Carries one error record, made of an id, a host address, a date and a description. It adds
' module and product identity and the error-store connection string, all read from configuration
' on each access. The configuration-backed properties are read-only instance members, so a caller
' needs an instance to reach them.
Imports System.Configuration
Public Class ErrorLogger
    Public Property ErrorMessageID() As Integer
    Public Property ErrorHostAddress() As String
    Public Property ErrorMessageDate() As DateTime
    Public Property ErrorMessageDescription() As String
    ''''''''''''''''Read from configuration File '''''''''''''''''''''''''
    Public ReadOnly Property ModuleName() As String
        Get
            Return ConfigurationManager.AppSettings("ModuleName")
        End Get

    End Property
    Public ReadOnly Property ModuleVersion() As String
        Get
            Return ConfigurationManager.AppSettings("ModuleVersion")
        End Get
    End Property
    Public ReadOnly Property ProductName() As String
        Get
            Return ConfigurationManager.AppSettings("ProductName")
        End Get
    End Property
    Public ReadOnly Property ProductVersion() As String
        Get
            Return ConfigurationManager.AppSettings("ProductVersion")
        End Get
    End Property
    Public ReadOnly Property ErrorHandlerconnection() As String
        Get
            ' ConnectionStrings returns Nothing for an unknown name, so a missing entry raises
            ' NullReferenceException here rather than returning Nothing.
            Return System.Configuration.ConfigurationManager.ConnectionStrings("PeltabexErrorHandlertWebConnectionString").ConnectionString
        End Get
    End Property
End Class
