' Builds SQL DDL statements and clauses as strings without running them: create and drop table,
' index and column changes, and primary and foreign key constraints. Each identifier passes
' through NameNorm, which wraps it according to the database kind. Overloads that take a single
' name wrap it in a one-item Collection and delegate to the Collection version, which joins the
' items with commas. TABLE_CREATE reads field descriptors and maps their type labels through
' TypeDonner_ToSqlAnsi. It appends a primary-key clause built by CONSTRAINT_PK_ADD.
' SQL_CREATE_TABLE feeds it the field list returned by ModStructure.InfoChamps.
Namespace nsStructure.nsFunctionStructure
Module ModStructureDataBase
#Region "Name Norm"
    ''' <summary>
    ''' Access and SQL Server go through the same RCrochet wrapping. Any other kind, including
    ''' Const_TypeBaseDonne_Aucun used by the overloads that take no database kind, returns the name
    ''' unchanged.
    ''' </summary>
    Public Function NameNorm(ByVal pNom As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Select Case pTypeBase
            Case ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access : Return pStructure.nsBDStructure.nsFunction.RCrochet(pNom)
            Case ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_MySql : Return pStructure.nsBDStructure.nsFunction.RTild(pNom)
            Case ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_SQLServeur : Return pStructure.nsBDStructure.nsFunction.RCrochet(pNom)
            Case Else : Return pNom
        End Select
    End Function
#End Region

    ''' <summary>
    ''' Single-column form; the column is placed in a one-item collection so it takes the same path
    ''' as a multi-column index.
    ''' </summary>
    Function INDEX_CREATE(ByVal pTable As String, ByVal pIndexName As String, ByVal pColonne As String, ByVal pUnique As Boolean, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim xColln As New Collection
        xColln.Add(pColonne)
        INDEX_CREATE = INDEX_CREATE(pTable, pIndexName, xColln, pUnique, pTypeBase)
        xColln = Nothing
    End Function
    'cree un index
    Function INDEX_CREATE(ByVal pTable As String, ByVal pIndexName As String, ByVal pColColonne As Collection, ByVal pUnique As Boolean, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne)
        Dim mCommand As String = "CREATE "
        If pUnique Then mCommand = mCommand & "UNIQUE "
        Dim I As Integer
        Dim xType As String
        Dim xIndex As Struct_Index
        mCommand = mCommand & "INDEX " & NameNorm(pIndexName, pTypeBase) & " ON " & NameNorm(pTable, pTypeBase) & "("
        ' Collection indexes start at 1; a comma follows every item but the last, and an empty
        ' collection yields "()".
        For I = 1 To pColColonne.Count
            xType = TypeName(pColColonne.Item(I)).ToLower
            If xType = "String".ToLower Then
                mCommand = mCommand & NameNorm(pColColonne.Item(I), pTypeBase)
            ElseIf xType = "Struct_Index".ToLower Then
                xIndex = pColColonne.Item(I)
                mCommand = mCommand & NameNorm(xIndex.COLUMN_NAME, pTypeBase)
            End If
            If I <> pColColonne.Count Then mCommand = mCommand & ","
        Next I
        mCommand = mCommand & ")"
        Return mCommand
    End Function
    Function INDEX_DROP(ByVal pTable As String, ByVal pIndexName As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim mCommand As String = "DROP INDEX " & NameNorm(pIndexName, pTypeBase) & " ON " & NameNorm(pTable, pTypeBase)
        Return mCommand
    End Function
    Function COLUMN_RENAME(ByVal pTable As String, ByVal pColumnName As String, ByVal pNewColumnName As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " RENAME COLUMN " & NameNorm(pColumnName, pTypeBase) & " TO " & NameNorm(pNewColumnName, pTypeBase)
    End Function
    Function CONSTRAINT_DROP(ByVal pTable As String, ByVal pConstraintName As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " DROP CONSTRAINT " & NameNorm(pConstraintName, pTypeBase)
    End Function
    ''' <summary>
    ''' Returns only the prefix ending in "ADD ", so the caller must append a column or constraint
    ''' definition.
    ''' </summary>
    Function TABLE_ALTER_ADD(ByVal pTable As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " ADD "
    End Function
    Function TABLE_RENAME(ByVal pTable As String, ByVal pNewName As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " RENAME TO " & NameNorm(pNewName, pTypeBase)
    End Function
    Function CONSTRAINT_PK_ADD(ByVal pNom As String, ByVal pColumn As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim xColl As New Collection
        xColl.Add(pColumn)
        CONSTRAINT_PK_ADD = CONSTRAINT_PK_ADD(pNom, xColl, pTypeBase)
        xColl = Nothing
    End Function
    ''' <summary>
    ''' Returns only the constraint clause with no ALTER TABLE, so it can sit inside a CREATE TABLE
    ''' column list, as TABLE_CREATE uses it. The collection is not modified despite being passed
    ''' ByRef.
    ''' </summary>
    Function CONSTRAINT_PK_ADD(ByVal pNom As String, ByRef pColColumn As Collection, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim mI As Integer
        Dim mCommand As String = "CONSTRAINT " & NameNorm(pNom, pTypeBase) & " PRIMARY KEY ("
        For mI = 1 To pColColumn.Count
            mCommand = mCommand & NameNorm(pColColumn.Item(mI), pTypeBase)
            If mI <> pColColumn.Count Then mCommand = mCommand & ","
        Next mI
        mCommand = mCommand & ")"
        Return mCommand
    End Function
    Function CONSTRAINT_FK_ADD(ByVal pNom As String, ByRef pColumn As String, ByVal pTableFK As String, ByRef pColumnFK As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim xColl As New Collection
        Dim xCollFK As New Collection
        xColl.Add(pColumn)
        xCollFK.Add(pColumnFK)
        CONSTRAINT_FK_ADD = CONSTRAINT_FK_ADD(pNom, xColl, pTableFK, xCollFK, pTypeBase)
        xColl = Nothing
        xCollFK = Nothing
    End Function
    ''' <summary>
    ''' The local and referenced column lists are written independently, and their counts are not
    ''' compared. For example, ("FK1", IdClient, "Clients", Id) under Aucun gives "CONSTRAINT FK1
    ''' FOREIGN KEY (IdClient) REFERENCES Clients (Id)".
    ''' </summary>
    Function CONSTRAINT_FK_ADD(ByVal pNom As String, ByRef pColColumn As Collection, ByVal pTableFK As String, ByRef pColColumnFK As Collection, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim mI, mJ As Integer
        Dim mCommand As String = "CONSTRAINT " & NameNorm(pNom, pTypeBase) & " FOREIGN KEY ("
        For mI = 1 To pColColumn.Count
            mCommand = mCommand & NameNorm(pColColumn.Item(mI), pTypeBase)
            If mI <> pColColumn.Count Then mCommand = mCommand & ","
        Next mI
        mCommand = mCommand & ")"
        mCommand = mCommand & " REFERENCES " & NameNorm(pTableFK, pTypeBase) & " ("
        For mJ = 1 To pColColumnFK.Count
            mCommand = mCommand & NameNorm(pColColumnFK.Item(mJ), pTypeBase)
            If mJ <> pColColumnFK.Count Then mCommand = mCommand & ","
        Next mJ
        mCommand = mCommand & ")"
        Return mCommand
    End Function
#Region "Create Table"
    ''' <summary>
    ''' Every item must be a Struct_InfoChamps, because the assignment below converts it. Each
    ''' column is written as its name, its mapped type with length, and NOT NULL when the field is
    ''' not nullable. With Access, a "Texte" field of length 50 becomes TEXT(50); with SQL Server it
    ''' becomes [TEXT](50).
    ''' </summary>
    Public Function TABLE_CREATE(ByVal pTable As String, ByVal pColChamps As Collection, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim xCommand As String = "CREATE TABLE " & NameNorm(pTable, pTypeBase) & " ("
        Dim xColPK As New Collection
        Dim xI As Integer
        'Boucle pour chacun des champs
        Dim xInfo As ModStructure.Struct_InfoChamps

        For xI = 1 To pColChamps.Count
            xInfo = pColChamps.Item(xI)
            xCommand = xCommand & Champs_Nom_TypeDonner(xInfo.Champs, TypeDonner_ToSqlAnsi(xInfo.SQL_TypeLibelle), xInfo.SQL_MaxLen, xInfo.IsPK, xInfo.IsNullable, False, pTypeBase)
            ' The whole descriptor is kept so that its PK_NAME can name the constraint later.
            If xInfo.IsPK Then
                xColPK.Add(pColChamps.Item(xI))
            End If
            If xI <> pColChamps.Count Then xCommand = xCommand & ","
        Next xI

        ' The constraint is added only when at least one field is flagged as a key. It follows the
        ' last column after a comma, and the statement closes with ");".
        If xColPK.Count > 0 Then
            Dim xChampsPK As New Collection
            Dim xPK As ModStructure.Struct_InfoChamps
            For Each xPK In xColPK
                xChampsPK.Add(xPK.Champs)
            Next
            ' Only the first key field's PK_NAME is used; PK_NAME values on the other key fields
            ' are ignored.
            xCommand = xCommand & "," & CONSTRAINT_PK_ADD(CType(xColPK.Item(1), ModStructure.Struct_InfoChamps).PK_NAME, xChampsPK, pTypeBase)
        End If
        xCommand = xCommand & ");"
        Return xCommand
    End Function
#End Region
#Region "Drop Table"
    ''' <summary>
    ''' Without a database kind, Aucun is used, so the table name goes out unwrapped.
    ''' </summary>
    Function TABLE_DROP(ByVal pTable As String) As String
        Return TABLE_DROP(pTable, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Aucun)
    End Function
    'Retoune la commande pour destruction de la table
    Function TABLE_DROP(ByVal pTable As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return "DROP TABLE " & NameNorm(pTable, pTypeBase)
    End Function
#End Region

    ''' <summary>
    ''' The constraint name comes from PrimaryKey_Name. For example, table "Clients" with columns
    ''' "Id" and "Site" gives CONSTRAINT_PK_IN_Clients_Id_Site.
    ''' </summary>
    Function TABLE_PK_Add(ByVal pTable As String, ByVal pColChamps As Collection, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return TABLE_PK_Add(pTable, pColChamps, pTypeBase, PrimaryKey_Name(pTable, pColChamps))
    End Function
    Function TABLE_Champs_ADD(ByVal pTable As String, ByVal pChamps As String, ByVal pChampsType As String) As String
        Return TABLE_Champs_ADD(pTable, pChamps, pChampsType, 0, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Aucun)

    End Function
    Function TABLE_Champs_ADD(ByVal pTable As String, ByVal pChamps As String, ByVal pChampsType As String, ByVal pChampsLen As Long) As String
        Return TABLE_Champs_ADD(pTable, pChamps, pChampsType, pChampsLen, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Aucun)
    End Function
    ''' <summary>
    ''' A length is appended only when it is positive and the raw label is not "OuiNon" in any
    ''' letter case. For example, ("T", "Nom", "Texte", 50) under Aucun gives "ALTER TABLE T ADD
    ''' COLUMN Nom TEXT(50)". The type does not go through Champs_TypeDonne, so no SQL Server
    ''' brackets are added. Because And evaluates both sides, pChampsType must not be Nothing even
    ''' when the length is 0.
    ''' </summary>
    Function TABLE_Champs_ADD(ByVal pTable As String, ByVal pChamps As String, ByVal pChampsType As String, ByVal pChampsLen As Long, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim xChampsType As String = TypeDonner_ToSqlAnsi(pChampsType)
        If pChampsLen > 0 And pChampsType.ToLower <> "ouinon" Then xChampsType = xChampsType & "(" & pChampsLen & ")"
        TABLE_Champs_ADD = "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " " & "ADD COLUMN " & NameNorm(pChamps, pTypeBase) & " " & xChampsType
    End Function
    Function TABLE_Champs_DROP(ByVal pTable As String, ByVal pChamps As String) As String
        Return TABLE_Champs_DROP(pTable, pChamps, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Aucun)
    End Function
    Function TABLE_Champs_DROP(ByVal pTable As String, ByVal pChamps As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        TABLE_Champs_DROP = "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " DROP COLUMN " & NameNorm(pChamps, pTypeBase)
    End Function
    Function TABLE_Champs_ALTER(ByVal pTable As String, ByVal pChamps As String, ByVal pChampsType As String, ByVal pChampsLen As Long) As String
        Return TABLE_Champs_ALTER(pTable, pChamps, pChampsType, pChampsLen, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Aucun)
    End Function
    ''' <summary>
    ''' Applies the same length rule as TABLE_Champs_ADD, but emits ALTER COLUMN instead of ADD
    ''' COLUMN.
    ''' </summary>
    Function TABLE_Champs_ALTER(ByVal pTable As String, ByVal pChamps As String, ByVal pChampsType As String, ByVal pChampsLen As Long, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Dim xChampsType As String = TypeDonner_ToSqlAnsi(pChampsType)
        If pChampsLen > 0 And pChampsType.ToLower <> "ouinon" Then xChampsType = xChampsType & "(" & pChampsLen & ")"
        TABLE_Champs_ALTER = "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " ALTER COLUMN " & NameNorm(pChamps, pTypeBase) & " " & xChampsType
    End Function
#Region "PK"
    Function TABLE_PK_Add(ByVal pTable As String, ByVal pColChamps As Collection, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne, ByVal pConstrainName As String) As String
        Dim xCommand As String
        ' xCommand starts as Nothing, which concatenation treats as empty, so the result is simply
        ' the ALTER TABLE text followed by the PK clause.
        xCommand = xCommand & "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " ADD " & PK(pColChamps, pTypeBase, pConstrainName)
        Return xCommand
    End Function
    Function TABLE_PK_Add(ByVal pTable As String, ByVal pChamps As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne, ByVal pConstrainName As String) As String
        Dim xCollChamps As New Collection
        xCollChamps.Add(pChamps)
        TABLE_PK_Add = TABLE_PK_Add(pTable, xCollChamps, pTypeBase, pConstrainName)
        xCollChamps = Nothing
    End Function
    ''' <summary>
    ''' Joins the raw, unwrapped column names with "_" after "CONSTRAINT_PK_IN_" and the table name.
    ''' An empty collection leaves a trailing "_", as in CONSTRAINT_PK_IN_T_.
    ''' </summary>
    Private Function PrimaryKey_Name(ByVal pTable As String, ByVal pColChamps As Collection) As String
        Dim I As Integer
        Dim xChamps As String
        For I = 1 To pColChamps.Count
            xChamps = xChamps + pColChamps.Item(I)
            If I <> pColChamps.Count Then xChamps = xChamps & "_"
        Next I
        PrimaryKey_Name = "CONSTRAINT_PK_IN_" & pTable & "_" & xChamps
    End Function
    Private Function PrimaryKey_Name(ByVal pTable As String, ByVal pChamps As String) As String
        Dim xColChamps As New Collection
        xColChamps.Add(pChamps)
        PrimaryKey_Name = PrimaryKey_Name(pTable, xColChamps)
        xColChamps = Nothing
    End Function
    Function PK(ByVal pTable As String, ByVal pChamps As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return PK(pChamps, pTypeBase, PrimaryKey_Name(pTable, pChamps))
    End Function
    Function PK(ByVal pChamps As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne, ByVal pConstrainName As String) As String
        Dim xColChamps As New Collection
        xColChamps.Add(pChamps)
        PK = PK(xColChamps, pTypeBase, pConstrainName)
        xColChamps = Nothing
    End Function
    ''' <summary>
    ''' Column names are wrapped by NameNorm, but the constraint name is inserted exactly as given.
    ''' </summary>
    Function PK(ByVal pColChamps As Collection, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne, ByVal pConstrainName As String) As String
        Dim xCommand As String = ""
        Dim I As Integer
        For I = 1 To pColChamps.Count
            xCommand = xCommand & NameNorm(CStr(pColChamps(I)), pTypeBase)
            If I <> pColChamps.Count Then xCommand = xCommand & ","
        Next I
        PK = "CONSTRAINT " & pConstrainName & " PRIMARY KEY (" & xCommand & ")"
    End Function
#End Region
#Region "PF"
    Function FK(ByVal pTableFK As String, ByVal pChampsFK As String, ByVal pTablePK As String, ByVal pChampsPK As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String

    End Function
#End Region
#Region "Drop PK"
    ''' <summary>
    ''' No constraint name is needed here, because the statement removes whichever primary key the
    ''' table has.
    ''' </summary>
    Function PK_DROP(ByVal pTable As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " DROP PRIMARY KEY"
    End Function
#End Region
#Region "Drop FK"
    Function FK_DROP(ByVal pTable As String, ByVal pForeignKey_Name As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return "ALTER TABLE " & NameNorm(pTable, pTypeBase) & " DROP FOREIGN KEY " & NameNorm(pForeignKey_Name, pTypeBase)
    End Function
#End Region
    ''' <summary>
    ''' Short form: nullable is passed as False, so the text always ends with NOT NULL, and no
    ''' UNIQUE is added.
    ''' </summary>
    Public Function Champs_Nom_TypeDonner(ByVal pNom As String, ByVal pType As String, ByVal pLen As Long, ByVal pTypebase As ModgenBD.EnumTypeBaseDonne) As String
        Return Champs_Nom_TypeDonner(pNom, pType, pLen, False, False, False, pTypebase)
    End Function
    ''' <summary>
    ''' The key flag does not change the column text; primary keys are declared separately through a
    ''' constraint clause.
    ''' </summary>
    Public Function Champs_Nom_TypeDonner(ByVal pNom As String, ByVal pType As String, ByVal pLen As Long, ByVal pIsPk As Boolean, ByVal pNullable As Boolean, ByVal pUnique As Boolean, ByVal pTypebase As ModgenBD.EnumTypeBaseDonne) As String
        Dim xCommand As String = NameNorm(pNom, pTypebase)
        xCommand += " " & Champs_TypeDonne(pType, pLen, pTypebase)
        If pUnique Then xCommand = xCommand & " UNIQUE"
        If pNullable = False Then
            xCommand = xCommand & " NOT NULL"
        End If
        Return xCommand
    End Function
    ''' <summary>
    ''' Only Access, SQL Server and MySql have cases here. For any other kind, such as Aucun, the
    ''' function returns Nothing, and the caller's text ends with the name and a space. For example,
    ''' ("INTEGER", 0, SQL Server) gives "[INTEGER]", and ("TEXT", 50, MySql) gives "TEXT(50)".
    ''' </summary>
    Public Function Champs_TypeDonne(ByVal pType As String, ByVal pLen As Long, ByVal pTypebase As ModgenBD.EnumTypeBaseDonne) As String
        Select Case pTypebase
            Case ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access
                Champs_TypeDonne = pType
                If pLen > 0 Then Champs_TypeDonne &= "(" & pLen & ")"
            Case ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_SQLServeur
                Champs_TypeDonne = "[" & pType & "]"
                If pLen > 0 Then Champs_TypeDonne &= "(" & pLen & ")"
            Case ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_MySql
                Champs_TypeDonne = pType
                If pLen > 0 Then Champs_TypeDonne &= "(" & pLen & ")"
        End Select
    End Function
    Public Function TypeDonner_ToSqlAnsi(ByVal pTypeDonner As String) As String
        ' Before matching, the label loses backslashes, spaces, "°" and "/", has è and é turned
        ' into e, and is lowercased. So "Entier long" maps to INTEGER, "Date/Heure" to DATETIME
        ' and "N° de réplication" to UNIQUEIDENTIFIER. An unknown label is returned exactly as
        ' passed, not in normalized form.
        Select Case pTypeDonner.Replace("\", "").Replace("è", "e").Replace("é", "e").Replace(" ", "").Replace("°", "").Replace("/", "").ToLower.Trim
            Case "texte".ToLower : Return "TEXT"
            Case "Memo".ToLower : Return "TEXT"
            Case "Octet".ToLower : Return "TINYINT"
            Case "Entier".ToLower : Return "SMALLINT"
            Case "Entierlong".ToLower : Return "INTEGER"
            Case "Reelsimple".ToLower : Return "REAL"
            Case "Reeldouble".ToLower : Return "FLOAT"
            Case "Ndereplication".ToLower : Return "UNIQUEIDENTIFIER"
            Case "Decimal".ToLower : Return "DECIMAL"
            Case "DateHeure".ToLower : Return "DATETIME"
            Case "Monetaire".ToLower : Return "MONEY"
            Case "NumeroAuto".ToLower : Return "COUNTER"
            Case "OuiNon".ToLower : Return "BIT"
            Case "ObjetOLE".ToLower : Return "OLEOBJECT"
            Case "Lienhypertexte".ToLower : Return "TEXT"
            Case Else : Return pTypeDonner
        End Select
    End Function

    Public Function SQL_CREATE_TABLE(ByVal pTable As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        ' The name given to TABLE_CREATE goes through RObjectDBEntoureNO, while InfoChamps
        ' receives the original pTable.
        Dim xTable As String = CStr(pStructure.nsBDStructure.nsFunction.RObjectDBEntoureNO(pTable, pTypeBase))
        Dim xColChamps As Collection = ModStructure.InfoChamps(pTable)
        SQL_CREATE_TABLE = TABLE_CREATE(xTable, xColChamps, pTypeBase)
        xColChamps = Nothing
    End Function
    ''' <summary>
    ''' The enum value is turned into a table name with EnumToString, then follows the string
    ''' overload.
    ''' </summary>
    Public Function SQL_CREATE_TABLE(ByVal pTable As EnumTables, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
        Return SQL_CREATE_TABLE(pStructure.nsBDStructure.Tables.ModFunction.EnumToString(pTable), pTypeBase)
    End Function

End Module
End Namespace
