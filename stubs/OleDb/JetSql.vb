' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which does not run under Mono.
' It keeps the Access database in a SQLite file: this part translates the Jet SQL that SQLite
' lacks (date literals, & concatenation, / division, ALTER COLUMN, ADD/DROP CONSTRAINT, DROP
' INDEX ... ON) and rebuilds a table the way SQLite documents it for the changes its ALTER TABLE
' cannot make.
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        Private Const Name As String = "(\[[^\]]+\]|""[^""]+""|\w+)"
        Private ReadOnly AlterColumn As New Regex("^\s*ALTER\s+TABLE\s+" & Name & "\s+ALTER\s+COLUMN\s+" & Name & "\s+(.+?)[\s;]*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly AddConstraint As New Regex("^\s*ALTER\s+TABLE\s+" & Name & "\s+ADD\s+(CONSTRAINT\s.+?)[\s;]*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly DropConstraint As New Regex("^\s*ALTER\s+TABLE\s+" & Name & "\s+DROP\s+CONSTRAINT\s+" & Name & "[\s;]*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly DropIndexOn As New Regex("^\s*DROP\s+INDEX\s+" & Name & "\s+ON\s+" & Name & "[\s;]*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly DateFormats As String() = {"MM/dd/yyyy", "MM/dd/yyyy HH:mm:ss", "M/d/yyyy", "M/d/yyyy H:mm:ss"}

        ''' <summary>
        ''' Date literals #MM/dd/yyyy[ HH:mm:ss]# outside quoted text become 'yyyy-MM-dd HH:mm:ss',
        ''' the concatenation &amp; becomes ||, / divides in floating point as Jet's does (a*1.0/b),
        ''' and DROP INDEX i ON t becomes DROP INDEX i.
        ''' </summary>
        Public Function Translate(ByVal pSql As String) As String
            Dim lOut As New StringBuilder()
            Dim i As Integer = 0
            While i < pSql.Length
                Dim c As Char = pSql(i)
                Dim lClose As Integer = -1
                If c = "'"c OrElse c = """"c Then
                    lClose = pSql.IndexOf(c, i + 1)
                ElseIf c = "["c Then
                    lClose = pSql.IndexOf("]"c, i + 1)
                ElseIf c = "#"c Then
                    lClose = pSql.IndexOf("#"c, i + 1)
                    Dim lDate As Date
                    ' Only these four month-first forms become dates. Any other text between #
                    ' signs, such as a year-first date that Jet also accepts, is passed to SQLite
                    ' unchanged.
                    If lClose > i AndAlso Date.TryParseExact(pSql.Substring(i + 1, lClose - i - 1).Trim(), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, lDate) Then
                        lOut.Append("'").Append(lDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)).Append("'")
                        i = lClose + 1
                        Continue While
                    End If
                    lClose = -1
                End If
                If c = "&"c Then
                    ' SQLite's || gives NULL when either side is NULL, unlike Jet's &, which
                    ' treats a NULL side as an empty string.
                    lOut.Append("||")
                    i += 1
                ElseIf c = "/"c Then
                    ' Only / is rewritten. Jet's integer division operator \ passes through
                    ' unchanged, and SQLite has no such operator.
                    lOut.Append("*1.0/")
                    i += 1
                ElseIf lClose < 0 Then
                    lOut.Append(c)
                    i += 1
                Else
                    lOut.Append(pSql, i, lClose - i + 1)
                    i = lClose + 1
                End If
            End While
            Dim lSql As String = lOut.ToString()
            Dim lMatch As Match = DropIndexOn.Match(lSql)
            If lMatch.Success Then Return "DROP INDEX " & lMatch.Groups(1).Value
            Return lSql
        End Function

        ''' <summary>
        ''' Runs the ALTER TABLE forms SQLite does not have by rebuilding the table. False when the
        ''' statement is none of them.
        ''' </summary>
        Public Function RunAlter(ByVal pConnection As DbConnection, ByVal pSql As String) As Boolean
            Dim lMatch As Match = AlterColumn.Match(pSql)
            If lMatch.Success Then
                Dim lColumn As String = Unquote(lMatch.Groups(2).Value)
                Rebuild(pConnection, Unquote(lMatch.Groups(1).Value),
                        Sub(pItems)
                            Dim lIndex As Integer = pItems.FindIndex(Function(pItem) Not IsConstraint(pItem) AndAlso String.Equals(FirstName(pItem), lColumn, StringComparison.OrdinalIgnoreCase))
                            If lIndex < 0 Then Throw New InvalidOperationException("No column " & lColumn)
                            pItems(lIndex) = "[" & lColumn & "] " & lMatch.Groups(3).Value
                        End Sub)
                Return True
            End If
            lMatch = AddConstraint.Match(pSql)
            If lMatch.Success Then
                Rebuild(pConnection, Unquote(lMatch.Groups(1).Value), Sub(pItems) pItems.Add(lMatch.Groups(2).Value))
                Return True
            End If
            lMatch = DropConstraint.Match(pSql)
            If lMatch.Success Then
                Dim lName As String = Unquote(lMatch.Groups(2).Value)
                Rebuild(pConnection, Unquote(lMatch.Groups(1).Value),
                        Sub(pItems)
                            If pItems.RemoveAll(Function(pItem) String.Equals(ConstraintName(pItem), lName, StringComparison.OrdinalIgnoreCase)) = 0 Then Throw New InvalidOperationException("No constraint " & lName)
                        End Sub)
                Return True
            End If
            Return False
        End Function

        ''' <summary>SQLite's documented rebuild: new table, copy, drop, rename, indexes, key check.</summary>
        Private Sub Rebuild(ByVal pConnection As DbConnection, ByVal pTable As String, ByVal pEdit As Action(Of List(Of String)))
            Dim lMaster As DataTable = Query(pConnection, "SELECT name, sql FROM sqlite_master WHERE type = 'table' AND name = ? COLLATE NOCASE", pTable)
            If lMaster.Rows.Count = 0 Then Throw New InvalidOperationException("No table " & pTable)
            Dim lTable As String = CStr(lMaster.Rows(0)("name"))
            Dim lItems As List(Of String) = Items(CStr(lMaster.Rows(0)("sql")))
            pEdit(lItems)
            Dim lOld As New List(Of String)
            For Each lRow As DataRow In Query(pConnection, "SELECT name FROM pragma_table_info(?)", lTable).Rows
                lOld.Add(CStr(lRow("name")))
            Next
            Dim lCopied As New List(Of String)
            For Each lItem As String In lItems
                If Not IsConstraint(lItem) Then
                    Dim lColumn As String = FirstName(lItem)
                    If lOld.Exists(Function(pName) String.Equals(pName, lColumn, StringComparison.OrdinalIgnoreCase)) Then lCopied.Add("[" & lColumn & "]")
                End If
            Next
            Dim lIndexes As DataTable = Query(pConnection, "SELECT sql FROM sqlite_master WHERE type = 'index' AND tbl_name = ? AND sql IS NOT NULL", lTable)
            Dim lNew As String = "[" & lTable & "_rebuild]"
            Run(pConnection, "PRAGMA foreign_keys=OFF")
            Try
                Run(pConnection, "BEGIN")
                Try
                    Run(pConnection, "CREATE TABLE " & lNew & " (" & String.Join(", ", lItems) & ")")
                    Dim lColumns As String = String.Join(", ", lCopied)
                    Run(pConnection, "INSERT INTO " & lNew & " (" & lColumns & ") SELECT " & lColumns & " FROM [" & lTable & "]")
                    Run(pConnection, "DROP TABLE [" & lTable & "]")
                    Run(pConnection, "ALTER TABLE " & lNew & " RENAME TO [" & lTable & "]")
                    For Each lRow As DataRow In lIndexes.Rows
                        Run(pConnection, CStr(lRow("sql")))
                    Next
                    If Query(pConnection, "PRAGMA foreign_key_check").Rows.Count > 0 Then
                        Throw New InvalidOperationException("The change to " & lTable & " breaks a relationship with existing rows.")
                    End If
                    Run(pConnection, "COMMIT")
                Catch
                    Run(pConnection, "ROLLBACK")
                    Throw
                End Try
            Finally
                Run(pConnection, "PRAGMA foreign_keys=ON")
            End Try
        End Sub

        ''' <summary>The column definitions and table constraints of a CREATE TABLE text.</summary>
        Public Function Items(ByVal pCreate As String) As List(Of String)
            Dim lItems As New List(Of String)
            Dim lStart As Integer = pCreate.IndexOf("("c) + 1
            Dim lDepth As Integer = 0, lFrom As Integer = lStart, i As Integer = lStart
            While i < pCreate.Length
                Select Case pCreate(i)
                    Case "["c : i = pCreate.IndexOf("]"c, i)
                    Case "'"c, """"c : i = pCreate.IndexOf(pCreate(i), i + 1)
                    Case "("c : lDepth += 1
                    Case ")"c
                        If lDepth = 0 Then Exit While
                        lDepth -= 1
                    Case ","c
                        If lDepth = 0 Then lItems.Add(pCreate.Substring(lFrom, i - lFrom).Trim()) : lFrom = i + 1
                End Select
                i += 1
            End While
            lItems.Add(pCreate.Substring(lFrom, i - lFrom).Trim())
            Return lItems
        End Function

        Public Function IsConstraint(ByVal pItem As String) As Boolean
            Return Regex.IsMatch(pItem, "^(CONSTRAINT|PRIMARY\s+KEY|FOREIGN\s+KEY|UNIQUE|CHECK)\b", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>The name in "CONSTRAINT name ...", or Nothing.</summary>
        Public Function ConstraintName(ByVal pItem As String) As String
            Dim lMatch As Match = Regex.Match(pItem, "^CONSTRAINT\s+" & Name, RegexOptions.IgnoreCase)
            Return If(lMatch.Success, Unquote(lMatch.Groups(1).Value), Nothing)
        End Function

        Public Function FirstName(ByVal pItem As String) As String
            Return Unquote(Regex.Match(pItem, "^" & Name).Value)
        End Function

        Public Function Unquote(ByVal pName As String) As String
            Return pName.Trim("["c, "]"c, """"c)
        End Function

        Public Sub Run(ByVal pConnection As DbConnection, ByVal pSql As String)
            Using lCmd As DbCommand = pConnection.CreateCommand()
                lCmd.CommandText = pSql
                lCmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Function Query(ByVal pConnection As DbConnection, ByVal pSql As String, ByVal ParamArray pValues As Object()) As DataTable
            Using lCmd As DbCommand = pConnection.CreateCommand()
                lCmd.CommandText = pSql
                For Each lValue As Object In pValues
                    Dim lParam As DbParameter = lCmd.CreateParameter()
                    lParam.Value = lValue
                    lCmd.Parameters.Add(lParam)
                Next
                Dim lTable As New DataTable()
                Using lReader As DbDataReader = lCmd.ExecuteReader()
                    For i As Integer = 0 To lReader.FieldCount - 1
                        lTable.Columns.Add(lReader.GetName(i), GetType(Object))
                    Next
                    While lReader.Read()
                        Dim lValues(lReader.FieldCount - 1) As Object
                        lReader.GetValues(lValues)
                        lTable.Rows.Add(lValues)
                    End While
                End Using
                Return lTable
            End Using
        End Function

    End Module

End Namespace
