' Stand-in for the Jet database engine, which this host lacks, as the programs reach it: the ADO
' classes that DBFunctionSUSR makes by CreateObject (found by their ProgIds) and calls late-bound,
' and JRO's JetEngine for CompactDatabase. The work is handed to SQLite through Mono.Data.Sqlite,
' on the file named by the Jet connection string's Data Source; Jet's #date# literals become
' SQLite's 'yyyy-MM-dd HH:mm:ss' text dates.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB
    <ProgId("ADODB.Connection")>
    Public Class Connection
        Friend Db As SqliteConnection

        Public Sub Open(ByVal ConnectionString As String)
            Db = Jet.Open(ConnectionString)
        End Sub

        Public Sub Close()
            Db.Close()
        End Sub
    End Class

    <ProgId("ADODB.Command")>
    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String

        Public Function Execute() As Recordset
            Using cmd As SqliteCommand = ActiveConnection.Db.CreateCommand()
                cmd.CommandText = Jet.ToSqlite(CommandText)
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    Return New Recordset(reader)
                End Using
            End Using
        End Function
    End Class

    ''' <summary>The rows that a command gave back, read forward.</summary>
    Public Class Recordset
        Private ReadOnly Rows As New List(Of Object())
        Private ReadOnly Names As New List(Of String)
        Private Row As Integer

        Friend Sub New(ByVal reader As SqliteDataReader)
            For i As Integer = 0 To reader.FieldCount - 1
                Names.Add(reader.GetName(i))
            Next
            While reader.Read()
                Dim values(reader.FieldCount - 1) As Object
                reader.GetValues(values)
                Rows.Add(values)
            End While
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Row >= Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            Row += 1
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Rows(Row), Names)
            End Get
        End Property

        Public Sub Close()
            Rows.Clear()
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly Values() As Object
        Private ReadOnly Names As List(Of String)

        Friend Sub New(ByVal values() As Object, ByVal names As List(Of String))
            Me.Values = values
            Me.Names = names
        End Sub

        ''' <summary>A field by its position or its name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then Index = Names.FindIndex(Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return New Field(Values(CInt(Index)))
            End Get
        End Property
    End Class

    Public Class Field
        Public ReadOnly Property Value As Object

        Friend Sub New(ByVal value As Object)
            Me.Value = value
        End Sub
    End Class
End Namespace

Namespace JRO
    Public Interface JetEngine
        Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
    End Interface

    Public Class JetEngineClass
        Implements JetEngine

        ''' <summary>Writes a compacted copy of the source database to the destination file, which must not exist.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String) Implements JetEngine.CompactDatabase
            Using db As SqliteConnection = Jet.Open(SourceConnection), cmd As SqliteCommand = db.CreateCommand()
                cmd.CommandText = "VACUUM INTO @file"
                cmd.Parameters.AddWithValue("@file", Jet.DataSource(Destconnection))
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace

Friend Module Jet
    ''' <summary>The file of a Jet connection string's Data Source, with this host's slashes.</summary>
    Function DataSource(ByVal ConnectionString As String) As String
        Dim m As Match = Regex.Match(ConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase)
        Return m.Groups(1).Value.Replace("\", "/")
    End Function

    Function Open(ByVal ConnectionString As String) As SqliteConnection
        Dim db As New SqliteConnection("Data Source=" & DataSource(ConnectionString) & ";FailIfMissing=True")
        db.Open()
        Return db
    End Function

    ''' <summary>Jet SQL to SQLite's: each #date# outside a quoted string becomes a quoted text date.</summary>
    Function ToSqlite(ByVal Sql As String) As String
        Return Regex.Replace(Sql, "('(?:[^']|'')*')|#([^#']+)#",
            Function(m) If(m.Groups(1).Success, m.Value, "'" & Date.Parse(m.Groups(2).Value).ToString("yyyy-MM-dd HH:mm:ss") & "'"))
    End Function
End Module
