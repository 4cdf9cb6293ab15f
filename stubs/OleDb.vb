' Stand-in for the Jet 4.0 OLE DB provider, which only Windows has: the members of
' System.Data.OleDb that frmMain calls, handing the work to SQLite through Mono.Data.Sqlite.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Date] = 7
    End Enum

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend Connection As SqliteConnection

        Public ReadOnly Property State As ConnectionState
            Get
                If Connection Is Nothing Then Return ConnectionState.Closed
                Return Connection.State
            End Get
        End Property

        ''' <summary>
        ''' Opens the file named by Data Source, its backslashes turned to /. As with Jet, a missing
        ''' file is an error rather than a new database.
        ''' </summary>
        Public Sub Open()
            Dim settings As New DbConnectionStringBuilder()
            settings.ConnectionString = ConnectionString
            Dim fileName As String = settings("Data Source").ToString().Replace("\", "/")
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("Could not find file '" & fileName & "'.")
            Connection = New SqliteConnection("Data Source=" & fileName)
            Connection.Open()
        End Sub

        Public Sub Close()
            If Connection IsNot Nothing Then Connection.Close()
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(Me)
        End Function

        ''' <summary>
        ''' "COLUMNS" gives TABLE_NAME and COLUMN_NAME of every column, as Jet's schema does.
        ''' </summary>
        Public Function GetSchema(collectionName As String) As DataTable
            Return Connection.GetSchema(collectionName)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly owner As OleDbConnection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Friend Sub New(connection As OleDbConnection)
            owner = connection
        End Sub

        ''' <summary>
        ''' Jet's #MM/dd/yyyy HH:mm# and #MM/dd/yyyy HH:mm:ss# literals become the text that SQLite
        ''' stores for a Date parameter, so both compare and sort alike; a literal in any other form
        ''' is an error. ? parameters bind in the order they were added.
        ''' </summary>
        Private Function ToSqlite() As SqliteCommand
            Dim command As SqliteCommand = owner.Connection.CreateCommand()
            command.CommandText = Regex.Replace(CommandText, "#([^#]+)#", Function(literal) "'" & DateTime.ParseExact(literal.Groups(1).Value, {"MM/dd/yyyy HH:mm", "MM/dd/yyyy HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None).ToString("yyyy-MM-dd HH:mm:ss") & "'")
            For Each parameter As OleDbParameter In Parameters
                command.Parameters.Add(New SqliteParameter() With {.Value = parameter.Value})
            Next
            Return command
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return ToSqlite().ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(ToSqlite().ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    ''' <summary>
    ''' Jet binds ? placeholders in the order the parameters are added, not by name, so names are
    ''' dropped.
    ''' </summary>
    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim parameter As New OleDbParameter() With {.Value = value}
            Add(parameter)
            Return parameter
        End Function

        Public Overloads Function Add(parameterName As String, oleDbType As OleDbType) As OleDbParameter
            Return AddWithValue(parameterName, Nothing)
        End Function
    End Class

    ''' <summary>
    ''' A DateTime column reads back as a DateTime, a text column as a String.
    ''' </summary>
    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly reader As SqliteDataReader

        Friend Sub New(reader As SqliteDataReader)
            Me.reader = reader
        End Sub

        Public Function Read() As Boolean
            Return reader.Read()
        End Function

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return reader.GetValue(ordinal)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            reader.Dispose()
        End Sub
    End Class
End Namespace
