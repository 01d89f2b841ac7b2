' Stand-in for System.Data.OleDb with the Microsoft.Jet.OLEDB.4.0 provider, which Mono lacks.
' It is linked into each project that opens the database, where its types win over Mono's, and
' hands on to SQLite through Mono.Data.Sqlite. The SQL the code sends is read as Jet SQL and only
' what SQLite does not accept is rewritten (JetSql.vb). Only the members the code calls are here.
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Integer] = 3
    End Enum

    Public Class OleDbException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class OleDbConnection

        Private mConnectionString As String
        Friend Sqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            mConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                mConnectionString = value
            End Set
        End Property

        ''' <summary>The file named by DATA SOURCE in the Jet connection string.</summary>
        Private ReadOnly Property DataSource As String
            Get
                For Each pair As String In mConnectionString.Split(";"c)
                    Dim parts As String() = pair.Split(New Char() {"="c}, 2)
                    If parts.Length = 2 AndAlso parts(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then Return JetPath.Resolve(parts(1).Trim())
                Next
                Return ""
            End Get
        End Property

        Public Sub Open()
            If Sqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            ' Jet opens an existing file only; SQLite would make a new, empty one.
            Dim file As String = DataSource
            If Not IO.File.Exists(file) Then Throw New OleDbException("Could not find file '" & file & "'.", Nothing)
            ' The code leaves readers open while other connections write; in WAL mode they do not
            ' block each other. (Named here, since Mono.Data.Sqlite's Open sets the journal mode.)
            Dim connection As New SqliteConnection("Data Source=" & file & ";Journal Mode=Wal")
            connection.Open()
            Using pragma As New SqliteCommand("PRAGMA busy_timeout = 10000", connection)
                pragma.ExecuteNonQuery()
            End Using
            Sqlite = connection
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub
    End Class

    Public Class OleDbParameter
        Public ParameterName As String
        Public OleDbType As OleDbType
        Public Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Overloads Function Add(ByVal parameterName As String, ByVal type As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter With {.ParameterName = parameterName, .OleDbType = type})
        End Function

        Public Overloads Function Add(ByVal parameter As OleDbParameter) As OleDbParameter
            MyBase.Add(parameter)
            Return parameter
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter With {.ParameterName = parameterName, .Value = value})
        End Function
    End Class

    Public Class OleDbCommand

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public Property CommandType As CommandType = CommandType.Text
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        ' Jet binds ? placeholders by position, whatever the parameters are named.
        Private Function Prepare() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Sqlite Is Nothing Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            Dim command As New SqliteCommand(JetSql.ToSqlite(CommandText), Connection.Sqlite)
            For Each parameter As OleDbParameter In Parameters
                command.Parameters.Add(New SqliteParameter With {.Value = JetSql.ToSqliteValue(parameter.Value)})
            Next
            Return command
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Using command As SqliteCommand = Prepare()
                    Return command.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Try
                Return New OleDbDataReader(Prepare().ExecuteReader(), If(behavior = CommandBehavior.CloseConnection, Connection, Nothing))
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Reads rows as Jet's reader does: names match in any case, whole numbers read as Int32 and
    ''' dates (stored as text) as DateTime; reading a NULL as a value is an InvalidCastException.
    ''' </summary>
    Public Class OleDbDataReader

        Private ReadOnly reader As SqliteDataReader
        Private ReadOnly closeWith As OleDbConnection

        Friend Sub New(ByVal reader As SqliteDataReader, ByVal closeWith As OleDbConnection)
            Me.reader = reader
            Me.closeWith = closeWith
        End Sub

        Public Function Read() As Boolean
            Return reader.Read()
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return reader.HasRows
            End Get
        End Property

        Public Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To reader.FieldCount - 1
                If String.Equals(reader.GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            Return reader.GetValue(i)
        End Function

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return reader.IsDBNull(i)
        End Function

        Private Function NotNull(ByVal i As Integer) As Object
            Dim value As Object = reader.GetValue(i)
            If TypeOf value Is DBNull Then Throw New InvalidCastException("The value of column " & reader.GetName(i) & " is NULL.")
            Return value
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return Convert.ToInt32(NotNull(i), CultureInfo.InvariantCulture)
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Dim value As Object = NotNull(i)
            If TypeOf value Is String Then Return DirectCast(value, String)
            Throw New InvalidCastException("Column " & reader.GetName(i) & " is not text.")
        End Function

        Public Function GetDateTime(ByVal i As Integer) As DateTime
            Dim value As Object = NotNull(i)
            If TypeOf value Is DateTime Then Return DirectCast(value, DateTime)
            Return JetSql.ParseDate(value.ToString())
        End Function

        Public Sub Close()
            reader.Close()
            If closeWith IsNot Nothing Then closeWith.Close()
        End Sub
    End Class

End Namespace
