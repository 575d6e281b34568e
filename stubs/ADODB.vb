' Stand-in for ADODB (ActiveX Data Objects; COM is not available) over SQLite through Mono.Data.Sqlite.
' Each database file (.mdb, .wd8, .wr8, .rce) is a SQLite file under its own name. Only the members
' that the form calls are here, behaving as Jet and ADO do where the code relies on it.
Imports System.Globalization
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.ADODB

    Public Enum CursorTypeEnum
        adOpenDynamic = 2
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Enum AffectEnum
        adAffectCurrent = 1
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        ''' <summary>
        ''' Provider is only stored. Nothing in this stub reads it, while ADO uses it to choose the
        ''' OLE DB provider that opens the source.
        ''' </summary>
        Public Property Provider As String = ""
        Friend Db As SqliteConnection
        Private ReadOnly recordsets As New List(Of WeakReference)

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ' Opens the file named by Data Source=, given here or in ConnectionString. A missing file, or
        ' one that is not a database, is an error that leaves the connection closed, as in Jet.
        Public Sub Open(Optional ByVal source As String = Nothing)
            If Db IsNot Nothing Then Throw New InvalidOperationException(Jet.IsOpen)
            If source IsNot Nothing Then ConnectionString = source
            ' Only Data Source is taken from the connection string. Its other keys, such as a
            ' database password, are not used here, unlike ADO, which passes them on to the
            ' provider.
            Dim path = Jet.DataSource(ConnectionString)
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
            Jet.RegisterFunctions()
            Dim opened As New SqliteConnection("Data Source=" & path)
            Try
                opened.Open()
                Using cmd = opened.CreateCommand()
                    cmd.CommandText = "PRAGMA synchronous = OFF"
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                opened.Dispose()
                Throw
            End Try
            Db = opened
        End Sub

        ' Closes the recordsets opened on this connection too, dropping their unsaved edits.
        Public Sub Close()
            If Db Is Nothing Then Throw New InvalidOperationException(Jet.IsClosed)
            For Each w In recordsets
                Dim rs = TryCast(w.Target, Recordset)
                If rs IsNot Nothing AndAlso rs.IsOpen Then rs.Close()
            Next
            recordsets.Clear()
            Db.Dispose()
            Db = Nothing
        End Sub

        ' Runs any statement; a select gives an open recordset, anything else a closed one.
        Public Function Execute(ByVal sql As String) As Recordset
            Dim rs As New Recordset
            rs.Run(sql, Me)
            Return rs
        End Function

        Friend Sub Track(ByVal rs As Recordset)
            recordsets.RemoveAll(Function(w) Not w.IsAlive)
            recordsets.Add(New WeakReference(rs))
        End Sub
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""

        ' Parameters fills the ? marks of CommandText in order.
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Parameters As Object = Nothing) As Recordset
            ' RecordsAffected is never set by this stub, while ADO fills it with the number of
            ' records the statement changed.
            If ActiveConnection Is Nothing Then Throw New InvalidOperationException(Jet.NoConnection)
            Dim rs As New Recordset
            rs.Run(CommandText, ActiveConnection, Parameters)
            Return rs
        End Function
    End Class

    ' Holds all rows of its query in memory, as a keyset cursor does. A single-table select also
    ' fetches each row's rowid, so that AddNew, Update and Delete can write back to the table.
    Public Class Recordset
        Private cn As Connection
        Private names() As String, types() As String
        Private rows As List(Of Object())  ' a deleted row becomes Nothing
        Private pos As Integer
        Private adding() As Object         ' the row begun by AddNew, until it is saved
        Private ReadOnly dirty As New List(Of Integer)
        Private table As String, head As String
        Private ReadOnly fieldList As New Fields(Me)

        Friend ReadOnly Property IsOpen As Boolean
            Get
                Return rows IsNot Nothing
            End Get
        End Property

        Public Sub Open(ByVal source As String, ByVal activeConnection As Connection, Optional ByVal cursorType As CursorTypeEnum = CursorTypeEnum.adOpenDynamic, Optional ByVal lockType As LockTypeEnum = LockTypeEnum.adLockOptimistic)
            If IsOpen Then Throw New InvalidOperationException(Jet.IsOpen)
            ' cursorType and lockType are ignored here. The rows are always held in memory and a
            ' single-table select is always updatable, while ADO refuses edits under a read-only
            ' lock. The source must also be SQL in this stub, whereas ADO also accepts a bare
            ' table name.
            Run(source, activeConnection)
        End Sub

        Friend Sub Run(ByVal sql As String, ByVal connection As Connection, Optional ByVal parameters As Object = Nothing)
            If connection Is Nothing OrElse connection.Db Is Nothing Then Throw New InvalidOperationException(Jet.NoConnection)
            Dim q = Jet.Translate(sql)
            Using cmd = connection.Db.CreateCommand()
                cmd.CommandText = q.Sql
                If parameters IsNot Nothing Then
                    For Each v In parameters
                        cmd.Parameters.Add(New SqliteParameter With {.Value = v})
                    Next
                End If
                Using r = cmd.ExecuteReader()
                    If r.FieldCount > 0 Then
                        Dim n = r.FieldCount - If(q.Head Is Nothing, 0, 1), k = 0
                        ReDim names(n - 1), types(n - 1)
                        For i = 0 To n - 1
                            names(i) = r.GetName(i)
                            types(i) = r.GetDataTypeName(i)
                            ' Jet names an expression without an alias Expr1000, Expr1001, ...
                            If types(i) = "" AndAlso Not Regex.IsMatch(names(i), "^[\w ]+$") Then names(i) = "Expr" & (1000 + k) : k += 1
                        Next
                        rows = New List(Of Object())
                        While r.Read()
                            rows.Add(Jet.ReadRow(r))
                        End While
                        cn = connection
                        table = q.Table
                        head = q.Head
                        pos = 0
                        adding = Nothing
                        dirty.Clear()
                        cn.Track(Me)
                    End If
                End Using
            End Using
            ' A table made empty by CREATE TABLE loses its placeholder with its first real column.
            If q.Altered Then
                Using cmd = connection.Db.CreateCommand()
                    cmd.CommandText = "ALTER TABLE " & q.Table & " DROP COLUMN " & Jet.Placeholder
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex As SqliteException
                    End Try
                End Using
            End If
        End Sub

        ' Unsaved edits are dropped.
        Public Sub Close()
            ' Where this stub silently drops an edit or AddNew that is in progress, ADO raises an
            ' error on Close under immediate update until Update or CancelUpdate is called.
            CheckOpen()
            rows = Nothing
            names = Nothing
            adding = Nothing
            dirty.Clear()
            cn = Nothing
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return adding Is Nothing AndAlso pos >= rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                CheckOpen()
                Return rows.Where(Function(row) row IsNot Nothing).Count()
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return fieldList
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Return fieldList(index)
            End Get
        End Property

        Public Sub MoveFirst()
            Save()
            pos = 0
            Skip()
            If pos >= rows.Count Then Throw New InvalidOperationException(Jet.NoRecord)
        End Sub

        Public Sub MoveNext()
            Save()
            If pos >= rows.Count Then Throw New InvalidOperationException(Jet.NoRecord)
            pos += 1
            Skip()
        End Sub

        Public Sub MoveLast()
            Save()
            Dim last = rows.FindLastIndex(Function(row) row IsNot Nothing)
            If last < 0 Then Throw New InvalidOperationException(Jet.NoRecord)
            pos = last
        End Sub

        Public Sub AddNew()
            Save()
            ReDim adding(names.Length)
            For i = 0 To names.Length - 1
                adding(i) = DBNull.Value
            Next
        End Sub

        Public Sub Update()
            Save()
        End Sub

        ' The deleted row stays current, without values, until the next move.
        Public Sub Delete(Optional ByVal affectRecords As AffectEnum = AffectEnum.adAffectCurrent)
            Dim row = Current()
            If table Is Nothing Then Throw New InvalidOperationException(Jet.NotUpdatable)
            dirty.Clear()
            If adding IsNot Nothing Then
                adding = Nothing
                Return
            End If
            Using cmd = cn.Db.CreateCommand()
                cmd.CommandText = "DELETE FROM " & table & " WHERE rowid = " & row(names.Length)
                cmd.ExecuteNonQuery()
            End Using
            rows(pos) = Nothing
        End Sub

        Friend Function FieldIndex(ByVal index As Object) As Integer
            CheckOpen()
            Dim i As Integer
            If TypeOf index Is String Then
                i = Array.FindIndex(names, Function(s) String.Equals(s, CStr(index), StringComparison.OrdinalIgnoreCase))
            Else
                i = CInt(index)
            End If
            If i < 0 OrElse i >= names.Length Then Throw New IndexOutOfRangeException(Jet.NoItem)
            Return i
        End Function

        Friend Function FieldCount() As Integer
            Return If(names Is Nothing, 0, names.Length)
        End Function

        Friend Function FieldName(ByVal i As Integer) As String
            Return names(i)
        End Function

        Friend Function GetValue(ByVal i As Integer) As Object
            Return Current()(i)
        End Function

        Friend Sub SetValue(ByVal i As Integer, ByVal value As Object)
            Current()(i) = Jet.ToColumn(value, types(i))
            If Not dirty.Contains(i) Then dirty.Add(i)
        End Sub

        Private Sub CheckOpen()
            If Not IsOpen Then Throw New InvalidOperationException(Jet.IsClosed)
        End Sub

        Private Function Current() As Object()
            CheckOpen()
            If adding IsNot Nothing Then Return adding
            If pos >= rows.Count OrElse rows(pos) Is Nothing Then Throw New InvalidOperationException(Jet.NoRecord)
            Return rows(pos)
        End Function

        Private Sub Skip()
            While pos < rows.Count AndAlso rows(pos) Is Nothing
                pos += 1
            End While
        End Sub

        ' Writes the edited or added row to the table and reads it back, so that an autonumber id,
        ' defaults and stored types show. The added row is appended and stays current.
        Private Sub Save()
            CheckOpen()
            If dirty.Count = 0 AndAlso adding Is Nothing Then Return
            If table Is Nothing Then Throw New InvalidOperationException(Jet.NotUpdatable)
            Dim row = Current(), n = names.Length
            Using cmd = cn.Db.CreateCommand()
                For Each i In dirty
                    cmd.Parameters.AddWithValue("@p" & i, Jet.ToParameter(row(i)))
                Next
                Dim cols = dirty.Select(Function(i) "[" & names(i) & "]")
                Dim pars = dirty.Select(Function(i) "@p" & i)
                If adding IsNot Nothing Then
                    If dirty.Count = 0 Then
                        cmd.CommandText = "INSERT INTO " & table & " DEFAULT VALUES"
                    Else
                        cmd.CommandText = "INSERT INTO " & table & " (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", pars) & ")"
                    End If
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "SELECT last_insert_rowid()"
                    row(n) = cmd.ExecuteScalar()
                    rows.Add(row)
                    pos = rows.Count - 1
                    adding = Nothing
                Else
                    cmd.CommandText = "UPDATE " & table & " SET " & String.Join(", ", cols.Zip(pars, Function(c, p) c & " = " & p)) & " WHERE rowid = " & row(n)
                    cmd.ExecuteNonQuery()
                End If
                dirty.Clear()
                cmd.Parameters.Clear()
                cmd.CommandText = head & " WHERE rowid = " & row(n)
                Using r = cmd.ExecuteReader()
                    If r.Read() Then rows(pos) = Jet.ReadRow(r)
                End Using
            End Using
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly rs As Recordset

        Friend Sub New(ByVal rs As Recordset)
            Me.rs = rs
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Return New Field(rs, rs.FieldIndex(index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return rs.FieldCount()
            End Get
        End Property
    End Class

    ' A field of the current row: it reads and writes whatever row is current when used.
    Public Class Field
        Private ReadOnly rs As Recordset, index As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal index As Integer)
            Me.rs = rs
            Me.index = index
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return rs.FieldName(index)
            End Get
        End Property

        Public Property Value As Object
            Get
                Return rs.GetValue(index)
            End Get
            Set(ByVal v As Object)
                rs.SetValue(index, v)
            End Set
        End Property
    End Class

    ' Jet's Int(): the largest whole number not above the argument.
    <SqliteFunction(Name:="INT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetInt
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return Math.Floor(Convert.ToDouble(args(0), CultureInfo.InvariantCulture))
        End Function
    End Class

    ' A statement rewritten for SQLite. Table and Head are set for a select on one table (Head
    ' fetches one row by rowid) and for ALTER TABLE ... ADD (Altered).
    Friend Class JetQuery
        Public Sql As String, Table As String, Head As String, Altered As Boolean
    End Class

    ' The Jet dialect and ADO messages, turned into SQLite.
    Friend NotInheritable Class Jet
        Friend Const NoRecord = "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."
        Friend Const IsClosed = "Operation is not allowed when the object is closed."
        Friend Const IsOpen = "Operation is not allowed when the object is open."
        Friend Const NoConnection = "The connection cannot be used to perform this operation. It is either closed or invalid in this context."
        Friend Const NoItem = "Item cannot be found in the collection corresponding to the requested name or ordinal."
        Friend Const NotUpdatable = "Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype."
        Friend Const Placeholder = "zzplaceholder"
        Private Shared ReadOnly tokens As New Regex("'(?:[^']|'')*'|""(?:[^""]|"""")*""|\[[^\]]*\]|\d+(?:\.\d+)?(?:[eE][-+]?\d+)?|\w+|\s+|.", RegexOptions.Singleline)
        Private Shared registered As Boolean

        Friend Shared Sub RegisterFunctions()
            If registered Then Return
            SqliteFunction.RegisterFunction(GetType(JetInt))
            registered = True
        End Sub

        ' The file named by Data Source=, with the Windows separators made Unix ones.
        Friend Shared Function DataSource(ByVal cs As String) As String
            Dim m = Regex.Match(cs & "", "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("The connection string names no Data Source.")
            Return m.Groups(1).Value.Trim().Trim(""""c).Replace("\", "/")
        End Function

        ' Rewrites what SQLite reads otherwise or not at all: "delete * from", the column name group,
        ' double-quoted strings, / (always a real division in Jet), an alias used later in the same
        ' select list, CREATE TABLE with no columns and Jet's column types in ALTER TABLE ... ADD.
        Friend Shared Function Translate(ByVal sql As String) As JetQuery
            Dim q As New JetQuery
            Dim t = (From m As Match In tokens.Matches(sql) Select m.Value).ToList()
            Dim ix = Enumerable.Range(0, t.Count).Where(Function(i) t(i).Trim() <> "").ToList()
            Dim up = Function(k As Integer) If(k < ix.Count, t(ix(k)).ToUpperInvariant(), "")
            For k = 0 To ix.Count - 1
                Dim s = t(ix(k))
                If s.StartsWith("""") Then
                    t(ix(k)) = "'" & s.Substring(1, s.Length - 2).Replace("""""", """").Replace("'", "''") & "'"
                ElseIf up(k) = "GROUP" AndAlso up(k + 1) <> "BY" Then
                    t(ix(k)) = "[" & s & "]"
                ElseIf s = "/" Then
                    t(ix(k)) = "*1.0/"
                End If
            Next
            Select Case up(0)
                Case "DELETE"
                    If up(1) = "*" Then t(ix(1)) = ""
                Case "CREATE"
                    If up(1) = "TABLE" AndAlso ix.Count = 3 Then t(ix(2)) &= " (" & Placeholder & ")"
                Case "ALTER"
                    Dim k = If(up(4) = "COLUMN", 6, 5)
                    If up(1) = "TABLE" AndAlso up(3) = "ADD" AndAlso k < ix.Count Then
                        q.Table = t(ix(2))
                        q.Altered = True
                        t(ix(k)) = ColumnType(t(ix(k)))
                        If up(k + 1) = "(" Then t(ix(k + 1)) = "" : t(ix(k + 2)) = "" : t(ix(k + 3)) = ""
                    End If
                Case "SELECT"
                    Dim from = Enumerable.Range(1, Math.Max(ix.Count - 1, 0)).FirstOrDefault(Function(k) up(k) = "FROM" AndAlso Depth(t, ix, k) = 0)
                    If from > 0 Then
                        Aliases(t, ix, from)
                        Dim list = String.Concat(t.GetRange(ix(1), ix(from) - ix(1)))
                        Dim tail = up(from + 2)
                        If up(1) <> "DISTINCT" AndAlso Not list.Contains("(") AndAlso from + 1 < ix.Count AndAlso Regex.IsMatch(t(ix(from + 1)), "^(\w+|\[.*\])$") AndAlso (tail = "" OrElse tail = "WHERE" OrElse tail = "ORDER") Then
                            q.Table = t(ix(from + 1))
                            q.Head = "SELECT " & list.Trim() & ", rowid AS zzrowid FROM " & q.Table
                            t(ix(from)) = ", rowid AS zzrowid " & t(ix(from))
                        End If
                    End If
            End Select
            q.Sql = String.Concat(t)
            Return q
        End Function

        Private Shared Function Depth(ByVal t As List(Of String), ByVal ix As List(Of Integer), ByVal k As Integer) As Integer
            Return Enumerable.Range(0, k).Sum(Function(j) If(t(ix(j)) = "(", 1, If(t(ix(j)) = ")", -1, 0)))
        End Function

        ' Jet lets a later item of the select list use an earlier item's alias, as in
        ' "sum(x) as wt, count(x) as ct, wt/ct as pwt": the alias becomes its expression.
        Private Shared Sub Aliases(ByVal t As List(Of String), ByVal ix As List(Of Integer), ByVal from As Integer)
            Dim known As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim start = 1
            For k = 1 To from
                If k < from AndAlso Not (t(ix(k)) = "," AndAlso Depth(t, ix, k) = 0) Then Continue For
                Dim last = k - 1
                If last - start >= 2 AndAlso t(ix(last - 1)).ToUpperInvariant() = "AS" Then last -= 2
                For j = start To last
                    Dim s = t(ix(j))
                    If known.ContainsKey(s) AndAlso t(ix(j - 1)) <> "." AndAlso (j + 1 >= ix.Count OrElse t(ix(j + 1)) <> "(") Then t(ix(j)) = "(" & known(s) & ")"
                Next
                If last < k - 1 Then known(t(ix(k - 1)).Trim("["c, "]"c)) = String.Concat(t.GetRange(ix(start), ix(last) - ix(start) + 1))
                start = k + 1
            Next
        End Sub

        Private Shared Function ColumnType(ByVal jetType As String) As String
            Select Case jetType.ToUpperInvariant()
                Case "TEXT", "CHAR", "VARCHAR", "MEMO", "LONGTEXT"
                    Return "TEXT COLLATE NOCASE"
                Case "INTEGER", "INT", "LONG", "SHORT", "SMALLINT", "BYTE"
                    Return "INTEGER"
                Case "NUMBER", "DOUBLE", "SINGLE", "FLOAT", "REAL", "CURRENCY"
                    Return "DOUBLE"
                Case "BIT", "YESNO", "LOGICAL", "BOOLEAN"
                    Return "BOOLEAN"
                Case Else
                    Return jetType
            End Select
        End Function

        ' One row as the form sees it: Long for whole numbers, Double for reals, Boolean for
        ' yes/no columns, String for text and DBNull for Null.
        Friend Shared Function ReadRow(ByVal r As SqliteDataReader) As Object()
            Dim row(r.FieldCount - 1) As Object
            For i = 0 To r.FieldCount - 1
                Dim v As Object
                Try
                    v = If(r.IsDBNull(i), DBNull.Value, r.GetValue(i))
                Catch ex As FormatException
                    v = r.GetString(i)  ' text that is no date, in a date column
                End Try
                Select Case Type.GetTypeCode(v.GetType())
                    Case TypeCode.Single
                        v = r.GetDouble(i)
                    Case TypeCode.Decimal
                        v = CDbl(v)
                    Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.Int32, TypeCode.UInt16, TypeCode.UInt32
                        v = Convert.ToInt64(v)
                End Select
                row(i) = v
            Next
            Return row
        End Function

        ' A value written to a field, in the form that it reads back until the row is saved.
        Friend Shared Function ToColumn(ByVal v As Object, ByVal type As String) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            If Regex.IsMatch(type, "BOOL|BIT|YESNO|LOGICAL", RegexOptions.IgnoreCase) Then Return CBool(v)
            If Regex.IsMatch(type, "DATE|TIME", RegexOptions.IgnoreCase) AndAlso TypeOf v Is String AndAlso IsDate(v) Then Return CDate(v)
            Select Case System.Type.GetTypeCode(v.GetType())
                Case TypeCode.Boolean
                    Return If(CBool(v), -1L, 0L)
                Case TypeCode.Single, TypeCode.Decimal
                    Return CDbl(CDec(v))
                Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32
                    Return CLng(v)
            End Select
            Return v
        End Function

        Friend Shared Function ToParameter(ByVal v As Object) As Object
            If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
            Return v
        End Function
    End Class

End Namespace
