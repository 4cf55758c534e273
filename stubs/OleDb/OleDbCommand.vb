' Stand-in for System.Data.OleDb.OleDbCommand (see OleDbConnection.vb). It runs the program's
' Access SQL on SQLite: #date# literals become text in the one form the schema stores dates in
' (yyyy-MM-dd HH:mm:ss), as do Date parameter values; ? markers bind the parameters by position;
' IsNull(x) and DateDiff('s', a, b) become their SQLite forms. IIf, backticks and the joins are
' SQLite's own.
Imports System.Data.Common
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbCommand
        Inherits DbCommand

        Private _connection As OleDbConnection
        Private ReadOnly _parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            _connection = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.None
        Protected Overrides Property DbTransaction As DbTransaction

        Public Shadows Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
            Set(value As OleDbConnection)
                _connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                _connection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Public Overrides Function ExecuteNonQuery() As Integer
            Using command = ToSqlite()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using command = ToSqlite()
                Return command.ExecuteScalar()
            End Using
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ToSqlite().ExecuteReader(behavior)
        End Function

        ''' <summary>
        ''' Cancel does nothing in this stub, whereas OleDbCommand tries to cancel the command that
        ''' is running.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepare does nothing here, whereas OleDbCommand prepares the command on the provider.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        ''' <summary>
        ''' The SQLite command for this text and these parameters, on the open connection.
        ''' </summary>
        Private Function ToSqlite() As SqliteCommand
            If _connection Is Nothing OrElse _connection.Inner Is Nothing Then
                Throw New InvalidOperationException("ExecuteNonQuery requires an open and available Connection.")
            End If
            Dim count As Integer = 0
            Dim command As New SqliteCommand(Translate(CommandText, count), _connection.Inner)
            For i As Integer = 0 To Math.Min(count, _parameters.Count) - 1
                Dim value As Object = _parameters(i).Value
                If TypeOf value Is Date Then value = DateText(CDate(value))
                command.Parameters.Add(New SqliteParameter("@p" & (i + 1), If(value, DBNull.Value)))
            Next
            Return command
        End Function

        Private Shared Function DateText(value As Date) As String
            Return value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Access SQL to SQLite SQL; count numbers the ? markers met so far (@p1, @p2, ...).
        ''' </summary>
        Friend Shared Function Translate(sql As String, ByRef count As Integer) As String
            Dim result As New StringBuilder()
            Dim i As Integer = 0
            Do While i < sql.Length
                Dim c As Char = sql(i)
                If c = "'"c Then
                    Dim j As Integer = EndOfString(sql, i)
                    result.Append(sql, i, j - i)
                    i = j
                ElseIf c = "#"c Then
                    Dim j As Integer = sql.IndexOf("#"c, i + 1)
                    ' A #...# literal is parsed here under the invariant culture, month first, and
                    ' rewritten as quoted text. OleDbCommand leaves the literal for the Access
                    ' engine to read.
                    result.Append("'" & DateText(Date.Parse(sql.Substring(i + 1, j - i - 1), CultureInfo.InvariantCulture)) & "'")
                    i = j + 1
                ElseIf c = "?"c Then
                    count += 1
                    result.Append("@p" & count)
                    i += 1
                ElseIf (i = 0 OrElse Not (Char.IsLetterOrDigit(sql(i - 1)) OrElse sql(i - 1) = "_"c)) AndAlso
                       (StartsWith(sql, i, "IsNull(") OrElse StartsWith(sql, i, "DateDiff(")) Then
                    Dim open As Integer = sql.IndexOf("("c, i)
                    Dim close As Integer = ClosingParenthesis(sql, open)
                    Dim args As New List(Of String)
                    For Each arg In SplitArguments(sql.Substring(open + 1, close - open - 1))
                        args.Add(Translate(arg, count))
                    Next
                    If StartsWith(sql, i, "IsNull(") Then
                        result.Append("((" & args(0) & ") IS NULL)")
                    ElseIf args(0).Trim().ToLowerInvariant() = "'s'" Then
                        ' As in Access, DateDiff('s', a, b) is b minus a in seconds, so
                        ' DateDiff('s', x, y) becomes (strftime('%s', y) - strftime('%s', x)). Any
                        ' other interval throws here, where the Access engine would accept it.
                        result.Append("(strftime('%s', " & args(2) & ") - strftime('%s', " & args(1) & "))")
                    Else
                        Throw New NotSupportedException("DateDiff interval " & args(0))
                    End If
                    i = close + 1
                Else
                    result.Append(c)
                    i += 1
                End If
            Loop
            Return result.ToString()
        End Function

        Private Shared Function StartsWith(sql As String, index As Integer, word As String) As Boolean
            Return String.Compare(sql, index, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) = 0
        End Function

        ''' <summary>
        ''' The index just past the quoted string that starts at index ('' stays inside it).
        ''' </summary>
        Private Shared Function EndOfString(sql As String, index As Integer) As Integer
            Dim j As Integer = index + 1
            Do While j < sql.Length
                If sql(j) = "'"c Then
                    If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then
                        j += 2
                        Continue Do
                    End If
                    Return j + 1
                End If
                j += 1
            Loop
            Return sql.Length
        End Function

        Private Shared Function ClosingParenthesis(sql As String, open As Integer) As Integer
            Dim depth As Integer = 0
            Dim j As Integer = open
            Do While j < sql.Length
                Select Case sql(j)
                    Case "'"c
                        j = EndOfString(sql, j)
                        Continue Do
                    Case "("c
                        depth += 1
                    Case ")"c
                        depth -= 1
                        If depth = 0 Then Return j
                End Select
                j += 1
            Loop
            Throw New InvalidOperationException("Unbalanced parentheses in " & sql)
        End Function

        Private Shared Function SplitArguments(text As String) As List(Of String)
            Dim args As New List(Of String)
            Dim depth As Integer = 0, start As Integer = 0, j As Integer = 0
            Do While j < text.Length
                Select Case text(j)
                    Case "'"c
                        j = EndOfString(text, j)
                        Continue Do
                    Case "("c
                        depth += 1
                    Case ")"c
                        depth -= 1
                    Case ","c
                        If depth = 0 Then
                            args.Add(text.Substring(start, j - start))
                            start = j + 1
                        End If
                End Select
                j += 1
            Loop
            args.Add(text.Substring(start))
            Return args
        End Function
    End Class
End Namespace
