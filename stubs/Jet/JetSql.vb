' Part of the Jet database stand-in (see OleDb.vb): reads the Jet SQL the code sends and rewrites
' only what SQLite does not accept, so that it means what Jet meant.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        ' Dates are kept as sortable text, so SQLite compares them as Jet compares dates.
        Private Const StoredDate As String = "yyyy-MM-dd HH:mm:ss"
        Private ReadOnly DateText As New Regex("^\d{1,2}/\d{1,2}/\d{4}( \d{1,2}:\d{2}(:\d{2})?( ?[AP]M)?)?$", RegexOptions.IgnoreCase)

        Function ParseDate(ByVal text As String) As DateTime
            Dim value As DateTime
            If DateTime.TryParseExact(text, StoredDate, CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then Return value
            If DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, value) Then Return value
            Return DateTime.Parse(text, CultureInfo.InvariantCulture)
        End Function

        Function ToSqliteValue(ByVal value As Object) As Object
            If TypeOf value Is DateTime Then Return DirectCast(value, DateTime).ToString(StoredDate, CultureInfo.InvariantCulture)
            Return If(value, DBNull.Value)
        End Function

        ''' <summary>Jet reads a #...# literal month first, whatever the region, and a quoted date by the region.</summary>
        Private Function DateLiteral(ByVal text As String, Optional ByVal hashed As Boolean = False) As String
            Return "'" & If(hashed, DateTime.Parse(text, CultureInfo.InvariantCulture), ParseDate(text)).ToString(StoredDate, CultureInfo.InvariantCulture) & "'"
        End Function

        Function ToSqlite(ByVal sql As String) As String
            Dim s As String = sql.Trim().TrimEnd(";"c)
            ' #12/31/2006# date literals, and dates written as quoted short-date strings.
            s = Regex.Replace(s, "#([^#]+)#", Function(m) DateLiteral(m.Groups(1).Value, True))
            s = Regex.Replace(s, "'([^']*)'", Function(m) If(DateText.IsMatch(m.Groups(1).Value), DateLiteral(m.Groups(1).Value), m.Value))
            ' SELECT TOP n ... becomes ... LIMIT n.
            Dim top As Match = Regex.Match(s, "^(\s*SELECT\s+(DISTINCT\s+)?)TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If top.Success Then s = top.Groups(1).Value & s.Substring(top.Length) & " LIMIT " & top.Groups(3).Value
            ' DELETE FROM(Table): SQLite takes no parentheses there.
            s = Regex.Replace(s, "^DELETE\s+FROM\s*\(\s*(\w+)\s*\)", "DELETE FROM $1 ", RegexOptions.IgnoreCase)
            If Regex.IsMatch(s, "^(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase) Then s = ToSqliteDdl(s)
            If Regex.IsMatch(s, "^UPDATE\s+.*\bJOIN\b.*\bSET\b", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then s = ToSqliteJoinedUpdate(s)
            Return s
        End Function

        ''' <summary>
        ''' Jet's column types: COUNTER and "Int Identity" number rows by themselves, TEXT(n) and NUMBER(n)
        ''' are Jet's own, and Jet compares text without regard to case. ALTER TABLE
        ''' ... ADD takes no COLUMN keyword in Jet.
        ''' </summary>
        Private Function ToSqliteDdl(ByVal ddl As String) As String
            Dim s As String = ddl
            Dim identity As Match = Regex.Match(s, "(\[?\w+\]?)\s+(Int\s+Identity|COUNTER)(\s+Not\s+Null)?", RegexOptions.IgnoreCase)
            If identity.Success Then
                s = s.Substring(0, identity.Index) & identity.Groups(1).Value & " INTEGER PRIMARY KEY AUTOINCREMENT" & s.Substring(identity.Index + identity.Length)
                s = Regex.Replace(s, ",\s*Primary\s+Key\s*\(\s*" & Regex.Escape(identity.Groups(1).Value.Trim("["c, "]"c)) & "\s*\)", "", RegexOptions.IgnoreCase)
            End If
            s = Regex.Replace(s, "\bNUMBER\s*\(\s*\d+\s*\)", "INTEGER", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\b((Var)?Char|TEXT)(\s*\(\s*\d+\s*\))?", "$1$3 COLLATE NOCASE", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "^(ALTER\s+TABLE\s+\S+\s+ADD)\s+(?!COLUMN\b)", "$1 COLUMN ", RegexOptions.IgnoreCase)
            Return s
        End Function

        ''' <summary>
        ''' Jet's UPDATE over joined tables ("UPDATE a INNER JOIN b ON ... SET a.x = v WHERE ...")
        ''' becomes an UPDATE of the table the SET names, on the rows the same join and WHERE select.
        ''' </summary>
        Private Function ToSqliteJoinedUpdate(ByVal update As String) As String
            Dim m As Match = Regex.Match(update, "^UPDATE\s+(?<join>.+?)\s+SET\s+(?<table>\w+)\.(?<sets>.+?)(\s+WHERE\s+(?<where>.+))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return update
            Dim table As String = m.Groups("table").Value
            Dim sets As String = Regex.Replace(m.Groups("sets").Value, "\b" & Regex.Escape(table) & "\.", "", RegexOptions.IgnoreCase)
            Dim where As String = If(m.Groups("where").Success, " WHERE " & m.Groups("where").Value, "")
            Return "UPDATE " & table & " SET " & sets & " WHERE rowid IN (SELECT " & table & ".rowid FROM " & m.Groups("join").Value & where & ")"
        End Function

    End Module

End Namespace
