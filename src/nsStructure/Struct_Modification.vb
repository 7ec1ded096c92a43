' Describes one schema change, such as adding a column or dropping an index. Its SQL function
' turns that change into a DDL statement for a given database type. The kind in StructModifiedType
' decides which other fields are read. The text itself comes from the builders in
' ModStructureDataBase, so this structure only routes fields to them.
Imports pStructure.nsBDStructure.nsFunction

Namespace nsStructure

Public Structure Struct_Modification
    ''' <summary>
    ''' Selects the branch in SQL and so decides which other fields must be filled.
    ''' </summary>
    Dim StructModifiedType As EnumStructureModification
    Dim Table As String
    Dim Column As String

    ''' <summary>
    ''' SQL reads only Len_New and Type_New; the _Old values are not used by it.
    ''' </summary>
    Dim Len_Old As Long
    Dim Len_New As Long

    Dim Type_Old As String
    Dim Type_New As String

    Dim PK_Name As String
    Dim PK_Table As String
    Dim PK_Column As String

    Dim FK_Table As String
    Dim FK_Column As String
    Dim FK_NAME As String

    Dim Index_Name As String
    Dim Index_UNIQUE As Boolean
    Dim Index_AUTO_UPDATE As Boolean
    Dim Index_PRIMARY_KEY As Boolean

    ''' <summary>
    ''' Returns "" for kinds without a builder (renames, generic constraints, FK_Delete and the name
    ''' or index modifications), so callers should treat "" as nothing to execute.
    ''' </summary>
    Function SQL(ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
    Dim lSQL As String
        lSQL = ""
        Select Case StructModifiedType
            Case EnumStructureModification.ColumnAdd
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.TABLE_Champs_ADD(Table, Column, Type_New, Len_New, pTypeBase)
            Case EnumStructureModification.ColumnDelete
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.TABLE_Champs_DROP(Table, Column, pTypeBase)
            ' Length and type changes share one ALTER builder and always send both the new type
            ' and the new length.
            Case EnumStructureModification.ColumnModifiedLen
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.TABLE_Champs_ALTER(Table, Column, Type_New, Len_New, pTypeBase)
            Case EnumStructureModification.ColumnModifiedType
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.TABLE_Champs_ALTER(Table, Column, Type_New, Len_New, pTypeBase)
            Case EnumStructureModification.TableAdd
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.SQL_CREATE_TABLE(Table, pTypeBase)
            Case EnumStructureModification.TableDelete
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.TABLE_DROP(Table, pTypeBase)
            ' Joins the ALTER TABLE prefix for Table to the constraint clause with a space.
            ' FK_Table is not read; the referencing table is Table.
            Case EnumStructureModification.FK_Add
                lSQL = nsFunctionStructure.ModStructureDataBase.TABLE_ALTER_ADD(Table, pTypeBase) & " "
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.CONSTRAINT_FK_ADD(FK_NAME, FK_Column, PK_Table, PK_Column, pTypeBase)
            Case EnumStructureModification.IndexAdd
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.INDEX_CREATE(Table, Index_Name, Column, Index_UNIQUE, pTypeBase)
            Case EnumStructureModification.PK_Add
                lSQL = nsFunctionStructure.ModStructureDataBase.TABLE_ALTER_ADD(Table, pTypeBase) & " "
                lSQL = lSQL & nsFunctionStructure.ModStructureDataBase.CONSTRAINT_PK_ADD(PK_Name, PK_Column, pTypeBase)
            Case EnumStructureModification.PK_Delete
                lSQL = nsFunctionStructure.ModStructureDataBase.PK_DROP(Table, pTypeBase)
            Case EnumStructureModification.IndexDelete
                lSQL = nsFunctionStructure.ModStructureDataBase.INDEX_DROP(Table, Index_Name, pTypeBase)
            Case EnumStructureModification.ColumnRename
                lSQL = ""
            Case EnumStructureModification.ConstraintAdd
                lSQL = ""
            Case EnumStructureModification.ConstraintDelete
                lSQL = ""
            ' Empty case body, so lSQL keeps the "" it started with.
            Case EnumStructureModification.FK_Delete
            Case EnumStructureModification.FK_ModifiedName
                lSQL = ""
            Case EnumStructureModification.IndexModified
                lSQL = ""
            Case EnumStructureModification.PK_ModifiedName
                lSQL = ""
            Case EnumStructureModification.TableRename
                lSQL = ""
        End Select
        Return lSQL
    End Function

End Structure

End Namespace
