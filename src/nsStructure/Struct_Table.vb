Option Explicit On
Namespace nsStructure
Public Structure Struct_Table
    ''' <summary>
    ''' Every column, including the GUID and both dates, is held as plain text.
    ''' </summary>
    Public TABLE_CATALOG As String
    Public TABLE_SCHEMA As String
    Public TABLE_NAME As String
    Public TABLE_TYPE As String
    Public TABLE_GUID As String
    Public DESCRIPTION As String
    Public TABLE_PROPID As String
    Public DATE_CREATED As String
    Public DATE_MODIFIED As String

    ''' <summary>
    ''' The comparison is trimmed and case-insensitive, so " Access Table " maps to ACCESS_TABLE.
    ''' Any unrecognised type returns Aucun.
    ''' </summary>
    Public Function TABLE_TYPE_ToEnum() As enumTABLE_TYPE
        ' TABLE_TYPE must not be Nothing, because calling ToLower on it would throw before any
        ' case is checked.
        Select Case TABLE_TYPE.ToLower.Trim
            Case "ACCESS TABLE".ToLower.Trim : Return enumTABLE_TYPE.ACCESS_TABLE
            Case "SYSTEM TABLE".ToLower.Trim : Return enumTABLE_TYPE.SYSTEM_TABLE
            Case "VIEW".ToLower.Trim : Return enumTABLE_TYPE.VIEW
            ' Cases compare whole strings, so "TABLE" matches only an exact "table" after
            ' trimming, never "access table" or "system table".
            Case "TABLE".ToLower.Trim : Return enumTABLE_TYPE.TABLE
            Case "SYSTEM VIEW".ToLower.Trim : Return enumTABLE_TYPE.SYSTEM_VIEW
            Case Else : Return enumTABLE_TYPE.Aucun
        End Select
    End Function

End Structure
End Namespace
