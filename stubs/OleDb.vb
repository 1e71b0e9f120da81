' Stands in for System.Data.OleDb (Jet/SQLOLEDB), handing the calls on to SQLite through Mono.Data.Sqlite.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Date] = 7
    End Enum

    Public Class OleDbSchemaGuid
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable
        Friend Inner As New SqliteConnection
        Private cs As String

        Public Sub New()
        End Sub

        Public Sub New(s As String)
            ConnectionString = s
        End Sub

        ' "Data Source=<file>" for Jet; SQLOLEDB opens the file named by Initial Catalog in the program folder.
        Public Property ConnectionString As String
            Get
                Return cs
            End Get
            Set(v As String)
                cs = v
                Dim k As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each p In v.Split(";"c)
                    Dim i = p.IndexOf("="c)
                    If i > 0 Then k(p.Substring(0, i).Trim) = p.Substring(i + 1).Trim
                Next
                Dim f As String
                If k.ContainsKey("Initial Catalog") Then
                    f = AppDomain.CurrentDomain.BaseDirectory & k("Initial Catalog")
                    If Not IO.File.Exists(f) Then f &= ".mdb"
                Else
                    f = k("Data Source").Replace("\", "/")
                End If
                Inner.ConnectionString = "Data Source=" & f & ";FailIfMissing=True"
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        ' Only the Columns schema (restrictions: catalog, schema, table, column) is used.
        Public Function GetOleDbSchemaTable(g As Guid, r As Object()) As DataTable
            ' The Guid and every restriction but the table name are ignored, and the table holds
            ' only COLUMN_NAME, read from SQLite's table_info; OleDb returns the provider's whole
            ' schema rowset, with TABLE_NAME, DATA_TYPE and the other columns.
            Dim t As New DataTable
            t.Columns.Add("COLUMN_NAME")
            Using d = New SqliteCommand("pragma table_info([" & r(2) & "])", Inner).ExecuteReader
                While d.Read
                    t.Rows.Add(d("name"))
                End While
            End Using
            Return t
        End Function
    End Class

    Public Class OleDbParameter
        Public Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        ''' <summary>
        ''' The name and type are dropped and the parameter keeps only its value; OleDb stores both
        ''' on the parameter, though with "?" it too binds by position.
        ''' </summary>
        Public Overloads Function Add(name As String, t As OleDbType) As OleDbParameter
            Return AddWithValue(name, Nothing)
        End Function

        Public Function AddWithValue(name As String, v As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.Value = v}
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Public CommandText As String
        Public Connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New(sql As String, c As OleDbConnection)
            CommandText = sql
            Connection = c
        End Sub

        ' "?" binds by position, whatever the name.
        Friend Function Sq() As SqliteCommand
            Dim s As New SqliteCommand(Jet(CommandText), Connection.Inner)
            For Each p In Parameters
                s.Parameters.Add(New SqliteParameter With {.Value = Conv(p.Value)})
            Next
            Return s
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Sq.ExecuteNonQuery
        End Function

        Public Function ExecuteScalar() As Object
            Return Sq.ExecuteScalar
        End Function

        Public Function ExecuteReader(Optional b As CommandBehavior = CommandBehavior.Default) As OleDbDataReader
            Return New OleDbDataReader(Sq.ExecuteReader, If(b = CommandBehavior.CloseConnection, Connection, Nothing))
        End Function

        ' Dates are stored as 'yyyy-MM-dd' (with ' HH:mm:ss' when there is a time), numbers with a point.
        Private Shared Function Iso(d As Date) As String
            Return d.ToString(If(d.TimeOfDay.Ticks = 0, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
        End Function

        ' What Jet does with a value for a date or number column: short dates and comma decimals of the culture.
        Private Shared Function Conv(v As Object) As Object
            Dim d As Date
            If TypeOf v Is Date Then Return Iso(v)
            If TypeOf v Is Decimal Then Return CDbl(v)
            Dim t = TryCast(v, String)
            If t Is Nothing Then Return v
            If Regex.IsMatch(t, "^(\d{1,2}/\d{1,2}/\d{4}|\d{4}/\d{1,2}/\d{1,2})( \d{1,2}:\d{2}(:\d{2})?)?$") AndAlso Date.TryParse(t, d) Then Return Iso(d)
            If Regex.IsMatch(t, "^-?(\d{1,3}(\.\d{3})+|\d+),\d+$") Then Return CDbl(t)
            Return v
        End Function

        ' Jet SQL into SQLite: delete *, #MM-dd-yyyy#, ucase, Format, quoted dates/numbers, ORDER BY on fields (not aliases).
        Private Shared Function Jet(s As String) As String
            Dim o = RegexOptions.IgnoreCase
            s = Regex.Replace(s, "delete\s+\*\s+from", "delete from", o)
            s = Regex.Replace(s, "#(\d{1,2})[-/](\d{1,2})[-/](\d{4})#", Function(m) "'" & Iso(New Date(m.Groups(3).Value, m.Groups(1).Value, m.Groups(2).Value)) & "'")
            s = Regex.Replace(s, "\bucase\(", "upper(", o)
            s = Regex.Replace(s, "\bformat\(([^,()]+),\s*'dd/MM/yyyy'\)", "strftime('%d/%m/%Y',$1)", o)
            s = Regex.Replace(s, "\bformat\(([^,()]+),\s*'0\.00'\)", "replace(printf('%.2f',$1),'.',',')", o)
            s = Regex.Replace(s, "\bconvert\(\s*date\s*,([^,()]+),\s*\d+\s*\)", "$1", o)
            s = Regex.Replace(s, "'([^']*)'", Function(m)
                                                  Dim v = Conv(m.Groups(1).Value)
                                                  If TypeOf v Is Double Then Return CDbl(v).ToString(CultureInfo.InvariantCulture)
                                                  Return "'" & v & "'"
                                              End Function)
            Dim i = s.ToLower.LastIndexOf("order by")
            If i >= 0 Then s = s.Substring(0, i) & Regex.Replace(s.Substring(i), "(by|,)\s*(?=[\p{L}_\[])", "$1 +", o)
            Return s
        End Function
    End Class

    ' Rows are read at once, so no statement is left open on the file (Jet lets others write meanwhile).
    Public Class OleDbDataReader
        Private n As New List(Of String), rows As New List(Of Object()), i As Integer = -1, c As OleDbConnection

        Friend Sub New(r As SqliteDataReader, cc As OleDbConnection)
            c = cc
            For j = 0 To r.FieldCount - 1
                n.Add(r.GetName(j))
            Next
            While r.Read
                Dim v(r.FieldCount - 1) As Object
                r.GetValues(v)
                rows.Add(v)
            End While
            r.Close()
        End Sub

        Public Function Read() As Boolean
            i += 1
            Return i < rows.Count
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return rows.Count > 0
            End Get
        End Property

        Default Public ReadOnly Property Item(k As Integer) As Object
            Get
                Return rows(i)(k)
            End Get
        End Property

        Default Public ReadOnly Property Item(k As String) As Object
            Get
                Return Item(n.FindIndex(Function(x) String.Compare(x, k, True) = 0))
            End Get
        End Property

        ''' <summary>
        ''' Closing the reader closes the connection only when it was opened with CloseConnection,
        ''' and the rows stay readable afterwards; OleDb's Read after Close throws.
        ''' </summary>
        Public Sub Close()
            If c IsNot Nothing Then c.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private cm As OleDbCommand

        Public Sub New(sql As String, c As OleDbConnection)
            cm = New OleDbCommand(sql, c)
        End Sub

        Public Function Fill(ds As DataSet, t As String) As Integer
            Return New SqliteDataAdapter(cm.Sq).Fill(ds, t)
        End Function
    End Class

End Namespace
