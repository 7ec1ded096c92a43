' Holds one column's metadata for use inside this assembly only. The first twenty-eight fields are
' named after the columns of the OLE DB column schema rowset, so one instance can hold one row of
' it. The last five carry SQL Server and SQL type details, as in Struct_Champs.
Imports System.Data.OleDb
Imports pStructure.nsBDStructure.nsStructure

Namespace nsStructure
#Region "Stucture"

    ''' <Summary>
    ''' Stucture pour stocker les informations sur un champs 
    ''' </Summary>
    Friend Structure Stru_Champs
        Dim TABLE_CATALOG As String
        Dim TABLE_SCHEMA As String
        Dim TABLE_NAME As String
        Dim COLUMN_NAME As String
        Dim COLUMN_GUID As String
        Dim COLUMN_PROPID As String
        ''' <summary>
        ''' Kept as text even though it is a position, so callers must convert it before sorting or
        ''' comparing numerically.
        ''' </summary>
        Dim ORDINAL_POSITION As String
        Dim COLUMN_HASDEFAULT As String
        Dim COLUMN_DEFAULT As String
        Dim COLUMN_FLAGS As String
        Dim IS_NULLABLE As String
        Dim DATA_TYPE As String
        Dim TYPE_GUID As String
        Dim CHARACTER_MAXIMUM_LENGTH As String
        Dim CHARACTER_OCTET_LENGTH As String
        Dim NUMERIC_PRECISION As String
        Dim NUMERIC_SCALE As String
        Dim DATETIME_PRECISION As String
        Dim CHARACTER_SET_CATALOG As String
        Dim CHARACTER_SET_SCHEMA As String
        Dim CHARACTER_SET_NAME As String
        Dim COLLATION_CATALOG As String
        Dim COLLATION_SCHEMA As String
        Dim COLLATION_NAME As String
        Dim DOMAIN_CATALOG As String
        Dim DOMAIN_SCHEMA As String
        Dim DOMAIN_NAME As String
        Dim DESCRIPTION As String
        Dim SQLSERVER_XType As String
        Dim SQLSERVER_XTypeLibelle As String
        ''' <summary>
        ''' The only Long here, matching SQLSERVER_MaxLen in Struct_Champs, while the schema lengths
        ''' above stay strings.
        ''' </summary>
        Dim SQLSERVER_MaxLen As Long
        Dim SQL_TypeLibelle As String
        Dim SQL_MaxLen As Double
    End Structure
#End Region 'structure

End Namespace
