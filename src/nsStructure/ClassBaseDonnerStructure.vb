' Reads the structure of a database through whichever of three ADO.NET connections matches
' TypeBase: tables, indexes, primary keys, foreign keys and columns. Each listing comes back as a
' VB Collection holding either plain strings or filled structures. Connexion must run first,
' because it stores TypeBase and opens the matching connection, and every listing method, as well
' as Close and Dispose, branches on that stored value. Schema rows come only from the OleDb
' connection's GetOleDbSchemaTable, so for any other TypeBase the listings return an empty
' collection. For columns, Liste_Champs also queries the SQL Server system tables over the same
' OleDb connection, and the type name and length found there replace the label from
' ACCESS_DataTypeTODataLibelle.
Option Strict Off
Option Explicit On 

Imports system.Data
Imports System.Data.Odbc
Imports System.Data.OleDb


Namespace nsStructure
''' <summary>
''' Each instance serves one database at a time. Calling Connexion again with another provider
''' replaces TypeBase, and the connection opened before stays open unless Close was called first,
''' because Close then acts on the new provider's connection.
''' </summary>
Public Class ClassBaseDonnerStructure
    ''' <summary>
    ''' Set only by Connexion; changing it by hand afterwards makes Close, Dispose and the listings
    ''' act on a different connection object than the one that was opened.
    ''' </summary>
    Public TypeBase As Enum_TypeProviderConnexion

    ''' <summary>
    ''' All three connection objects are created with the instance, but only the one selected by
    ''' TypeBase is ever given a connection string and opened.
    ''' </summary>
    Public BaseDonne_Oledb As New System.Data.OleDb.OleDbConnection
    Public BaseDonne_Sql As New System.Data.SqlClient.SqlConnection()
    Public BaseDonne_ODBC As New System.Data.Odbc.OdbcConnection


    ''' <summary>
    ''' Closes only the connection that TypeBase selects; the MySql case has no statement, so with
    ''' that type nothing is closed.
    ''' </summary>
    Public Function Close()
        Select Case TypeBase
            Case Enum_TypeProviderConnexion.Odbc
                Me.BaseDonne_ODBC.Close()
            Case Enum_TypeProviderConnexion.Oledb
                Me.BaseDonne_Oledb.Close()
            Case Enum_TypeProviderConnexion.Sql
                Me.BaseDonne_Sql.Close()
            Case Enum_TypeProviderConnexion.MySql
        End Select
    End Function
    ''' <summary>
    ''' Disposes only the connection TypeBase selects and leaves the other two objects untouched;
    ''' ADO.NET's Dispose also closes that connection if it is still open.
    ''' </summary>
    Public Function Dispose()
        Select Case TypeBase
            Case Enum_TypeProviderConnexion.Odbc
                Me.BaseDonne_ODBC.Dispose()
            Case Enum_TypeProviderConnexion.Oledb
                Me.BaseDonne_Oledb.Dispose()
            Case Enum_TypeProviderConnexion.Sql
                Me.BaseDonne_Sql.Dispose()
            Case Enum_TypeProviderConnexion.MySql
        End Select
    End Function


    ''' <summary>
    ''' Stores pTypeBase before opening, so even when Open throws, the instance already reports the
    ''' new type. With no second argument the OleDb connection is used. For MySql the type is stored
    ''' but no connection string is set and nothing is opened. Reconnecting with the same provider
    ''' while its connection is open makes the ConnectionString assignment throw.
    ''' </summary>
    Public Function Connexion(ByVal pConnexionString As String, Optional ByVal pTypeBase As Enum_TypeProviderConnexion = Enum_TypeProviderConnexion.Oledb)
        Me.TypeBase = pTypeBase
        Select Case Me.TypeBase
            Case Enum_TypeProviderConnexion.Odbc
                Me.BaseDonne_ODBC.ConnectionString = pConnexionString
                Me.BaseDonne_ODBC.Open()
            Case Enum_TypeProviderConnexion.Oledb
                Me.BaseDonne_Oledb.ConnectionString = pConnexionString
                Me.BaseDonne_Oledb.Open()

            Case Enum_TypeProviderConnexion.Sql
                Me.BaseDonne_Sql.ConnectionString = pConnexionString
                Me.BaseDonne_Sql.Open()

            Case Enum_TypeProviderConnexion.MySql

        End Select
    End Function
    ''' <summary>
    ''' Names-only form, identical to calling Liste_Table(False).
    ''' </summary>
    Public Function Liste_Table() As Collection
        Return Liste_Table(False)
    End Function
    ''' <summary>
    ''' With pReturnCollectionType False each entry is the table name as a String; with True each
    ''' entry is a Struct_Table. Only the OleDb branch adds anything.
    ''' </summary>
    Public Function Liste_Table(ByVal pReturnCollectionType As Boolean) As Collection
        Dim oCollection As New Collection()
        ' Both restriction slots are Nothing, so no catalog or schema filter applies and every
        ' entry the provider reports in its Tables schema is listed, whatever its table type.
        Dim aRestrictionArray() As Object = {Nothing, Nothing}

        Select Case Me.TypeBase
            Case Enum_TypeProviderConnexion.Odbc


            Case Enum_TypeProviderConnexion.Oledb
                ' GetOleDbSchemaTable needs BaseDonne_Oledb to be open, so Connexion with the
                ' OleDb type must have succeeded before this call.
                Dim aDataTable As DataTable = Me.BaseDonne_Oledb.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, aRestrictionArray)
                For Each aDataRow As DataRow In aDataTable.Rows
                    ' Schema columns are read by position: 2 gives the name, and in the structure
                    ' branch 3, 7 and 8 give the table type, creation date and modification date.
                    Dim aTableName As String = CStr(aDataRow(2))
                    If pReturnCollectionType = True Then
                        Dim aStructTable As Struct_Table
                        aStructTable.TABLE_NAME = aTableName
                        ' A missing type becomes "TABLE" and missing dates become empty strings,
                        ' so every Struct_Table field is assigned on each pass and no value is
                        ' left over from the previous row.
                        If IsDBNull(aDataRow(3)) = True Then
                            aStructTable.TABLE_TYPE = "TABLE"
                        Else
                            aStructTable.TABLE_TYPE = CStr(aDataRow(3))
                        End If
                        If IsDBNull(aDataRow(7)) = True Then
                            aStructTable.DATE_CREATED = ""
                        Else
                            aStructTable.DATE_CREATED = CStr(aDataRow(7))
                        End If
                        If IsDBNull(aDataRow(8)) = True Then
                            aStructTable.DATE_MODIFIED = ""
                        Else
                            aStructTable.DATE_MODIFIED = CStr(aDataRow(8))
                        End If
                        oCollection.Add(aStructTable)
                    Else
                        oCollection.Add(aTableName)
                    End If
                Next
            Case Enum_TypeProviderConnexion.Sql

            Case Enum_TypeProviderConnexion.MySql

        End Select

        Return oCollection
    End Function
    ''' <summary>
    ''' Returns one Struct_Index per row of the OleDb Indexes schema, with no catalog or schema
    ''' filter; other provider types return an empty collection.
    ''' </summary>
    Public Function Liste_Index() As Collection
        Dim oCollection As New Collection()
        Dim aRestrictionArray() As Object = {Nothing, Nothing}

        Select Case Me.TypeBase
            Case Enum_TypeProviderConnexion.Oledb


                Dim aDataTable As DataTable = Me.BaseDonne_Oledb.GetOleDbSchemaTable(OleDbSchemaGuid.Indexes, aRestrictionArray)

                For Each aDataRow As DataRow In aDataTable.Rows


                    Dim aStruct_Index As Struct_Index

                    ' Each field is read by column name inside its own Try. A DBNull value makes
                    ' CStr or CBool throw, and so does a column name the provider does not return;
                    ' in either case the field falls back to False, an empty string or 0, and the
                    ' listing goes on.
                    Try
                        aStruct_Index.AUTO_UPDATE = CBool(aDataRow.Item("AUTO_UPDATE"))
                    Catch ex As Exception
                        aStruct_Index.AUTO_UPDATE = False
                    End Try
                    Try
                        aStruct_Index.CARDINALITY = CStr(aDataRow.Item("CARDINALITY"))
                    Catch ex As Exception
                        aStruct_Index.CARDINALITY = ""
                    End Try
                    Try
                        aStruct_Index.CLUSTERED = CBool(aDataRow.Item("CLUSTERED"))
                    Catch ex As Exception
                        aStruct_Index.CLUSTERED = False
                    End Try
                    Try
                        aStruct_Index.COLLATION = CStr(aDataRow.Item("COLLATION"))
                    Catch ex As Exception
                        aStruct_Index.COLLATION = ""
                    End Try
                    Try
                        aStruct_Index.COLUMN_GUID = CStr(aDataRow.Item("COLUMN_GUID"))
                    Catch ex As Exception
                        aStruct_Index.COLUMN_GUID = ""
                    End Try
                    Try
                        aStruct_Index.COLUMN_NAME = CStr(aDataRow.Item("COLUMN_NAME"))
                    Catch ex As Exception
                        aStruct_Index.COLUMN_NAME = ""
                    End Try
                    Try
                        aStruct_Index.COLUMN_PROPID = CStr(aDataRow.Item("COLUMN_PROPID"))
                    Catch ex As Exception
                        aStruct_Index.COLUMN_PROPID = ""
                    End Try
                    Try
                        aStruct_Index.FILL_FACTOR = CStr(aDataRow.Item("FILL_FACTOR"))
                    Catch ex As Exception
                        aStruct_Index.FILL_FACTOR = ""
                    End Try
                    Try
                        aStruct_Index.FILTER_CONDITION = CStr(aDataRow.Item("FILTER_CONDITION"))
                    Catch ex As Exception
                        aStruct_Index.FILTER_CONDITION = ""
                    End Try
                    Try
                        aStruct_Index.INDEX_CATALOG = CStr(aDataRow.Item("INDEX_CATALOG"))
                    Catch ex As Exception
                        aStruct_Index.INDEX_CATALOG = ""
                    End Try
                    Try
                        aStruct_Index.INDEX_NAME = CStr(aDataRow.Item("INDEX_NAME"))
                    Catch ex As Exception
                        aStruct_Index.INDEX_NAME = ""
                    End Try
                    Try
                        aStruct_Index.INDEX_SCHEMA = CStr(aDataRow.Item("INDEX_SCHEMA"))
                    Catch ex As Exception
                        aStruct_Index.INDEX_SCHEMA = ""
                    End Try
                    Try
                        aStruct_Index.INITIAL_SIZE = CStr(aDataRow.Item("INITIAL_SIZE"))
                    Catch ex As Exception
                        aStruct_Index.INITIAL_SIZE = ""
                    End Try
                    Try
                        aStruct_Index.INTEGRATED = CBool(aDataRow.Item("INTEGRATED"))
                    Catch ex As Exception
                        aStruct_Index.INTEGRATED = False
                    End Try
                    Try
                        aStruct_Index.NULL_COLLATION = CStr(aDataRow.Item("NULL_COLLATION"))
                    Catch ex As Exception
                        aStruct_Index.NULL_COLLATION = ""
                    End Try
                    Try
                        aStruct_Index.NULLS = CStr(aDataRow.Item("NULLS"))
                    Catch ex As Exception
                        aStruct_Index.NULLS = ""
                    End Try
                    Try
                        ' ORDINAL_POSITION is the only numeric field here; it is converted with
                        ' CLng and falls back to 0, so 0 marks a value that could not be read.
                        aStruct_Index.ORDINAL_POSITION = CLng(aDataRow.Item("ORDINAL_POSITION"))
                    Catch ex As Exception
                        aStruct_Index.ORDINAL_POSITION = 0
                    End Try
                    Try
                        aStruct_Index.PAGES = CStr(aDataRow.Item("PAGES"))
                    Catch ex As Exception
                        aStruct_Index.PAGES = ""
                    End Try
                    Try
                        aStruct_Index.PRIMARY_KEY = CBool(aDataRow.Item("PRIMARY_KEY"))
                    Catch ex As Exception
                        aStruct_Index.PRIMARY_KEY = False
                    End Try
                    Try
                        aStruct_Index.SORT_BOOKMARKS = CBool(aDataRow.Item("SORT_BOOKMARKS"))
                    Catch ex As Exception
                        aStruct_Index.SORT_BOOKMARKS = False
                    End Try
                    Try
                        aStruct_Index.TABLE_CATALOG = CStr(aDataRow.Item("TABLE_CATALOG"))
                    Catch ex As Exception
                        aStruct_Index.TABLE_CATALOG = ""
                    End Try
                    Try
                        aStruct_Index.TABLE_NAME = CStr(aDataRow.Item("TABLE_NAME"))
                    Catch ex As Exception
                        aStruct_Index.TABLE_NAME = ""
                    End Try
                    Try
                        aStruct_Index.TABLE_SCHEMA = CStr(aDataRow.Item("TABLE_SCHEMA"))
                    Catch ex As Exception
                        aStruct_Index.TABLE_SCHEMA = ""
                    End Try
                    Try
                        aStruct_Index.TYPE = CStr(aDataRow.Item("TYPE"))
                    Catch ex As Exception
                        aStruct_Index.TYPE = ""
                    End Try
                    Try
                        aStruct_Index.UNIQUE = CBool(aDataRow.Item("UNIQUE"))
                    Catch ex As Exception
                        aStruct_Index.UNIQUE = False
                    End Try

                    oCollection.Add(aStruct_Index)

                Next


            Case Enum_TypeProviderConnexion.MySql

        End Select

        Return oCollection
    End Function
    ''' <summary>
    ''' With pReturnType False each entry is a "table.column" string; with True each entry is a
    ''' Struct_PrimaryKey whose fields are read by name and defaulted on failure, as in Liste_Index.
    ''' </summary>
    Public Function Liste_PK(Optional ByVal pReturnType As Boolean = False) As Collection
        Dim oCollection As New Collection
        Dim aDataAdapter As New System.Data.OleDb.OleDbDataAdapter("", BaseDonne_Oledb)
        Dim aDataTable As DataTable
        Dim aRestrictionArray() As Object = {Nothing, Nothing}

        Select Case Me.TypeBase
            Case Enum_TypeProviderConnexion.Oledb
                ' One schema row per key column, so a primary key over two columns adds two
                ' entries to the collection.
                aDataTable = Me.BaseDonne_Oledb.GetOleDbSchemaTable(OleDbSchemaGuid.Primary_Keys, aRestrictionArray)
                For Each aDataRow As DataRow In aDataTable.Rows
                    If pReturnType = True Then
                        Dim aStructPK As Struct_PrimaryKey
                        Try
                            aStructPK.COLUMN_GUID = CStr(aDataRow.Item("COLUMN_GUID"))
                        Catch ex As Exception
                            aStructPK.COLUMN_GUID = ""
                        End Try
                        Try
                            aStructPK.COLUMN_NAME = CStr(aDataRow.Item("COLUMN_NAME"))
                        Catch ex As Exception
                            aStructPK.COLUMN_NAME = ""
                        End Try
                        Try
                            aStructPK.COLUMN_PROPID = CStr(aDataRow.Item("COLUMN_PROPID"))
                        Catch ex As Exception
                            aStructPK.COLUMN_PROPID = ""
                        End Try
                        Try
                            aStructPK.ORDINAL = CLng(aDataRow.Item("ORDINAL"))
                        Catch ex As Exception
                            aStructPK.ORDINAL = 0
                        End Try
                        Try
                            aStructPK.PK_NAME = CStr(aDataRow.Item("PK_NAME"))
                        Catch ex As Exception
                            aStructPK.PK_NAME = ""
                        End Try
                        Try
                            aStructPK.TABLE_CATALOG = CStr(aDataRow.Item("TABLE_CATALOG"))
                        Catch ex As Exception
                            aStructPK.TABLE_CATALOG = ""
                        End Try
                        Try
                            aStructPK.TABLE_NAME = CStr(aDataRow.Item("TABLE_NAME"))
                        Catch ex As Exception
                            aStructPK.TABLE_NAME = ""
                        End Try
                        Try
                            aStructPK.TABLE_SCHEMA = CStr(aDataRow.Item("TABLE_SCHEMA"))
                        Catch ex As Exception
                            aStructPK.TABLE_SCHEMA = ""
                        End Try
                        oCollection.Add(aStructPK)
                    Else
                        ' Positional columns 2 and 3 are joined with a dot, so a key column Id on
                        ' table Clients yields "Clients.Id". These reads have no Try, so a DBNull
                        ' in either column raises an exception out of the method.
                        Dim aTable As String = CStr(aDataRow.Item(2))
                        Dim aChamps As String = CStr(aDataRow.Item(3))
                        oCollection.Add(aTable & "." & aChamps)
                    End If
                Next

            Case Enum_TypeProviderConnexion.MySql

        End Select

        Return oCollection
    End Function
    ''' <summary>
    ''' Lists foreign key column pairs from the OleDb Foreign_Keys schema; all four restriction
    ''' slots are Nothing, so no filter is applied.
    ''' </summary>
    Public Function Liste_FK(Optional ByVal pReturnType As Boolean = False) As Collection
        Dim oCollection As New Collection
        Dim aDataAdapter As New System.Data.OleDb.OleDbDataAdapter("", BaseDonne_Oledb)
        Dim aDataTable As DataTable
        Dim aRestrictionArray() As Object = {Nothing, Nothing, Nothing, Nothing}

        Select Case Me.TypeBase
            Case Enum_TypeProviderConnexion.Oledb

                aDataTable = Me.BaseDonne_Oledb.GetOleDbSchemaTable(OleDbSchemaGuid.Foreign_Keys, aRestrictionArray)
                For Each aDataRow As DataRow In aDataTable.Rows
                    ' Structure form: every field is read by name in its own Try and defaults to
                    ' an empty string, or to 0 for ORDINAL, when the value is DBNull or the column
                    ' is missing.
                    If pReturnType = True Then

                        Dim aStructFK As Struct_ForeignKey
                        Try
                            aStructFK.DEFERRABILITY = CStr(aDataRow.Item("DEFERRABILITY"))
                        Catch ex As Exception
                            aStructFK.DEFERRABILITY = ""
                        End Try
                        Try
                            aStructFK.DELETE_RULE = CStr(aDataRow.Item("DELETE_RULE"))
                        Catch ex As Exception
                            aStructFK.DELETE_RULE = ""
                        End Try
                        Try
                            aStructFK.FK_COLUMN_GUID = CStr(aDataRow.Item("FK_COLUMN_GUID"))
                        Catch ex As Exception
                            aStructFK.FK_COLUMN_GUID = ""
                        End Try
                        Try
                            aStructFK.FK_COLUMN_NAME = CStr(aDataRow.Item("FK_COLUMN_NAME"))
                        Catch ex As Exception
                            aStructFK.FK_COLUMN_NAME = ""
                        End Try
                        Try
                            aStructFK.FK_COLUMN_PROPID = CStr(aDataRow.Item("FK_COLUMN_PROPID"))
                        Catch ex As Exception
                            aStructFK.FK_COLUMN_PROPID = ""
                        End Try
                        Try
                            aStructFK.FK_NAME = CStr(aDataRow.Item("FK_NAME"))
                        Catch ex As Exception
                            aStructFK.FK_NAME = ""
                        End Try
                        Try
                            aStructFK.FK_TABLE_CATALOG = CStr(aDataRow.Item("FK_TABLE_CATALOG"))
                        Catch ex As Exception
                            aStructFK.FK_TABLE_CATALOG = ""
                        End Try
                        Try
                            aStructFK.FK_TABLE_NAME = CStr(aDataRow.Item("FK_TABLE_NAME"))
                        Catch ex As Exception
                            aStructFK.FK_TABLE_NAME = ""
                        End Try
                        Try
                            aStructFK.FK_TABLE_SCHEMA = CStr(aDataRow.Item("FK_TABLE_SCHEMA"))
                        Catch ex As Exception
                            aStructFK.FK_TABLE_SCHEMA = ""
                        End Try
                        Try
                            aStructFK.ORDINAL = CLng(aDataRow.Item("ORDINAL"))
                        Catch ex As Exception
                            aStructFK.ORDINAL = 0
                        End Try
                        Try
                            aStructFK.PK_COLUMN_GUID = CStr(aDataRow.Item("PK_COLUMN_GUID"))
                        Catch ex As Exception
                            aStructFK.PK_COLUMN_GUID = ""
                        End Try
                        Try
                            aStructFK.PK_COLUMN_NAME = CStr(aDataRow.Item("PK_COLUMN_NAME"))
                        Catch ex As Exception
                            aStructFK.PK_COLUMN_NAME = ""
                        End Try
                        Try
                            aStructFK.PK_COLUMN_PROPID = CStr(aDataRow.Item("PK_COLUMN_PROPID"))
                        Catch ex As Exception
                            aStructFK.PK_COLUMN_PROPID = ""
                        End Try
                        Try
                            aStructFK.PK_NAME = CStr(aDataRow.Item("PK_NAME"))
                        Catch ex As Exception
                            aStructFK.PK_NAME = ""
                        End Try
                        Try
                            aStructFK.PK_TABLE_CATALOG = CStr(aDataRow.Item("PK_TABLE_CATALOG"))
                        Catch ex As Exception
                            aStructFK.PK_TABLE_CATALOG = ""
                        End Try
                        Try
                            aStructFK.PK_TABLE_NAME = CStr(aDataRow.Item("PK_TABLE_NAME"))
                        Catch ex As Exception
                            aStructFK.PK_TABLE_NAME = ""
                        End Try
                        Try
                            aStructFK.PK_TABLE_SCHEMA = CStr(aDataRow.Item("PK_TABLE_SCHEMA"))
                        Catch ex As Exception
                            aStructFK.PK_TABLE_SCHEMA = ""
                        End Try
                        Try
                            aStructFK.UPDATE_RULE = CStr(aDataRow.Item("UPDATE_RULE"))
                        Catch ex As Exception
                            aStructFK.UPDATE_RULE = ""
                        End Try

                        oCollection.Add(aStructFK)
                    Else
                        ' String form puts the primary side first, then the foreign side. A
                        ' Commandes.ClientId column referencing Clients.Id becomes
                        ' "Clients.Id=Commandes.ClientId". These lookups have no Try, so a DBNull
                        ' in any of the four columns raises an exception.
                        Dim aPK_TABLE_NAME As String = CStr(aDataRow.Item("PK_TABLE_NAME"))
                        Dim aFK_TABLE_NAME As String = CStr(aDataRow.Item("FK_TABLE_NAME"))
                        Dim aPK_COLUMN_NAME As String = CStr(aDataRow.Item("PK_COLUMN_NAME"))
                        Dim aFK_COLUMN_NAME As String = CStr(aDataRow.Item("FK_COLUMN_NAME"))
                        oCollection.Add(aPK_TABLE_NAME & "." & aPK_COLUMN_NAME & "=" & aFK_TABLE_NAME & "." & aFK_COLUMN_NAME)
                    End If
                Next

            Case Enum_TypeProviderConnexion.MySql

        End Select

        Return oCollection
    End Function
    ''' <summary>
    ''' Writes every field of every row of the OleDb Columns schema to the console, one block per
    ''' schema row ended by a dashed line. Nothing is added to oCollection, so the returned
    ''' collection is always empty.
    ''' </summary>
    Public Function Liste_Test() As Collection
        Dim oCollection As New Collection
        Dim aDataAdapter As New System.Data.OleDb.OleDbDataAdapter("", BaseDonne_Oledb)
        Dim aDataTable As DataTable
        Dim aRestrictionArray() As Object = {Nothing, Nothing, Nothing, Nothing}

        Select Case Me.TypeBase
            Case Enum_TypeProviderConnexion.Oledb


                aDataTable = Me.BaseDonne_Oledb.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, aRestrictionArray)
                For Each aDataRow As DataRow In aDataTable.Rows

                    Dim str As String = ""
                    ' Builds one "ColumnName : value" line per schema column, each ended by
                    ' vbCrLf, by walking all columns of the row's own table.
                    For i As Integer = 0 To aDataRow.Table.Columns.Count - 1
                        Dim aDataColumn As DataColumn = aDataRow.Table.Columns(i)
                        str += aDataColumn.ColumnName & " : " & aDataRow.Item(i) & vbCrLf
                    Next

                    str = str & "---------------------" & vbCrLf

                    Console.WriteLine(str)

                Next

            Case Enum_TypeProviderConnexion.MySql

        End Select

        Return oCollection
    End Function
    ''' <summary>
    ''' Splits type text on "(": "varchar(255)" gives pType "varchar" and pLenMax "255", since Val
    ''' stops at the closing parenthesis. Without a parenthesis, as in "int", pLenMax becomes "0".
    ''' With more than one "(" neither output is changed.
    ''' </summary>
    Public Function MySql_Extrac(ByVal pTypeDonner As String, ByRef pType As String, ByRef pLenMax As String) As String
        Dim aRes() As String = Split(pTypeDonner, "(")
        If aRes.GetUpperBound(0) = 1 Then
            pType = aRes(0)
            pLenMax = Val(aRes(1))
        ElseIf aRes.GetUpperBound(0) = 0 Then
            pType = aRes(0)
            pLenMax = "0"
        End If
    End Function
    ''' <summary>
    ''' Maps a numeric type code to a French label through a fixed table. Code 130 depends on pLen:
    ''' (130, 0) gives "Mémo" and (130, 50) gives "Texte". A code not listed leaves the return value
    ''' unassigned, so the function returns Nothing.
    ''' </summary>
    Public Function ACCESS_DataTypeTODataLibelle(ByVal pDataType As Long, ByVal pLen As Long) As String
        Select Case pDataType
            Case 2
                ACCESS_DataTypeTODataLibelle = "Entier"
            Case 3
                ACCESS_DataTypeTODataLibelle = "Entier long"
            Case 4
                ACCESS_DataTypeTODataLibelle = "Réelsimple"
            Case 5
                ACCESS_DataTypeTODataLibelle = "Réel double"
            Case 6
                ACCESS_DataTypeTODataLibelle = "Monétaire"
            Case 7
                ACCESS_DataTypeTODataLibelle = "DateHeure"
            Case 11
                ACCESS_DataTypeTODataLibelle = "OuiNon"
            Case 17
                ACCESS_DataTypeTODataLibelle = "Octet"
            Case 72
                ACCESS_DataTypeTODataLibelle = "N° de réplication"
            Case 130
                If pLen = 0 Then
                    ACCESS_DataTypeTODataLibelle = "Mémo"
                Else
                    ACCESS_DataTypeTODataLibelle = "Texte"
                End If
            Case 131
                ACCESS_DataTypeTODataLibelle = "Décimal"
        End Select
    End Function
    ''' <summary>
    ''' Returns one Stru_Champs per column in the OleDb Columns schema and writes a time-stamped
    ''' start line and end line to the console.
    ''' </summary>
    Public Function Liste_Champs(Optional ByVal pReturnType As Boolean = False) As Collection
        Console.WriteLine(Date.Now.ToShortTimeString & " D Liste_Champs")

        Dim oCollection As New Collection
        Dim aDataAdapter As New System.Data.OleDb.OleDbDataAdapter("", BaseDonne_Oledb)
        Dim aDataTable As DataTable
        Dim aRestrictionArray() As Object = {Nothing, Nothing}

        Select Case Me.TypeBase
            Case Enum_TypeProviderConnexion.Odbc


            Case Enum_TypeProviderConnexion.Oledb

                aDataTable = Me.BaseDonne_Oledb.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, aRestrictionArray)
                For Each aDataRow As DataRow In aDataTable.Rows
                    Dim aStruct_Champs As Stru_Champs

                    ' Schema columns are read by position: 3 is the column name and 2 its table.
                    ' The lines below take 11, 13, 14, 8, 6 and 27 for type, maximum length, octet
                    ' length, default, ordinal and description.
                    aStruct_Champs.COLUMN_NAME = CStr(aDataRow(3))
                    aStruct_Champs.TABLE_NAME = CStr(aDataRow(2))

                    ' For the table TBL_TYPEDONNE, compared trimmed and upper-cased, the whole
                    ' schema row is printed as fixed cells. Each value is padded to 20 characters
                    ' and followed by "| ", while DBNull or unconvertible values print as 20
                    ' blanks.
                    If aStruct_Champs.TABLE_NAME.Trim.ToUpper = "TBL_TYPEDONNE".Trim.ToUpper Then
                        Dim aLig As String = ""

                        For aCol As Integer = 0 To aDataRow.Table.Columns.Count - 1
                            Dim aTypeDonne As String = ""
                            If IsDBNull(aDataRow(aCol)) = False Then
                                Try
                                    aTypeDonne = CStr(aDataRow(aCol)).PadRight(20) & "| "
                                Catch ex As Exception
                                    aTypeDonne = "".PadLeft(20) & "| "
                                End Try
                            Else
                                aTypeDonne = "".PadLeft(20) & "| "
                            End If
                            aLig = aLig & aTypeDonne
                        Next
                        Console.WriteLine(aLig)
                    End If


                    ' DBNull values are replaced by "0" for the numeric fields and "" for the text
                    ' fields, so the conversions that follow get a number string rather than
                    ' DBNull.
                    If IsDBNull(aDataRow(11)) = False Then aStruct_Champs.DATA_TYPE = CStr(aDataRow(11)) Else aStruct_Champs.DATA_TYPE = "0"
                    If IsDBNull(aDataRow(13)) = False Then aStruct_Champs.CHARACTER_MAXIMUM_LENGTH = CStr(aDataRow(13)) Else aStruct_Champs.CHARACTER_MAXIMUM_LENGTH = "0"
                    If IsDBNull(aDataRow(14)) = False Then aStruct_Champs.CHARACTER_OCTET_LENGTH = CStr(aDataRow(14)) Else aStruct_Champs.CHARACTER_OCTET_LENGTH = "0"
                    If IsDBNull(aDataRow(8)) = False Then aStruct_Champs.COLUMN_DEFAULT = CStr(aDataRow(8)) Else aStruct_Champs.COLUMN_DEFAULT = ""
                    If IsDBNull(aDataRow(6)) = False Then aStruct_Champs.ORDINAL_POSITION = CStr(aDataRow(6)) Else aStruct_Champs.ORDINAL_POSITION = "0"
                    If IsDBNull(aDataRow(27)) = False Then aStruct_Champs.DESCRIPTION = CStr(aDataRow(27)) Else aStruct_Champs.DESCRIPTION = ""

                    ' Option Strict Off lets the string fields convert to Long for this call. The
                    ' Try discards a failed conversion so the column is still listed.
                    Try
                        aStruct_Champs.SQL_TypeLibelle = Me.ACCESS_DataTypeTODataLibelle(aStruct_Champs.DATA_TYPE, aStruct_Champs.CHARACTER_MAXIMUM_LENGTH)
                    Catch ex As Exception
                    End Try
                    Try
                        aStruct_Champs.SQL_MaxLen = aStruct_Champs.CHARACTER_MAXIMUM_LENGTH
                    Catch ex As Exception
                    End Try


                    ' While the OleDb connection is open, each column costs one extra query
                    ' against the SQL Server system tables. When that query yields a non-empty
                    ' type name, it replaces the label, and its length replaces the schema's
                    ' maximum length. When the helper returns an empty name, the values from the
                    ' schema stay.
                    If IsNothing(BaseDonne_Oledb) = False Then
                        If BaseDonne_Oledb.State = ConnectionState.Open Then
                            SQLSERVER_CHAMPS_InfoSumplementaire(aStruct_Champs.TABLE_NAME, aStruct_Champs.COLUMN_NAME, aStruct_Champs.SQLSERVER_XType, aStruct_Champs.SQLSERVER_XTypeLibelle, aStruct_Champs.SQLSERVER_MaxLen)
                            If aStruct_Champs.SQLSERVER_XTypeLibelle <> "" Then
                                aStruct_Champs.SQL_TypeLibelle = aStruct_Champs.SQLSERVER_XTypeLibelle
                                aStruct_Champs.SQL_MaxLen = aStruct_Champs.SQLSERVER_MaxLen
                            End If
                        End If
                    End If
                    oCollection.Add(aStruct_Champs)

                Next
            Case Enum_TypeProviderConnexion.Sql

        End Select

        Console.WriteLine(Date.Now.ToShortTimeString & " F Liste_Champs")
        Return oCollection
    End Function

    ''' <summary>
    ''' Looks up one column's type name, type number and length by joining systypes, syscolumns and
    ''' sysobjects on type and object id. The results come back through the three ByRef arguments.
    ''' </summary>
    Public Function SQLSERVER_CHAMPS_InfoSumplementaire(ByVal pTable As String, ByVal pChamps As String, ByRef pXType_Numero As String, ByRef pXType_Name As String, ByRef pMaxLen As Long) As String
        Dim oBD_DataTable As New pStructure.nsBDStructure.nsFunction.Struct_BD_DataTable
        ' Table and column names are embedded as literals with each single quote doubled, so a
        ' table named O'Brien appears as 'O''Brien' in the query.
        Dim aCmd As String = "Select [dbo].[systypes].[name],[dbo].[systypes].[xtype],[dbo].[systypes].[length]" _
        & " From [dbo].[systypes], [dbo].[syscolumns],[dbo].[sysobjects]" _
        & " where [dbo].[sysobjects].[NAME] = '" & Replace(pTable, "'", "''") & "'" _
        & " and [dbo].[syscolumns].[name] = '" & Replace(pChamps, "'", "''") & "'" _
        & " and [dbo].[syscolumns].[xtype]  =  [dbo].[systypes].[xtype]" _
        & " and [dbo].[sysobjects].[id] = [dbo].[syscolumns].[Id]"

        Try
            ' The outcome is read from lDataTable after Enregistrement. Exactly one row fills the
            ' three outputs, each with its own fallback. Zero rows, several rows or any exception
            ' all set the outputs to "", "" and 0.
            oBD_DataTable.Enregistrement(Me.BaseDonne_Oledb, aCmd, True, True, True)
            If oBD_DataTable.lDataTable.Rows.Count = 0 Then
                pXType_Numero = ""
                pXType_Name = ""
                pMaxLen = 0
            ElseIf oBD_DataTable.lDataTable.Rows.Count = 1 Then
                Try
                    ' Items are taken by position in the order of the select list: 0 is the type
                    ' name, 1 the xtype and 2 the length.
                    pXType_Name = CStr(oBD_DataTable.lDataTable.Rows(0).Item(0))
                Catch ex As Exception
                    pXType_Name = ""
                End Try
                Try
                    pXType_Numero = CStr(oBD_DataTable.lDataTable.Rows(0).Item(1))
                Catch ex As Exception
                    pXType_Numero = ""
                End Try
                Try
                    pMaxLen = CLng(oBD_DataTable.lDataTable.Rows(0).Item(2))
                Catch ex As Exception
                    pMaxLen = 0
                End Try
            Else
                pXType_Numero = ""
                pXType_Name = ""
                pMaxLen = 0
            End If
        Catch ex As Exception
            pXType_Numero = ""
            pXType_Name = ""
            pMaxLen = 0
        End Try
        Try
            ' Destruct runs after both success and failure, inside a Try of its own so that an
            ' error there does not leave the method.
            oBD_DataTable.Destruct()
        Catch ex As Exception

        End Try
    End Function
End Class
End Namespace
