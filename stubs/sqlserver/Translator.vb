' Stands in for Microsoft SQL Server (a TDS listener over SQLite) for 003's tests and runs:
' rewrites the T-SQL that 003's statements and schema use into SQLite, rule by rule.
Imports System.Text.RegularExpressions

Public Module Translator

    ' Style numbers of CONVERT(CHAR(n), GetDate(), style) as strftime formats.
    Private ReadOnly Styles As New Dictionary(Of String, String) From {
        {"112", "%Y%m%d"}, {"108", "%H:%M:%S"}}

    ' Pattern and replacement, in order, on a statement whose string literals are masked as ^A n ^A.
    Private ReadOnly Rules As String(,) = {
        {"\[([^\]]*)\]", """$1"""},
        {"\bTOP\s+100\s+PERCENT\b", ""},
        {"^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+(.*?)\s*$", "$1$3 LIMIT $2"},
        {"(?<=\bORDER\s+BY\s+(?:[\w.""]+(?:\s+(?:ASC|DESC))?\s*,\s*)*)([\w.""]+)(?=(?:\s+(?:ASC|DESC))?\s*(?:,|\)|$|\s+LIMIT\b))", "$1 COLLATE NOCASE"},
        {"\bGETDATE\s*\(\s*\)", "datetime('now','localtime')"},
        {"\(\s*MAX\s*\)", ""},
        {"\bINT(?:EGER)?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(?:\s+NOT\s+NULL)?(?:\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT"},
        {"(\x01\d+\x01)\s*\+", "$1 ||"},
        {"\+\s*(\x01\d+\x01)", "|| $1"}}

    ' In CREATE TABLE only: text columns compare as SQL Server's default collation does, and
    ' DATETIME columns as datetimes.
    Private ReadOnly TypedColumn As New Regex("(?:^|[(,])\s*""?\w+""?\s+(N?(?:VAR)?CHAR|N?TEXT|(?:SMALL)?DATETIME)\b(\s*\(\s*\d+\s*\))?", RegexOptions.IgnoreCase)
    ' In CREATE TABLE only: number, bit and date columns refuse a value that SQL Server could not
    ' convert to their type (TdsSession's converts function).
    Private ReadOnly CheckedColumn As New Regex("(?:^|[(,])\s*""?(\w+)""?\s+((?:SMALL|TINY|BIG)?INT|INTEGER|REAL|FLOAT|BIT|(?:SMALL)?DATETIME)\b(?!\s+PRIMARY\b)", RegexOptions.IgnoreCase)

    ' A SET option statement: group 1 the option, group 2 the rest (ON, OFF, ...).
    Public ReadOnly SetOption As New Regex("^SET\s+(\w+)\s*(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    ' A string literal, or a comment (dropped).
    Private ReadOnly Literal As New Regex("--[^\n]*|(?:(?<!\w)N)?'(?:[^']|'')*'")
    Private ReadOnly ConvertGetDate As New Regex("\bCONVERT\s*\(\s*N?(?:VAR)?CHAR\s*\(\s*\d+\s*\)\s*,\s*GETDATE\s*\(\s*\)\s*,\s*(\d+)\s*\)", RegexOptions.IgnoreCase)

    ' Splits a batch into SQLite statements: at ";" and before a SET option glued to the end of
    ' a statement.
    Public Function Statements(ByVal batch As String) As List(Of String)
        Dim literals As New List(Of String)
        Dim masked As String = Literal.Replace(batch, Function(m)
                                                          If m.Value.StartsWith("--") Then Return ""
                                                          literals.Add(m.Value.TrimStart("N"c, "n"c))
                                                          Return ChrW(1) & (literals.Count - 1) & ChrW(1)
                                                      End Function)
        Dim result As New List(Of String)
        For Each part As String In Regex.Split(masked, ";|(?=\bSET\s+\w+\s+(?:ON|OFF)\b)", RegexOptions.IgnoreCase)
            If part.Trim() = "" Then Continue For
            part = ConvertGetDate.Replace(part, Function(m) "strftime('" & Styles(m.Groups(1).Value) & "','now','localtime')")
            For i As Integer = 0 To Rules.GetLength(0) - 1
                part = Regex.Replace(part, Rules(i, 0), Rules(i, 1), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Next
            If Regex.IsMatch(part, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then
                part = TypedColumn.Replace(part, Function(m) m.Value & If(m.Groups(1).Value.ToUpper().EndsWith("DATETIME"), " COLLATE SQLDATETIME", " COLLATE NOCASE"))
                part = CheckedColumn.Replace(part, Function(m) m.Value & " CHECK (converts(""" & m.Groups(1).Value & """, '" & m.Groups(2).Value.ToUpper() & "'))")
            End If
            result.Add(Regex.Replace(part, "\x01(\d+)\x01", Function(m) literals(CInt(m.Groups(1).Value))).Trim())
        Next
        Return result
    End Function

End Module
