' Stand-in for the Jet / ACE OLE DB provider (System.Data.OleDb), which does not exist on this
' machine. It hands the program's own SQL to SQLite through Mono.Data.Sqlite: the database file
' named by Data Source is an SQLite file whose columns are declared TEXT(n), INT, DOUBLE and
' DATETIME, which come back as String (MaxLength n), Int32, Double and DateTime as Jet gives them.
' Only the members the program calls are here. Jet's dialect is carried over: Instr and Mid, "+"
' joining text, "Delete * From", "Select * Into T From S In 'file'", and "?" bound by position.
Imports Mono.Data.Sqlite
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
        Friend Sqlite As SqliteConnection
        ' Readers and commands opened on this connection, ended by Close.
        Friend Opened As New List(Of IDisposable)

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetMid))
            SqliteFunction.RegisterFunction(GetType(JetInstr))
        End Sub

        ''' <summary>
        ''' Opens the file quoted after Data Source. A missing file or one that is no database
        ''' throws, as Jet does; nothing is created.
        ''' </summary>
        Public Sub Open()
            Close()
            Dim m As Match = Regex.Match(ConnectionString, "Data Source='(.*)'", RegexOptions.IgnoreCase)
            Dim FilePath As String = m.Groups(1).Value.Replace("\", "/")
            If Not m.Success OrElse Not IO.File.Exists(FilePath) Then Throw New IO.FileNotFoundException("找不到数据库文件", FilePath)
            Dim Builder As New SqliteConnectionStringBuilder()
            Builder.DataSource = FilePath
            Builder.FailIfMissing = True
            Sqlite = New SqliteConnection(Builder.ConnectionString)
            Sqlite.Open()
            Try
                Using Probe As New SqliteCommand("Select Count(*) From sqlite_master", Sqlite)
                    Probe.ExecuteScalar()
                End Using
            Catch
                Close()
                Throw
            End Try
        End Sub

        Public Sub Close()
            If Sqlite Is Nothing Then Exit Sub
            For Each Item As IDisposable In Opened
                Item.Dispose()
            Next
            Opened.Clear()
            Sqlite.Close()
            Sqlite = Nothing
        End Sub

        ''' <summary>
        ''' "Tables" gives one row per user table in name order: TABLE_NAME at column 2 and
        ''' TABLE_TYPE "TABLE" at column 3.
        ''' </summary>
        Public Function GetSchema(ByVal CollectionName As String) As DataTable
            Dim Dt As New DataTable(CollectionName)
            Dt.Columns.Add("TABLE_CATALOG")
            Dt.Columns.Add("TABLE_SCHEMA")
            Dt.Columns.Add("TABLE_NAME")
            Dt.Columns.Add("TABLE_TYPE")
            Using Cmd As New SqliteCommand("Select name From sqlite_master Where type='table' And name Not Like 'sqlite\_%' Escape '\' Order By name", Sqlite)
                Using Rd As SqliteDataReader = Cmd.ExecuteReader()
                    While Rd.Read()
                        Dt.Rows.Add(Nothing, Nothing, Rd.GetString(0), "TABLE")
                    End While
                End Using
            End Using
            Return Dt
        End Function
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of Object)

        ' Jet binds "?" by position, so the name is not kept.
        Public Sub AddWithValue(ByVal ParameterName As String, ByVal Value As Object)
            Add(Value)
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal CmdText As String, ByVal Conn As OleDbConnection)
            CommandText = CmdText
            Connection = Conn
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Dim Cmd As SqliteCommand = Build()
            Dim Rd As New OleDbDataReader(Cmd.ExecuteReader())
            Connection.Opened.Add(Rd)
            Return Rd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim m As Match = Regex.Match(CommandText, "^\s*Select\s+\*\s+Into\s+(\S+)\s+From\s+(\S+)\s+In\s+'((?:[^']|'')*)'\s*$", RegexOptions.IgnoreCase)
            If m.Success Then
                ' Jet's copy of a table from another file: attach it, copy, detach.
                Dim Source As String = m.Groups(3).Value.Replace("''", "'").Replace("\", "/")
                If Not IO.File.Exists(Source) Then Throw New IO.FileNotFoundException("找不到数据库文件", Source)
                Using Cmd As New SqliteCommand("Attach Database ? As JetSource", Connection.Sqlite)
                    Cmd.Parameters.Add(New SqliteParameter With {.Value = Source})
                    Cmd.ExecuteNonQuery()
                End Using
                Try
                    Using Cmd As New SqliteCommand("Create Table " & m.Groups(1).Value & " As Select * From JetSource." & m.Groups(2).Value, Connection.Sqlite)
                        Return Cmd.ExecuteNonQuery()
                    End Using
                Finally
                    Using Cmd As New SqliteCommand("Detach Database JetSource", Connection.Sqlite)
                        Cmd.ExecuteNonQuery()
                    End Using
                End Try
            End If
            Using Cmd As SqliteCommand = Build()
                Return Cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Carries Jet's SQL over to SQLite and binds the parameters in order.
        ''' </summary>
        Friend Function Build() As SqliteCommand
            Dim Sql As String = Regex.Replace(CommandText, "^\s*Delete\s+\*\s+From\b", "Delete From", RegexOptions.IgnoreCase)
            ' Outside quoted text, "+" joins text in Jet, which SQLite writes "||".
            Sql = Regex.Replace(Sql, "('(?:[^']|'')*')|\+", Function(x) IIf(x.Groups(1).Success, x.Value, "||"))
            Dim Cmd As New SqliteCommand(Sql, Connection.Sqlite)
            For Each Value As Object In Parameters
                Cmd.Parameters.Add(New SqliteParameter With {.Value = Value})
            Next
            Connection.Opened.Add(Cmd)
            Return Cmd
        End Function
    End Class

    Public Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(ByVal Rd As SqliteDataReader)
            Reader = Rd
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Sub Close()
            Reader.Close()
        End Sub

        Private Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' A column by position or by name, the name in any case; an unknown name throws.
        ''' NULL comes back as DBNull.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Column As Object) As Object
            Get
                If TypeOf Column Is String Then
                    For i As Integer = 0 To Reader.FieldCount - 1
                        If String.Compare(Reader.GetName(i), Column, True) = 0 Then Return Reader.GetValue(i)
                    Next
                    Throw New IndexOutOfRangeException(Column)
                End If
                Return Reader.GetValue(CInt(Column))
            End Get
        End Property
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand
        Public Property MissingSchemaAction As MissingSchemaAction = MissingSchemaAction.Add

        Public Sub New(ByVal SelectCommandText As String, ByVal SelectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(SelectCommandText, SelectConnection)
        End Sub

        Public Function Fill(ByVal Table As DataTable) As Integer
            Using Adapter As SqliteDataAdapter = Build()
                Return Adapter.Fill(Table)
            End Using
        End Function

        Public Function Fill(ByVal Data As DataSet) As Integer
            Using Adapter As SqliteDataAdapter = Build()
                Return Adapter.Fill(Data)
            End Using
        End Function

        Private Function Build() As SqliteDataAdapter
            Dim Adapter As New SqliteDataAdapter(SelectCommand.Build())
            Adapter.MissingSchemaAction = MissingSchemaAction
            Return Adapter
        End Function
    End Class

    ' Jet's Mid(text, start[, length]); NULL in gives NULL out.
    <SqliteFunction(Name:="Mid", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class JetMid
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal Args() As Object) As Object
            If Array.Exists(Args, Function(a) a Is Nothing OrElse IsDBNull(a)) Then Return DBNull.Value
            If Args.Length > 2 Then Return Strings.Mid(CStr(Args(0)), CInt(Args(1)), CInt(Args(2)))
            Return Strings.Mid(CStr(Args(0)), CInt(Args(1)))
        End Function
    End Class

    ' Jet's Instr([start,] text, find), comparing as text; NULL in gives NULL out.
    <SqliteFunction(Name:="Instr", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class JetInstr
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal Args() As Object) As Object
            If Array.Exists(Args, Function(a) a Is Nothing OrElse IsDBNull(a)) Then Return DBNull.Value
            If Args.Length > 2 Then Return Strings.InStr(CInt(Args(0)), CStr(Args(1)), CStr(Args(2)), CompareMethod.Text)
            Return Strings.InStr(CStr(Args(0)), CStr(Args(1)), CompareMethod.Text)
        End Function
    End Class
End Namespace
