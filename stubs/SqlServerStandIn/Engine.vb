' Databases (loaded from the data folder) and the small SQL subset the stand-in understands.
Imports System.Globalization
Imports System.Xml

Public Class Database
    Public Name As String
    Public Rows As List(Of Object()) ' Nothing: no WinCC_Audit_Trails table (master)
    Public ReadOnly Users As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Schemas As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
End Class

Public Module Server
    Public Const TableName As String = "WinCC_Audit_Trails"
    Public ReadOnly Columns As String() = {"Nr", "DateTime", "ProjectGUID", "DatabaseName", "ApplicationName",
        "TableName", "FieldName", "EventType", "EventItem", "OldValue", "NewValue", "PCName", "OSUser", "AppUser",
        "UserName", "AuditType", "Comments", "T1", "T2", "T3", "checksum"}
    Public ReadOnly Databases As New Dictionary(Of String, Database)(StringComparer.OrdinalIgnoreCase)

    Public Function ColType(i As Integer) As String
        Return If(i = 0, "bigint", If(i = 1, "datetime", "nvarchar"))
    End Function

    Public Function ColIndex(name As String) As Integer
        Return Array.FindIndex(Columns, Function(c) String.Equals(c, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ' SQL Server datetime keeps 1/300 s.
    Public Function RoundDt(d As DateTime) As DateTime
        Return d.Date.AddMilliseconds(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3) / 0.3)
    End Function

    Public Function ParseDate(s As String) As DateTime
        Dim d As DateTime
        If DateTime.TryParse(s.Trim(), CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return RoundDt(d)
        Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
    End Function

    Public Sub Load(dir As String)
        Databases("master") = New Database With {.Name = "master"}
        For Each f In Directory.GetFiles(dir, "*.xml")
            Dim db As New Database With {.Name = Path.GetFileNameWithoutExtension(f), .Rows = New List(Of Object())}
            Dim doc As New XmlDocument()
            doc.Load(f)
            ' attribute name -> column (rs:name holds the real name when ADO had to mangle it)
            Dim map As New Dictionary(Of String, Integer)
            For Each at As XmlElement In doc.GetElementsByTagName("AttributeType", "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882")
                Dim real = at.GetAttribute("name", "urn:schemas-microsoft-com:rowset")
                Dim i = ColIndex(If(real = "", at.GetAttribute("name"), real))
                If i >= 0 Then map(at.GetAttribute("name")) = i
            Next
            For Each row As XmlElement In doc.GetElementsByTagName("row", "#RowsetSchema")
                Dim values(Columns.Length - 1) As Object
                For Each a As XmlAttribute In row.Attributes
                    Dim i As Integer
                    If Not map.TryGetValue(a.LocalName, i) Then i = ColIndex(a.LocalName)
                    If i = 0 Then
                        values(i) = Long.Parse(a.Value, CultureInfo.InvariantCulture)
                    ElseIf i = 1 Then
                        values(i) = ParseDate(a.Value)
                    ElseIf i > 1 Then
                        values(i) = a.Value
                    End If
                Next
                db.Rows.Add(values)
            Next
            Dim users = Path.ChangeExtension(f, ".users")
            If File.Exists(users) Then
                For Each u In File.ReadAllLines(users)
                    If u.Trim() <> "" Then db.Users.Add(u.Trim())
                Next
            End If
            Databases(db.Name) = db
        Next
    End Sub

    ' Nothing when the login may open the database, else error 4060.
    Public Function CheckAccess(login As String, db As String) As SqlError
        Dim d As Database = Nothing
        Dim ok = Databases.TryGetValue(db, d)
        If ok AndAlso Not (login.Equals("sa", StringComparison.OrdinalIgnoreCase) OrElse d.Rows Is Nothing) Then
            SyncLock d
                ok = d.Users.Contains(login)
            End SyncLock
        End If
        If ok Then Return Nothing
        Return New SqlError(4060, "Cannot open database """ & db & """ requested by the login. The login failed.", 11)
    End Function

    Public Function CanonicalName(db As String) As String
        Return Databases(db).Name
    End Function
End Module

Public Class Tok
    Public Kind As Char ' i identifier, q [quoted] identifier, n number, s string, v @variable, p punctuation
    Public Text As String
    Public Function Kw(word As String) As Boolean
        Return Kind = "i"c AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
    End Function
End Class

Public Class Engine
    Private ReadOnly s As Session
    Private ReadOnly t As TokenWriter
    Private toks As List(Of Tok)
    Private pos As Integer
    Private ReadOnly vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) ' sp_executesql parameters
    Private Shared ReadOnly StatementWords As String() = {"SELECT", "SET", "IF", "CREATE", "DROP", "EXEC", "EXECUTE", "USE"}

    Private Sub New(session As Session, writer As TokenWriter)
        s = session : t = writer
    End Sub

    Private ReadOnly Property Db As Database
        Get
            Return Databases(s.CurrentDb)
        End Get
    End Property

    ' ---- entry points ----
    Public Shared Sub RunBatch(session As Session, sql As String, t As TokenWriter)
        Dim e As New Engine(session, t)
        Try
            e.RunStatements(sql)
        Catch ex As SqlError
            t.Error(ex) : t.Done(2, 0, 0)
        End Try
        If t.LastDone < 0 Then t.Done(0, 0, 0) Else t.FinishStatements()
    End Sub

    Public Shared Sub RunProc(session As Session, name As String, pars As List(Of KeyValuePair(Of String, Object)), t As TokenWriter)
        Dim e As New Engine(session, t)
        Try
            e.ExecProc(name, pars)
            t.Done(0, &HE0, 0, &HFE)
        Catch ex As SqlError
            t.DoneToken = &HFD
            t.Error(ex, name) : t.Done(2, &HE0, 0, &HFE)
        End Try
    End Sub

    Private Sub RunStatements(sql As String)
        toks = Tokenize(sql) : pos = 0
        While pos < toks.Count
            If Peek.Text = ";" AndAlso Peek.Kind = "p"c Then pos += 1 Else Statement(True)
        End While
    End Sub

    ' ---- tokenizer ----
    Private Shared Function Tokenize(sql As String) As List(Of Tok)
        Dim list As New List(Of Tok), i = 0, n = sql.Length
        While i < n
            Dim c = sql(i), start = i
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim e = sql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                list.Add(New Tok With {.Kind = "s"c, .Text = Quoted(sql, If(c = "'"c, i, i + 1), "'"c, i)})
            ElseIf c = "["c OrElse c = """"c Then
                list.Add(New Tok With {.Kind = "q"c, .Text = Quoted(sql, i, If(c = "["c, "]"c, """"c), i)})
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                list.Add(New Tok With {.Kind = "n"c, .Text = sql.Substring(start, i - start)})
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse "_@#$".IndexOf(sql(i)) >= 0) : i += 1 : End While
                list.Add(New Tok With {.Kind = If(c = "@"c, "v"c, "i"c), .Text = sql.Substring(start, i - start)})
            Else
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                Dim len = If(two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=", 2, 1)
                list.Add(New Tok With {.Kind = "p"c, .Text = sql.Substring(i, len)})
                i += len
            End If
        End While
        Return list
    End Function

    ' Reads a quoted token starting at the opening quote at q; doubled closing quotes are escapes.
    Private Shared Function Quoted(sql As String, q As Integer, close As Char, ByRef i As Integer) As String
        Dim sb As New StringBuilder(), j = q + 1
        Do
            If j >= sql.Length Then
                If close = "'"c Then Throw New SqlError(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
                Throw New SqlError(102, "Incorrect syntax near '" & sb.ToString() & "'.")
            End If
            If sql(j) = close Then
                If j + 1 < sql.Length AndAlso sql(j + 1) = close Then
                    sb.Append(close) : j += 2
                Else
                    i = j + 1 : Return sb.ToString()
                End If
            Else
                sb.Append(sql(j)) : j += 1
            End If
        Loop
    End Function

    ' ---- parser helpers ----
    Private ReadOnly Property Peek As Tok
        Get
            Return If(pos < toks.Count, toks(pos), New Tok With {.Kind = "e"c, .Text = ""})
        End Get
    End Property

    Private Function SyntaxError() As SqlError
        Dim near = If(pos < toks.Count, toks(pos), If(toks.Count > 0, toks(toks.Count - 1), New Tok With {.Text = ""}))
        Return New SqlError(102, "Incorrect syntax near '" & near.Text & "'.", 15)
    End Function

    Private Function Take() As Tok
        If pos >= toks.Count Then Throw SyntaxError()
        pos += 1
        Return toks(pos - 1)
    End Function

    Private Function IsKw(word As String) As Boolean
        Return Peek.Kw(word)
    End Function

    Private Function AcceptKw(word As String) As Boolean
        If Not IsKw(word) Then Return False
        pos += 1 : Return True
    End Function

    Private Sub ExpectKw(word As String)
        If Not AcceptKw(word) Then Throw SyntaxError()
    End Sub

    Private Function AcceptP(p As String) As Boolean
        If Peek.Kind <> "p"c OrElse Peek.Text <> p Then Return False
        pos += 1 : Return True
    End Function

    Private Sub ExpectP(p As String)
        If Not AcceptP(p) Then Throw SyntaxError()
    End Sub

    ' name or a.b.c; returns all parts
    Private Function Name() As List(Of String)
        Dim parts As New List(Of String)
        Do
            Dim k = Peek
            If k.Kind <> "i"c AndAlso k.Kind <> "q"c Then Throw SyntaxError()
            parts.Add(Take().Text)
        Loop While AcceptP(".")
        Return parts
    End Function

    Private Function Literal() As Object
        If Peek.Kind = "v"c Then
            Dim v As Object = Nothing
            If Not vars.TryGetValue(Peek.Text, v) Then Throw New SqlError(137, "Must declare the scalar variable """ & Peek.Text & """.", 15)
            pos += 1
            If TypeOf v Is Long OrElse TypeOf v Is Double Then Return Convert.ToDecimal(v)
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
            Return If(TypeOf v Is Boolean, CObj(If(CBool(v), 1D, 0D)), v)
        End If
        Dim neg = AcceptP("-")
        Dim k = Take()
        If k.Kind = "s"c AndAlso Not neg Then Return k.Text
        If k.Kind = "n"c Then Return Decimal.Parse(If(neg, "-", "") & k.Text, CultureInfo.InvariantCulture)
        If k.Kw("NULL") AndAlso Not neg Then Return Nothing
        pos -= 1 : Throw SyntaxError()
    End Function

    ' ---- statements ----
    Private Sub Statement(exec As Boolean)
        Dim k = Take()
        If k.Kw("SELECT") Then
            SelectStatement(exec)
        ElseIf k.Kw("IF") Then
            Dim neg = AcceptKw("NOT")
            ExpectKw("EXISTS") : ExpectP("(") : ExpectKw("SELECT")
            ' The select list is skipped unread. Only sys.schemas or sys.database_principals, with
            ' an optional WHERE name = literal, can follow. SQL Server evaluates any query inside
            ' EXISTS.
            While Not IsKw("FROM") : Take() : End While
            pos += 1
            Dim obj = Name()
            Dim where As String = Nothing
            If AcceptKw("WHERE") Then
                ExpectKw("name") : ExpectP("=")
                where = CStr(Literal())
            End If
            ExpectP(")")
            Dim found As Boolean
            Dim what = obj.Last().ToLowerInvariant()
            SyncLock Db
                Select Case what
                    ' An empty set counts as no row here. In SQL Server, sys.schemas and
                    ' sys.database_principals always hold built-in entries such as dbo. Here a
                    ' database starts with no schemas and only the users from its .users file, so
                    ' a check for dbo finds nothing unless the batch or that file added it.
                    Case "schemas" : found = If(where Is Nothing, Db.Schemas.Count > 0, Db.Schemas.Contains(where))
                    Case "database_principals" : found = If(where Is Nothing, Db.Users.Count > 0, Db.Users.Contains(where))
                    Case Else : Throw New SqlError(208, "Invalid object name '" & String.Join(".", obj) & "'.")
                End Select
            End SyncLock
            Dim cond = found Xor neg
            Statement(exec AndAlso cond)
        ElseIf k.Kw("DROP") Then
            Dim kind = Take()
            Dim obj = Name().Last()
            If Not exec Then Return
            SyncLock Db
                If kind.Kw("SCHEMA") Then
                    If Not Db.Schemas.Remove(obj) Then Throw New SqlError(3701, "Cannot drop the schema '" & obj & "', because it does not exist or you do not have permission.")
                ElseIf kind.Kw("USER") Then
                    If Not Db.Users.Remove(obj) Then Throw New SqlError(15151, "Cannot drop the user '" & obj & "', because it does not exist or you do not have permission.")
                Else
                    Throw New SqlError(15151, "DROP " & kind.Text.ToUpperInvariant() & " is not supported by the stand-in.")
                End If
            End SyncLock
            t.Done(1, &HC6, 0)
        ElseIf k.Kw("CREATE") Then
            Dim kind = Take()
            Dim obj = Name().Last()
            If kind.Kw("USER") Then
                ' The login named after FOR or FROM LOGIN is parsed but never looked up. SQL
                ' Server rejects a user for a login that does not exist.
                If AcceptKw("FOR") OrElse AcceptKw("FROM") Then ExpectKw("LOGIN") : Name()
                If AcceptKw("WITHOUT") Then ExpectKw("LOGIN")
                If AcceptKw("WITH") Then ExpectKw("DEFAULT_SCHEMA") : ExpectP("=") : Name()
            ElseIf kind.Kw("SCHEMA") Then
                If AcceptKw("AUTHORIZATION") Then Name()
            Else
                Throw New SqlError(102, "Incorrect syntax near '" & kind.Text & "'. (CREATE " & kind.Text & " is not supported by the stand-in)", 15)
            End If
            If Not exec Then Return
            SyncLock Db
                If kind.Kw("USER") Then
                    If Db.Users.Contains(obj) Then Throw New SqlError(15023, "User, group, or role '" & obj & "' already exists in the current database.")
                    Db.Users.Add(obj)
                Else
                    If Db.Schemas.Contains(obj) Then Throw New SqlError(2714, "There is already an object named '" & obj & "' in the database.")
                    Db.Schemas.Add(obj)
                End If
            End SyncLock
            t.Done(1, &HC6, 0)
        ElseIf k.Kw("EXEC") OrElse k.Kw("EXECUTE") Then
            Dim proc = Name()
            Dim pars As New List(Of KeyValuePair(Of String, Object))
            If Peek.Kind <> "e"c AndAlso Not (Peek.Kind = "p"c AndAlso Peek.Text = ";") AndAlso Not StatementWords.Any(AddressOf IsKw) Then
                Do
                    Dim pn = ""
                    If Peek.Kind = "v"c Then pn = Take().Text : ExpectP("=")
                    Dim v = Literal()
                    pars.Add(New KeyValuePair(Of String, Object)(pn, If(TypeOf v Is Decimal, CObj(v.ToString()), v)))
                Loop While AcceptP(",")
            End If
            If Not exec Then Return
            Dim saved = t.DoneToken
            ExecProc(String.Join(".", proc), pars)
            t.DoneToken = saved
            t.Done(1, &HE0, 0)
        ElseIf k.Kw("SET") Then
            ' Every SET option is skipped without effect, so settings such as ANSI_NULLS or
            ' NOCOUNT change nothing in this stub.
            While Peek.Kind <> "e"c AndAlso Not (Peek.Kind = "p"c AndAlso Peek.Text = ";") AndAlso Not StatementWords.Any(AddressOf IsKw)
                pos += 1
            End While
        ElseIf k.Kw("USE") Then
            Dim dbName = Name().Last()
            If Not exec Then Return
            If Not Databases.ContainsKey(dbName) Then Throw New SqlError(911, "Database '" & dbName & "' does not exist. Make sure that the name is entered correctly.")
            If CheckAccess(s.LoginName, dbName) IsNot Nothing Then Throw New SqlError(916, "The server principal """ & s.LoginName & """ is not able to access the database """ & dbName & """ under the current security context.", 14)
            Dim old = s.CurrentDb
            s.CurrentDb = CanonicalName(dbName)
            t.EnvChange(1, s.CurrentDb, old)
            t.Done(1, 0, 0)
        Else
            ' Only SELECT, IF, DROP, CREATE, EXEC, EXECUTE, SET and USE can begin a statement
            ' here. Any other statement, such as BEGIN, DECLARE or INSERT, gives error 102, though
            ' SQL Server runs them.
            pos -= 1 : Throw SyntaxError()
        End If
    End Sub

    Private Sub SelectStatement(exec As Boolean)
        Dim top = -1
        ' TOP takes only an integer literal, with or without parentheses. SQL Server also allows
        ' PERCENT, WITH TIES and expressions.
        If AcceptKw("TOP") Then
            Dim paren = AcceptP("(")
            Dim n = Take()
            If n.Kind <> "n"c OrElse Not Integer.TryParse(n.Text, top) Then pos -= 1 : Throw SyntaxError()
            If paren Then ExpectP(")")
        End If
        Dim colNames As New List(Of String)
        If Not AcceptP("*") Then
            Do : colNames.Add(Name().Last()) : Loop While AcceptP(",")
        End If
        ExpectKw("FROM")
        Dim table = Name()
        Dim conds As New List(Of Tuple(Of String, String, Object))
        ' WHERE accepts only column-operator-literal comparisons joined by AND. OR, NOT,
        ' parentheses, LIKE, IN and IS NULL give a syntax error here, though SQL Server supports
        ' them.
        If AcceptKw("WHERE") Then
            Do
                Dim col = Name().Last()
                Dim op = Take().Text
                If Array.IndexOf({"=", "<>", "!=", "<", ">", "<=", ">="}, op) < 0 Then pos -= 1 : Throw SyntaxError()
                conds.Add(Tuple.Create(col, op, Literal()))
            Loop While AcceptKw("AND")
        End If
        Dim order As New List(Of Tuple(Of String, Boolean))
        If AcceptKw("ORDER") Then
            ExpectKw("BY")
            Do
                Dim col = Name().Last()
                Dim desc = AcceptKw("DESC")
                If Not desc Then AcceptKw("ASC")
                order.Add(Tuple.Create(col, desc))
            Loop While AcceptP(",")
        End If
        If Not exec Then Return

        ' binding: table, then columns
        Dim rows = Db.Rows
        ' The only table is WinCC_Audit_Trails, optionally under dbo. Any database part before the
        ' schema is ignored here, so otherdb.dbo.WinCC_Audit_Trails reads the current database,
        ' while SQL Server would resolve the named database.
        If rows Is Nothing OrElse Not table.Last().Equals(TableName, StringComparison.OrdinalIgnoreCase) _
           OrElse (table.Count > 1 AndAlso Not table(table.Count - 2).Equals("dbo", StringComparison.OrdinalIgnoreCase)) Then
            Throw New SqlError(208, "Invalid object name '" & String.Join(".", table) & "'.")
        End If
        Dim cols = If(colNames.Count = 0, Enumerable.Range(0, Columns.Length).ToList(), colNames.Select(AddressOf Col).ToList())
        Dim filters = conds.Select(Function(c) MakeFilter(Col(c.Item1), c.Item2, c.Item3)).ToList()
        Dim result = rows.Where(Function(r) filters.All(Function(f) f(r)))
        If order.Count > 0 Then
            Dim keys = order.Select(Function(o) Tuple.Create(Col(o.Item1), o.Item2)).ToList()
            result = result.OrderBy(Function(r) r, Comparer(Of Object()).Create(
                Function(a, b)
                    For Each key In keys
                        Dim c = CompareValues(a(key.Item1), b(key.Item1))
                        If c <> 0 Then Return If(key.Item2, -c, c)
                    Next
                    Return 0
                End Function))
        End If
        If top >= 0 Then result = result.Take(top)
        WriteResult(result.ToList(), cols)
    End Sub

    Private Function Col(name As String) As Integer
        Dim i = ColIndex(name)
        If i < 0 Then Throw New SqlError(207, "Invalid column name '" & name & "'.")
        Return i
    End Function

    Private Shared Function CompareValues(a As Object, b As Object) As Integer
        If a Is Nothing OrElse b Is Nothing Then Return If(a Is Nothing, If(b Is Nothing, 0, -1), 1)
        If TypeOf a Is String Then
            Return String.Compare(CStr(a).TrimEnd(), CStr(b).TrimEnd(), CultureInfo.InvariantCulture,
                                  CompareOptions.IgnoreCase Or CompareOptions.IgnoreKanaType Or CompareOptions.IgnoreWidth)
        End If
        Return DirectCast(a, IComparable).CompareTo(b)
    End Function

    Private Shared Function MakeFilter(ci As Integer, op As String, lit As Object) As Func(Of Object(), Boolean)
        ' Comparing with NULL excludes every row, as SQL Server does under ANSI_NULLS ON. Because
        ' SET is skipped, = NULL never matches here, even where SQL Server with ANSI_NULLS OFF
        ' would match NULL values.
        If lit Is Nothing Then Return Function(r) False ' comparing with NULL
        Dim v As Object
        Select Case ColType(ci)
            Case "bigint"
                If TypeOf lit Is String Then
                    Dim d As Decimal
                    If Not Decimal.TryParse(CStr(lit).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, d) Then
                        Throw New SqlError(245, "Conversion failed when converting the nvarchar value '" & CStr(lit) & "' to data type bigint.")
                    End If
                    lit = d
                End If
                v = lit
            Case "datetime"
                If Not TypeOf lit Is String Then Throw New SqlError(206, "Operand type clash: numeric is incompatible with datetime")
                v = ParseDate(CStr(lit))
            Case Else
                ' An nvarchar column is compared as text here, so for the literal 9 the value '10'
                ' counts as smaller, because "1" sorts before "9". SQL Server converts the column
                ' to the literal's numeric type instead.
                v = Convert.ToString(lit, CultureInfo.InvariantCulture)
        End Select
        Return Function(r)
                   Dim x = r(ci)
                   If x Is Nothing Then Return False
                   Dim c = If(TypeOf x Is Long, CDec(CLng(x)).CompareTo(v), CompareValues(x, v))
                   Select Case op
                       Case "=" : Return c = 0
                       Case "<>", "!=" : Return c <> 0
                       Case "<" : Return c < 0
                       Case ">" : Return c > 0
                       Case "<=" : Return c <= 0
                       Case Else : Return c >= 0
                   End Select
               End Function
    End Function

    Private Sub WriteResult(rows As List(Of Object()), cols As List(Of Integer))
        Dim names = cols.Select(Function(i) Columns(i)).ToList()
        Dim types = cols.Select(Function(i) ColType(i)).ToList()
        t.ColMetadata(names, types)
        For Each r In rows
            t.Row(cols.Select(Function(i) r(i)).ToList(), types)
        Next
        t.Done(&H11, &HC1, rows.Count)
    End Sub

    ' ---- procedures: writes results with DONEINPROC, then RETURNSTATUS; the caller ends it ----
    Private Sub ExecProc(fullName As String, pars As List(Of KeyValuePair(Of String, Object)))
        t.DoneToken = &HFF
        Dim name = fullName.Substring(fullName.LastIndexOf("."c) + 1).Trim("["c, "]"c)
        Dim arg = Function(pn As String, idx As Integer) As String
                      For Each p In pars
                          If p.Key.TrimStart("@"c).Equals(pn, StringComparison.OrdinalIgnoreCase) Then Return Convert.ToString(p.Value, CultureInfo.InvariantCulture)
                      Next
                      If idx < pars.Count AndAlso pars(idx).Key = "" Then Return Convert.ToString(pars(idx).Value, CultureInfo.InvariantCulture)
                      Return Nothing
                  End Function
        Select Case name.ToLowerInvariant()
            Case "queryaudits"
                If Db.Rows Is Nothing Then Throw New SqlError(2812, "Could not find stored procedure '" & fullName & "'.")
                Dim names = {"WinCCExplorer", "Alarms", "TagLogging", "UAcs", "CustomActions", "UArt", "CheckIN", "CheckOUT", "Rollback", "Restore", "bDate", "FromDate", "ToDate"}
                Dim f = names.Select(Function(pn, i) String.Equals(If(arg(pn, i), "").Trim(), "True", StringComparison.OrdinalIgnoreCase) OrElse If(arg(pn, i), "").Trim() = "1").ToArray()
                Dim fromD = DateTime.MinValue, toD = DateTime.MaxValue
                If f(10) Then fromD = ParseDate(If(arg("FromDate", 11), "")) : toD = ParseDate(If(arg("ToDate", 12), ""))
                Dim rows = Db.Rows.Where(Function(r) AuditMatches(r, f, fromD, toD)).
                           OrderByDescending(Function(r) If(r(1) Is Nothing, DateTime.MinValue, CDate(r(1)))).ToList()
                WriteResult(rows, Enumerable.Range(0, Columns.Length).ToList())
            Case "sp_addrolemember"
                ' Only the member is checked, and nothing is recorded. SQL Server also requires
                ' the role to exist and adds the member to it.
                Dim role = arg("rolename", 0), member = arg("membername", 1)
                If role Is Nothing OrElse member Is Nothing Then Throw New SqlError(201, "Procedure or function 'sp_addrolemember' expects parameter '@" & If(role Is Nothing, "rolename", "membername") & "', which was not supplied.")
                SyncLock Db
                    If Not Db.Users.Contains(member) Then Throw New SqlError(15410, "User or role '" & member & "' does not exist in this database.", 11)
                End SyncLock
            Case "sp_executesql"
                Dim sql = arg("stmt", 0)
                If sql Is Nothing Then Throw New SqlError(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
                Dim inner As New Engine(s, t)
                ' Parameters after the first two are bound by name. The parameter definitions in
                ' the second one are never read, so values keep the types they were sent with,
                ' unlike SQL Server, which converts them to the declared types.
                For Each p In pars.Skip(2)
                    inner.vars(p.Key) = p.Value
                Next
                ' The inner batch shares the session, so a USE inside it keeps its database after
                ' the call. SQL Server restores the caller's database when sp_executesql returns.
                inner.RunStatements(sql)
                t.DoneToken = &HFF
            Case Else
                Throw New SqlError(2812, "Could not find stored procedure '" & fullName & "'.")
        End Select
        t.B(&H79) : t.I32(0) ' RETURNSTATUS 0
    End Sub

    Private Shared Function AuditMatches(r As Object(), f As Boolean(), fromD As DateTime, toD As DateTime) As Boolean
        If f(10) AndAlso (r(1) Is Nothing OrElse CDate(r(1)) < fromD OrElse CDate(r(1)) > toD) Then Return False
        Dim eq = Function(i As Integer, v As String) String.Equals(If(CStr(r(i)), "").Trim(), v, StringComparison.OrdinalIgnoreCase)
        Dim app = ColIndex("ApplicationName"), ev = ColIndex("EventType"), at = ColIndex("AuditType")
        Dim ua = eq(app, "User Administrator")
        If eq(at, "CS") Then
            Return (f(0) AndAlso Not (eq(app, "Alarm Logging") OrElse eq(app, "Tag Logging") OrElse ua)) OrElse
                   (f(1) AndAlso eq(app, "Alarm Logging")) OrElse (f(2) AndAlso eq(app, "Tag Logging")) OrElse (f(3) AndAlso ua)
        ElseIf eq(at, "RT") OrElse eq(at, "OA") Then
            Return (f(4) AndAlso Not ua) OrElse (f(5) AndAlso ua)
        ElseIf eq(at, "DC") Then
            Return (f(6) AndAlso eq(ev, "Check In")) OrElse (f(7) AndAlso eq(ev, "Check Out")) OrElse (f(8) AndAlso eq(ev, "Rollback"))
        End If
        Return f(9) AndAlso eq(at, "AU")
    End Function
End Class
