' Stand-in for System.Data.OleDb.OleDbConnection (Mono does not implement OleDb, and the Access
' engine can't be had here). Compiled into BRARAREL's own assembly so it takes the framework
' class's place; the database is an SQLite file through Mono.Data.Sqlite, at the connection
' string's Data Source. A new file gets the program's schema (the embedded resource *.Schema.sql).
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Friend Inner As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' The Data Source of the connection string, with |DataDirectory| resolved as the framework
        ''' does (the AppDomain's DataDirectory, else the program's folder) and backslashes made this
        ''' system's separator.
        ''' </summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim builder As New DbConnectionStringBuilder()
                builder.ConnectionString = _connectionString
                Dim path As String = CStr(builder("Data Source"))
                Dim dataDirectory As String = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                If String.IsNullOrEmpty(dataDirectory) Then dataDirectory = AppDomain.CurrentDomain.BaseDirectory
                path = path.Replace("|DataDirectory|", dataDirectory.TrimEnd("\"c, "/"c) & "\")
                Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub Open()
            Dim file As String = DataSource
            Dim isNew As Boolean = Not IO.File.Exists(file)
            Inner = New SqliteConnection("Data Source=" & file)
            Inner.Open()
            If isNew Then
                Dim assembly = GetType(OleDbConnection).Assembly
                Dim name = assembly.GetManifestResourceNames().FirstOrDefault(Function(n) n.EndsWith(".Schema.sql"))
                If name IsNot Nothing Then
                    Using reader As New StreamReader(assembly.GetManifestResourceStream(name))
                        Using command As New SqliteCommand(reader.ReadToEnd(), Inner)
                            command.ExecuteNonQuery()
                        End Using
                    End Using
                End If
            End If
        End Sub

        Public Overrides Sub Close()
            If Inner IsNot Nothing Then
                Inner.Dispose()
                Inner = Nothing
            End If
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return Inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
