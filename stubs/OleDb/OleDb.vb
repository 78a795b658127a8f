' Stand-in for System.Data.OleDb and the SQL Server provider, neither of which runs under Mono:
' only the members the page calls, handing on to MySqlConnector and MariaDB, whose sql_mode MSSQL
' takes the [bracketed] names. The connection string's Provider= part is dropped.

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Inner As MySqlConnection

        Public Sub New(ByVal connectionString As String)
            ' The Provider= part is removed and never used. OleDbConnection instead loads the
            ' provider that part names, and fails when there is none.
            Inner = New MySqlConnection(Regex.Replace(connectionString, "Provider=[^;]*;?", "", RegexOptions.IgnoreCase))
        End Sub

        Public Sub Open()
            Inner.Open()
            ' Open also switches the session to sql_mode MSSQL, a step that OleDbConnection.Open
            ' does not take.
            Using command As New MySqlCommand("SET sql_mode='MSSQL'", Inner)
                command.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Inner As MySqlParameterCollection

        Friend Sub New(ByVal parameters As MySqlParameterCollection)
            Inner = parameters
        End Sub

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Inner.AddWithValue(parameterName, value)
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly Inner As MySqlCommand
        Public ReadOnly Property Parameters As OleDbParameterCollection

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Inner = New MySqlCommand(commandText, connection.Inner)
            Parameters = New OleDbParameterCollection(Inner.Parameters)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Inner.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly Inner As MySqlDataReader

        Friend Sub New(ByVal reader As MySqlDataReader)
            Inner = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Inner(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

End Namespace
