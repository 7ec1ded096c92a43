' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which does not run under Mono.
' It keeps the Access database in a SQLite file: this part builds the OLE DB schema rowsets
' (tables, columns, primary keys, foreign keys, indexes) from sqlite_master and the PRAGMAs,
' with the constraint names read from the stored CREATE TABLE text.
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend Module JetSchema

        Private Function NewTable(ByVal pColumns As String) As DataTable
            Dim lTable As New DataTable()
            For Each lName As String In pColumns.Split(","c)
                lTable.Columns.Add(lName, GetType(Object))
            Next
            Return lTable
        End Function

        Private Function AddRow(ByVal pTable As DataTable, ByVal ParamArray pValues As Object()) As DataRow
            Dim lRow As DataRow = pTable.NewRow()
            For i As Integer = 0 To pValues.Length - 1 Step 2
                lRow(CStr(pValues(i))) = If(pValues(i + 1), DBNull.Value)
            Next
            pTable.Rows.Add(lRow)
            Return lRow
        End Function

        Private Function Objects(ByVal pConnection As DbConnection, ByVal pTablesOnly As Boolean) As DataTable
            Return JetSql.Query(pConnection, "SELECT name, type, sql FROM sqlite_master WHERE type IN ('table'" & If(pTablesOnly, "", ",'view'") & ") AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name")
        End Function

        ''' <summary>The name of the CONSTRAINT clause that starts with pKind, by its columns.</summary>
        Private Function ClauseName(ByVal pCreate As String, ByVal pKind As String, ByVal pColumn As String, ByVal pDefault As String) As String
            For Each lItem As String In JetSql.Items(pCreate)
                Dim lMatch As Match = Regex.Match(lItem, "^CONSTRAINT\s+(\[[^\]]+\]|""[^""]+""|\w+)\s+" & pKind & "\s*\(\s*(\[[^\]]+\]|""[^""]+""|\w+)", RegexOptions.IgnoreCase)
                If lMatch.Success AndAlso (pColumn Is Nothing OrElse String.Equals(JetSql.Unquote(lMatch.Groups(2).Value), pColumn, StringComparison.OrdinalIgnoreCase)) Then
                    Return JetSql.Unquote(lMatch.Groups(1).Value)
                End If
            Next
            Return pDefault
        End Function

        Private Function PkName(ByVal pConnection As DbConnection, ByVal pTable As String) As String
            Dim lSql As DataTable = JetSql.Query(pConnection, "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = ? COLLATE NOCASE", pTable)
            If lSql.Rows.Count = 0 Then Return "PrimaryKey"
            Return ClauseName(CStr(lSql.Rows(0)(0)), "PRIMARY\s+KEY", Nothing, "PrimaryKey")
        End Function

        Public Function Tables(ByVal pConnection As DbConnection) As DataTable
            ' Only TABLE_NAME and TABLE_TYPE are filled in this stub, the type is only TABLE or
            ' VIEW, and SQLite's internal tables are left out. Jet also lists its own system
            ' tables, as SYSTEM TABLE or ACCESS TABLE, and fills DATE_CREATED and DATE_MODIFIED.
            Dim lResult As DataTable = NewTable("TABLE_CATALOG,TABLE_SCHEMA,TABLE_NAME,TABLE_TYPE,TABLE_GUID,DESCRIPTION,TABLE_PROPID,DATE_CREATED,DATE_MODIFIED")
            For Each lObject As DataRow In Objects(pConnection, False).Rows
                AddRow(lResult, "TABLE_NAME", lObject("name"), "TABLE_TYPE", If(CStr(lObject("type")) = "view", "VIEW", "TABLE"))
            Next
            Return lResult
        End Function

        Public Function Columns(ByVal pConnection As DbConnection) As DataTable
            Dim lResult As DataTable = NewTable("TABLE_CATALOG,TABLE_SCHEMA,TABLE_NAME,COLUMN_NAME,COLUMN_GUID,COLUMN_PROPID,ORDINAL_POSITION,COLUMN_HASDEFAULT,COLUMN_DEFAULT,COLUMN_FLAGS,IS_NULLABLE,DATA_TYPE,TYPE_GUID,CHARACTER_MAXIMUM_LENGTH,CHARACTER_OCTET_LENGTH,NUMERIC_PRECISION,NUMERIC_SCALE,DATETIME_PRECISION,CHARACTER_SET_CATALOG,CHARACTER_SET_SCHEMA,CHARACTER_SET_NAME,COLLATION_CATALOG,COLLATION_SCHEMA,COLLATION_NAME,DOMAIN_CATALOG,DOMAIN_SCHEMA,DOMAIN_NAME,DESCRIPTION")
            For Each lObject As DataRow In Objects(pConnection, False).Rows
                For Each lColumn As DataRow In JetSql.Query(pConnection, "SELECT cid, name, type, ""notnull"", dflt_value FROM pragma_table_info(?)", lObject("name")).Rows
                    Dim lType As Match = Regex.Match(CStr(lColumn("type")), "^\s*(\w+)\s*(?:\(\s*(\d+))?")
                    Dim lLength As Object = Nothing
                    Dim lCode As Object = Nothing
                    ' A declared type outside this list, such as a binary one, leaves DATA_TYPE
                    ' null here, while Jet reports a type code for every column. COLUMN_FLAGS,
                    ' which Jet always fills, stays null for every column.
                    Select Case lType.Groups(1).Value.ToUpperInvariant()
                        Case "TEXT", "VARCHAR", "CHAR", "MEMO"
                            lCode = 130 : lLength = If(lType.Groups(2).Success, CLng(lType.Groups(2).Value), 0L)
                        Case "TINYINT", "BYTE" : lCode = 17
                        Case "SMALLINT", "SHORT" : lCode = 2
                        Case "INTEGER", "INT", "LONG", "COUNTER" : lCode = 3
                        Case "REAL", "SINGLE" : lCode = 4
                        Case "FLOAT", "DOUBLE" : lCode = 5
                        Case "MONEY", "CURRENCY" : lCode = 6
                        Case "DATETIME", "DATE" : lCode = 7
                        Case "BIT", "YESNO" : lCode = 11
                        Case "UNIQUEIDENTIFIER", "GUID" : lCode = 72
                        Case "DECIMAL", "NUMERIC" : lCode = 131
                    End Select
                    AddRow(lResult, "TABLE_NAME", lObject("name"), "COLUMN_NAME", lColumn("name"),
                           "ORDINAL_POSITION", CLng(lColumn("cid")) + 1, "COLUMN_HASDEFAULT", Not IsDBNull(lColumn("dflt_value")),
                           "COLUMN_DEFAULT", lColumn("dflt_value"), "IS_NULLABLE", CLng(lColumn("notnull")) = 0, "DATA_TYPE", lCode,
                           "CHARACTER_MAXIMUM_LENGTH", lLength, "CHARACTER_OCTET_LENGTH", If(lLength Is Nothing, Nothing, CObj(CLng(lLength) * 2)))
                Next
            Next
            Return lResult
        End Function

        Public Function PrimaryKeys(ByVal pConnection As DbConnection) As DataTable
            Dim lResult As DataTable = NewTable("TABLE_CATALOG,TABLE_SCHEMA,TABLE_NAME,COLUMN_NAME,COLUMN_GUID,COLUMN_PROPID,ORDINAL,PK_NAME")
            For Each lObject As DataRow In Objects(pConnection, True).Rows
                For Each lColumn As DataRow In JetSql.Query(pConnection, "SELECT name, pk FROM pragma_table_info(?) WHERE pk > 0 ORDER BY pk", lObject("name")).Rows
                    AddRow(lResult, "TABLE_NAME", lObject("name"), "COLUMN_NAME", lColumn("name"), "ORDINAL", CLng(lColumn("pk")),
                           "PK_NAME", ClauseName(CStr(lObject("sql")), "PRIMARY\s+KEY", Nothing, "PrimaryKey"))
                Next
            Next
            Return lResult
        End Function

        Public Function ForeignKeys(ByVal pConnection As DbConnection) As DataTable
            Dim lResult As DataTable = NewTable("PK_TABLE_CATALOG,PK_TABLE_SCHEMA,PK_TABLE_NAME,PK_COLUMN_NAME,PK_COLUMN_GUID,PK_COLUMN_PROPID,FK_TABLE_CATALOG,FK_TABLE_SCHEMA,FK_TABLE_NAME,FK_COLUMN_NAME,FK_COLUMN_GUID,FK_COLUMN_PROPID,ORDINAL,UPDATE_RULE,DELETE_RULE,PK_NAME,FK_NAME,DEFERRABILITY")
            For Each lObject As DataRow In Objects(pConnection, True).Rows
                Dim lFkName As String = Nothing
                For Each lKey As DataRow In JetSql.Query(pConnection, "SELECT id, seq, ""table"", ""from"", ""to"", on_update, on_delete FROM pragma_foreign_key_list(?) ORDER BY id, seq", lObject("name")).Rows
                    ' A foreign key declared without a CONSTRAINT name gets an empty FK_NAME in
                    ' this stub, whereas every Jet relationship has a name.
                    If CLng(lKey("seq")) = 0 Then lFkName = ClauseName(CStr(lObject("sql")), "FOREIGN\s+KEY", CStr(lKey("from")), "")
                    Dim lTo As Object = lKey("to")
                    If IsDBNull(lTo) Then lTo = JetSql.Query(pConnection, "SELECT name FROM pragma_table_info(?) WHERE pk = ?", lKey("table"), CLng(lKey("seq")) + 1).Rows(0)(0)
                    AddRow(lResult, "PK_TABLE_NAME", lKey("table"), "PK_COLUMN_NAME", lTo, "FK_TABLE_NAME", lObject("name"), "FK_COLUMN_NAME", lKey("from"),
                           "ORDINAL", CLng(lKey("seq")) + 1, "UPDATE_RULE", lKey("on_update"), "DELETE_RULE", lKey("on_delete"),
                           "PK_NAME", PkName(pConnection, CStr(lKey("table"))), "FK_NAME", lFkName)
                Next
            Next
            Return lResult
        End Function

        ''' <summary>
        ''' As Jet shows them: the primary key as an index named after the key, each foreign key
        ''' as an index named after it, and the indexes made with CREATE INDEX.
        ''' </summary>
        Public Function Indexes(ByVal pConnection As DbConnection) As DataTable
            Dim lResult As DataTable = NewTable("TABLE_CATALOG,TABLE_SCHEMA,TABLE_NAME,INDEX_CATALOG,INDEX_SCHEMA,INDEX_NAME,PRIMARY_KEY,UNIQUE,CLUSTERED,TYPE,FILL_FACTOR,INITIAL_SIZE,NULLS,SORT_BOOKMARKS,AUTO_UPDATE,NULL_COLLATION,ORDINAL_POSITION,COLUMN_NAME,COLUMN_GUID,COLUMN_PROPID,COLLATION,CARDINALITY,PAGES,FILTER_CONDITION,INTEGRATED")
            For Each lKey As DataRow In PrimaryKeys(pConnection).Rows
                IndexRow(lResult, lKey("TABLE_NAME"), lKey("PK_NAME"), True, True, lKey("ORDINAL"), lKey("COLUMN_NAME"))
            Next
            For Each lKey As DataRow In ForeignKeys(pConnection).Rows
                IndexRow(lResult, lKey("FK_TABLE_NAME"), lKey("FK_NAME"), False, False, lKey("ORDINAL"), lKey("FK_COLUMN_NAME"))
            Next
            For Each lObject As DataRow In Objects(pConnection, True).Rows
                ' Apart from keys, only indexes made with CREATE INDEX are listed here, so a
                ' UNIQUE constraint in the table text yields no index row. Jet lists each unique
                ' constraint as an index.
                For Each lIndex As DataRow In JetSql.Query(pConnection, "SELECT name, ""unique"" FROM pragma_index_list(?) WHERE origin = 'c'", lObject("name")).Rows
                    For Each lColumn As DataRow In JetSql.Query(pConnection, "SELECT seqno, name FROM pragma_index_info(?)", lIndex("name")).Rows
                        IndexRow(lResult, lObject("name"), lIndex("name"), False, CLng(lIndex("unique")) = 1, CLng(lColumn("seqno")) + 1, lColumn("name"))
                    Next
                Next
            Next
            Return lResult
        End Function

        Private Sub IndexRow(ByVal pResult As DataTable, ByVal pTable As Object, ByVal pName As Object, ByVal pPrimary As Boolean, ByVal pUnique As Boolean, ByVal pOrdinal As Object, ByVal pColumn As Object)
            AddRow(pResult, "TABLE_NAME", pTable, "INDEX_NAME", pName, "PRIMARY_KEY", pPrimary, "UNIQUE", pUnique, "CLUSTERED", False,
                   "AUTO_UPDATE", True, "ORDINAL_POSITION", CLng(pOrdinal), "COLUMN_NAME", pColumn)
        End Sub

    End Module

End Namespace
