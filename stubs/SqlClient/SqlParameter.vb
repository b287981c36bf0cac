' Stand-in for System.Data.SqlClient.SqlParameter and its collection: each wraps the
' MySqlConnector parameter that is sent to the local MariaDB server.
Imports MySqlConnector

Namespace Global.System.Data.SqlClient

    Public Class SqlParameter
        Friend ReadOnly Inner As MySqlParameter

        Friend Sub New(ByVal inner As MySqlParameter)
            Me.Inner = inner
        End Sub

        ''' <summary>
        ''' ParameterName and DbType are read-only here; SqlClient lets both be set.
        ''' </summary>
        Public ReadOnly Property ParameterName As String
            Get
                Return Inner.ParameterName
            End Get
        End Property

        Public Property Value As Object
            Get
                Return Inner.Value
            End Get
            Set(ByVal value As Object)
                Inner.Value = value
            End Set
        End Property

        Public Property Direction As ParameterDirection
            Get
                Return Inner.Direction
            End Get
            Set(ByVal value As ParameterDirection)
                Inner.Direction = value
            End Set
        End Property

        Public ReadOnly Property DbType As DbType
            Get
                Return Inner.DbType
            End Get
        End Property

        Public Property Size As Integer
            Get
                Return Inner.Size
            End Get
            Set(ByVal value As Integer)
                Inner.Size = value
            End Set
        End Property

        ''' <summary>
        ''' The helpers set only SqlDbType.Int.
        ''' </summary>
        Public WriteOnly Property SqlDbType As SqlDbType
            Set(ByVal value As SqlDbType)
                ' The real setter takes every SqlDbType; this one throws NotSupportedException for
                ' any but Int.
                If value <> Data.SqlDbType.Int Then Throw New NotSupportedException(value.ToString())
                Inner.DbType = DbType.Int32
            End Set
        End Property
    End Class

    Public Class SqlParameterCollection
        Implements IEnumerable(Of SqlParameter)

        Private ReadOnly inner As MySqlParameterCollection
        Private ReadOnly items As New List(Of SqlParameter)

        Friend Sub New(ByVal inner As MySqlParameterCollection)
            Me.inner = inner
        End Sub

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlParameter
            Dim parameter As New SqlParameter(inner.AddWithValue(parameterName, value))
            items.Add(parameter)
            Return parameter
        End Function

        Default Public ReadOnly Property Item(ByVal parameterName As String) As SqlParameter
            Get
                ' An unknown name gives Nothing here, where SqlClient's indexer throws
                ' IndexOutOfRangeException.
                Return items.Find(Function(p) p.ParameterName = parameterName)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of SqlParameter) Implements IEnumerable(Of SqlParameter).GetEnumerator
            Return items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

End Namespace
