' Holds one row of index metadata: the table and index identity, flags such as primary key, unique
' and clustered, and one indexed column with its ordinal position. ToString turns all the fields
' into a single line of fixed-width columns separated by " : ".
Option Explicit Off

Namespace nsStructure
Public Structure Struct_Index
    Public TABLE_CATALOG As String
    Public TABLE_SCHEMA As String
    Public TABLE_NAME As String
    Public INDEX_CATALOG As String
    Public INDEX_SCHEMA As String
    Public INDEX_NAME As String
    Public PRIMARY_KEY As Boolean
    Public UNIQUE As Boolean
    Public CLUSTERED As Boolean
    Public TYPE As String
    Public FILL_FACTOR As String
    Public INITIAL_SIZE As String
    Public NULLS As String
    Public SORT_BOOKMARKS As Boolean
    Public AUTO_UPDATE As Boolean
    Public NULL_COLLATION As String
    Public ORDINAL_POSITION As Long
    Public COLUMN_NAME As String
    Public COLUMN_GUID As String
    Public COLUMN_PROPID As String
    Public COLLATION As String
    Public CARDINALITY As String
    Public PAGES As String
    Public FILTER_CONDITION As String
    Public INTEGRATED As Boolean

    ''' <summary>
    ''' The result starts as Nothing, which concatenation treats as empty, so the text begins with "
    ''' : ". Each value is padded on the left to a minimum width: 20 for table and column names, 30
    ''' for the index name and 5 otherwise. Longer values are not cut, so columns only line up when
    ''' values fit. For example, TABLE_NAME "Clients" becomes 13 spaces plus "Clients", and True
    ''' becomes " True". Every String field must be set first, because PadLeft on a Nothing string
    ''' throws.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = Nothing
        ToString &= " : " & TABLE_CATALOG.PadLeft(5)
        ToString &= " : " & TABLE_SCHEMA.PadLeft(5)
        ToString &= " : " & TABLE_NAME.PadLeft(20)
        ToString &= " : " & INDEX_CATALOG.PadLeft(5)
        ToString &= " : " & INDEX_SCHEMA.PadLeft(5)
        ToString &= " : " & INDEX_NAME.PadLeft(30)
        ToString &= " : " & PRIMARY_KEY.ToString.PadLeft(5)
        ToString &= " : " & UNIQUE.ToString.PadLeft(5)
        ToString &= " : " & CLUSTERED.ToString.PadLeft(5)
        ToString &= " : " & TYPE.PadLeft(5)
        ToString &= " : " & FILL_FACTOR.PadLeft(5)
        ToString &= " : " & INITIAL_SIZE.PadLeft(5)
        ToString &= " : " & NULLS.PadLeft(5)
        ToString &= " : " & SORT_BOOKMARKS.ToString.PadLeft(5)
        ToString &= " : " & AUTO_UPDATE.ToString.PadLeft(5)
        ToString &= " : " & NULL_COLLATION.PadLeft(5)
        ToString &= " : " & ORDINAL_POSITION.ToString.PadLeft(5)
        ToString &= " : " & COLUMN_NAME.PadLeft(20)
        ToString &= " : " & COLUMN_GUID.PadLeft(5)
        ToString &= " : " & COLUMN_PROPID.PadLeft(5)
        ToString &= " : " & COLLATION.PadLeft(5)
        ToString &= " : " & CARDINALITY.PadLeft(5)
        ToString &= " : " & PAGES.PadLeft(5)
        ToString &= " : " & FILTER_CONDITION.PadLeft(5)
        ToString &= " : " & INTEGRATED.ToString.PadLeft(5)
    End Function
End Structure
End Namespace
