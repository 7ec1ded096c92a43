' Holds a hard-coded model of the expected database schema and compares it with the live database,
' read through a ClassBaseDonnerStructure. The model covers three tables (TBL_FK, TBL_PK and
' TBL_TypeDonner) with their columns, primary key, foreign key and indexes. Connexion must run
' first to create that reader. Verification then rebuilds the module-level difference lists, both
' as readable strings and as Struct_Modification records in lColModification, and the Affiche
' overloads only display what the last Verification left there. Sql_UpdateDataBase walks the
' modification kinds in a fixed order, re-running Verification before each kind and joining the
' SQL each record yields, optionally executing it.
Namespace nsStructure
    ''' <summary>
    ''' A Module's fields are shared by the whole program, so there is a single comparison state at
    ''' a time. Any call to Verification, from anywhere, replaces what Affiche and
    ''' Sql_UpdateDataBase_ALL read afterwards.
    ''' </summary>
    Friend Module ModStructure

        ''' <summary>
        ''' Live-database reader created by Connexion. Verification reads tables, columns, keys and
        ''' indexes through it, so it stays Nothing, and Verification fails, until Connexion has
        ''' been called. Each Connexion call replaces it with a new instance.
        ''' </summary>
        Private lStructureBD As ClassBaseDonnerStructure
        ''' <summary>
        ''' Readable difference lists filled by Verification and shown by Affiche. Entries are
        ''' "Table.Column" text; the type and length lists append "|old=&gt;new", e.g.
        ''' "TBL_TypeDonner.Nom|100=&gt;255". They are Nothing until the first Verification, so
        ''' Affiche needs that call first.
        ''' </summary>
        Private lColChamps_Ajouter As Collection
        Private lColChamps_ModifierType As Collection
        Private lColChamps_ModifierLongueur As Collection
        Private lColChamps_Supprimer As Collection
        ''' <summary>
        ''' The table lists hold Struct_Table items, not strings. After Verification they are the
        ''' very collections left over from the live and model lists once matching tables were taken
        ''' out, so later removals from them also change what Affiche shows.
        ''' </summary>
        Private lColTable_Ajouter As Collection
        Private lColtable_Supprimer As Collection
        ''' <summary>
        ''' Backing value for SleepInterval. It starts at 0, which the getter lifts to 250.
        ''' </summary>
        Private mvarSleepInterval As Integer
        ''' <summary>
        ''' Struct_Modification records built by Verification, one per detected difference.
        ''' Affiche(ListView) displays them and Sql_UpdateDataBase_ALL turns them into SQL. The
        ''' field is replaced by a new collection on every Verification, so a reference taken
        ''' earlier keeps pointing at the old results.
        ''' </summary>
        Public lColModification As Collection

        ''' <summary>
        ''' Converts the enum to its table name with EnumToString and delegates, so enum and string
        ''' callers get identical results.
        ''' </summary>
        Public Function InfoChamps(ByVal pTable As EnumTables) As Collection
            Return InfoChamps(pStructure.nsBDStructure.Tables.ModFunction.EnumToString(pTable))
        End Function
        ''' <summary>
        ''' Builds one Struct_InfoChamps per model column of the table, in the order Champs lists
        ''' them, e.g. 4 entries for TBL_FK. A table unknown to the model gives an empty collection,
        ''' because Champs then returns no names.
        ''' </summary>
        Public Function InfoChamps(ByVal pTable As String) As Collection
            Dim lChamps As Collection, lColInfo As New Collection
            Dim l As Integer
            lChamps = Champs(pTable)
            For l = 1 To lChamps.Count
                lColInfo.Add(InfoChamps(pTable, lChamps(l)))
            Next
            lChamps = Nothing
            Return lColInfo
        End Function

        ''' <summary>
        ''' Looks up the model's description of one column. Both names first go through
        ''' RObjectDBEntoureNO with the current ModgenBD.TypeBase and are then matched in lower
        ''' case, so "tbl_pk"/"ID" and "TBL_PK"/"id" find the same entry. The returned Table and
        ''' Champs fields carry the model's own spelling, not the caller's.
        ''' </summary>
        Public Function InfoChamps(ByVal pTable As String, ByVal pChamps As String) As Struct_InfoChamps
            Dim lInfo As Struct_InfoChamps
            pTable = pStructure.nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(pTable, ModgenBD.TypeBase)
            pChamps = nsFunction.ModFonction.RObjectDBEntoureNO(pChamps, ModgenBD.TypeBase)
            ' When the table or column is not in the model, no Case returns and the final Return
            ' hands back an unset structure: strings Nothing, IsPK and IsFK False, SQL_MaxLen 0.
            ' Verification relies on this, for example treating a live primary key on an unknown
            ' column as one to delete.
            Select Case pTable.ToLower
                Case "tbl_fk"
                    '    ID	            Long Entier
                    '    ID_PK	        Long Entier
                    '    Libelle	    Texte (50)
                    '    Description	Texte (50)

                    Select Case pChamps.ToLower
                        ' Every case fills two parallel descriptions. TypeDonnerADO with
                        ' LongeurMax is compared against the live DATA_TYPE and
                        ' CHARACTER_MAXIMUM_LENGTH for the text lists. SQL_TypeLibelle with
                        ' SQL_MaxLen is compared against the live SQL_TypeLibelle and SQL_MaxLen
                        ' to create ColumnModifiedType and ColumnModifiedLen records. Changing one
                        ' pair without the other makes the two reports disagree.
                        Case "id"
                            lInfo.Table = "TBL_FK"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "ID"
                            lInfo.TypeDonnerADO = "3"
                            lInfo.TypeDonnerVB = "Long"
                            ' TypeDonnerSQL drives IsNumeric on the structure: Numeric_SansPoint
                            ' and Numeric_Point count as numeric, Chaine_Cote and Date_Diese do
                            ' not.
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint

                            lInfo.IsPK = True
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "Entier long"
                            ' IsNullable is set True in every case here, including primary-key
                            ' columns. Verification never compares it with the live database.
                            lInfo.IsNullable = True

                            ' PK_NAME must match the live primary key's name, compared trimmed and
                            ' case-insensitively. A live key with another name on this column
                            ' yields PK_ModifiedName, and a missing one yields PK_Add under this
                            ' name.
                            lInfo.PK_NAME = "PrimaryKey"
                            lInfo.FK_NAME = ""
                            Return lInfo

                        Case "id_pk"
                            lInfo.Table = "TBL_FK"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "ID_PK"
                            lInfo.TypeDonnerADO = "3"
                            lInfo.TypeDonnerVB = "Long"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint

                            lInfo.IsPK = False
                            ' IsFK with FK_Table and FK_Champs drives FK_Add. When the live
                            ' database has no foreign key on TBL_FK.ID_PK, Verification records
                            ' TBL_PK.ID as the referenced side. These values must stay consistent
                            ' with InfoFK and with the TBL_PK case below.
                            lInfo.IsFK = True
                            lInfo.FK_Table = "TBL_PK"
                            lInfo.FK_Champs = "ID"

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "Entier long"
                            lInfo.IsNullable = True

                            ' PK_NAME is set on this foreign-key column too, and Verification
                            ' copies it into the PK_Name of an FK_Add record. IsPK stays False, so
                            ' the column takes no part in the primary-key checks.
                            lInfo.PK_NAME = "PrimaryKey"
                            ' FK_NAME is compared, trimmed and case-insensitively, with the live
                            ' foreign key on this column; a different name yields FK_ModifiedName.
                            ' The same name appears in InfoFK and as an index name in InfoIndex.
                            lInfo.FK_NAME = "TBL_PKTBL_FK"
                            Return lInfo

                        Case "libelle"
                            lInfo.Table = "TBL_FK"
                            lInfo.Description = ""
                            ' Text columns keep LongeurMax and SQL_MaxLen equal. A live Texte
                            ' column of length 100 here would produce ColumnModifiedLen with
                            ' Len_Old 100 and Len_New 50.
                            lInfo.LongeurMax = 50
                            lInfo.Champs = "Libelle"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 50
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        Case "description"
                            lInfo.Table = "TBL_FK"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 50
                            lInfo.Champs = "Description"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 50
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                    End Select

                ' TBL_PK repeats TBL_FK's columns without ID_PK. Its ID is the column that
                ' TBL_FK.ID_PK references.
                Case "tbl_pk"
                    '    ID	            Long Entier
                    '    Libelle	    Texte (50)
                    '    Description	Texte (50)

                    Select Case pChamps.ToLower
                        Case "id"
                            lInfo.Table = "TBL_PK"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "ID"
                            lInfo.TypeDonnerADO = "3"
                            lInfo.TypeDonnerVB = "Long"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint

                            lInfo.IsPK = True
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "Entier long"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = "PrimaryKey"
                            lInfo.FK_NAME = ""
                            Return lInfo

                        Case "libelle"
                            lInfo.Table = "TBL_PK"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 50
                            lInfo.Champs = "Libelle"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 50
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        Case "description"
                            lInfo.Table = "TBL_PK"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 50
                            lInfo.Champs = "Description"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 50
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True


                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                    End Select

                ' This table holds one column per type family the model knows: text of two
                ' lengths, long, date, double, memo and byte.
                Case "tbl_typedonner"
                    '    ID	                Texte (50)
                    '    Nom	            Texte (255)
                    '    Prenom         	Texte (255)
                    '    Ages	            Long Entier
                    '    DateNaissance	    Date/Heure
                    '    ChampsLongeur50	Texte (50)
                    '    ChampsReelDouble	Double
                    '    ChampsMemo	        Memo
                    '    ChampsOctet        	Octet

                    Select Case pChamps.ToLower
                        ' Unlike the other two tables, the primary key here is a 50-character text
                        ' column, so its SQL family is Chaine_Cote and IsNumeric returns False for
                        ' it.
                        Case "id"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 50
                            lInfo.Champs = "ID"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = True
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 50
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = "PrimaryKey"
                            lInfo.FK_NAME = ""
                            Return lInfo
                        Case "nom"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 255
                            lInfo.Champs = "Nom"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 255
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo
                        Case "prenom"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 255
                            lInfo.Champs = "Prenom"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 255
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        Case "ages"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "Ages"
                            lInfo.TypeDonnerADO = "3"
                            lInfo.TypeDonnerVB = "Long"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "Entier long"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        ' The only date column in the model, and the only case using Date_Diese
                        ' and the SQL_TypeLibelle "DateHeure".
                        Case "datenaissance"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "DateNaissance"
                            lInfo.TypeDonnerADO = "7"
                            lInfo.TypeDonnerVB = "Date"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Date_Diese

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "DateHeure"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        Case "champslongeur50"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 50
                            lInfo.Champs = "ChampsLongeur50"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 50
                            lInfo.SQL_TypeLibelle = "Texte"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        ' The only column using Numeric_Point. The whole-number columns use
                        ' Numeric_SansPoint instead.
                        Case "champsreeldouble"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "ChampsReelDouble"
                            lInfo.TypeDonnerADO = "5"
                            lInfo.TypeDonnerVB = "Double"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_Point

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "Réel double"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        ' Shares ADO code "130" with the text columns, so the text-list check can
                        ' only tell it apart through LongeurMax (0 here, against 50 or 255 for
                        ' text). The record check separates it through SQL_TypeLibelle "Mémo" and
                        ' SQL_MaxLen 0.
                        Case "champsmemo"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "ChampsMemo"
                            lInfo.TypeDonnerADO = "130"
                            lInfo.TypeDonnerVB = "String"
                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Chaine_Cote

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "Mémo"
                            lInfo.IsNullable = True

                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                        ' The one Byte column. It has its own ADO code and SQL_TypeLibelle "Octet"
                        ' but shares Numeric_SansPoint, so IsNumeric is True for it.
                        Case "champsoctet"
                            lInfo.Table = "TBL_TypeDonner"
                            lInfo.Description = ""
                            lInfo.LongeurMax = 0
                            lInfo.Champs = "ChampsOctet"
                            lInfo.TypeDonnerADO = "17"
                            lInfo.TypeDonnerVB = "Byte"

                            lInfo.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint

                            lInfo.IsPK = False
                            lInfo.IsFK = False
                            lInfo.FK_Table = ""
                            lInfo.FK_Champs = ""

                            lInfo.SQL_MaxLen = 0
                            lInfo.SQL_TypeLibelle = "Octet"
                            lInfo.IsNullable = True


                            lInfo.PK_NAME = ""
                            lInfo.FK_NAME = ""
                            Return lInfo

                    End Select
            End Select
            Return lInfo
        End Function

        '-- info de la PK Primary key
        Public Function InfoPK(ByVal pTable As String, ByVal pPrimaryKeyName As String) As Collection
            Return InfoPK(pTable, pPrimaryKeyName, False)
        End Function
        Public Function InfoPK() As Collection
            Return InfoPK("", "", False)
        End Function
        ''' <summary>
        ''' Filters a fixed list of five primary-key rows: the two Access system tables plus the
        ''' three model tables. A row is added when table and key name both equal the arguments
        ''' under VB's = string comparison, or when both arguments are empty, which returns all
        ''' five. lTest is always True, so pPremier has no effect on this list.
        ''' </summary>
        Public Function InfoPK(ByVal pTable As String, ByVal pPrimaryKeyName As String, ByVal pPremier As Boolean) As Collection
            Dim lResultat As New Collection
            Dim lStruct As Struct_PrimaryKey
            Dim lTest As Boolean = True

            '    PK_NAME	    TABLE_NAME	    COLUMN_NAME

            lStruct.COLUMN_NAME = "ID" : lStruct.PK_NAME = "AOIndex" : lStruct.TABLE_NAME = "MSysAccessObjects"
            ' VB gives And precedence over Or, so the test reads (both names match And pPremier
            ' clause) Or (both arguments empty). Example: InfoPK("TBL_FK", "PrimaryKey") returns
            ' one row. InfoPK("TBL_FK", "") returns none, because a single empty argument is not a
            ' wildcard.
            If (pTable = lStruct.TABLE_NAME And pPrimaryKeyName = lStruct.PK_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pPrimaryKeyName = "") Then lResultat.Add(lStruct)
            lStruct.COLUMN_NAME = "Id" : lStruct.PK_NAME = "Id" : lStruct.TABLE_NAME = "MSysAccessXML"
            If (pTable = lStruct.TABLE_NAME And pPrimaryKeyName = lStruct.PK_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pPrimaryKeyName = "") Then lResultat.Add(lStruct)
            lStruct.COLUMN_NAME = "ID" : lStruct.PK_NAME = "PrimaryKey" : lStruct.TABLE_NAME = "TBL_FK"
            If (pTable = lStruct.TABLE_NAME And pPrimaryKeyName = lStruct.PK_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pPrimaryKeyName = "") Then lResultat.Add(lStruct)
            lStruct.COLUMN_NAME = "ID" : lStruct.PK_NAME = "PrimaryKey" : lStruct.TABLE_NAME = "TBL_PK"
            If (pTable = lStruct.TABLE_NAME And pPrimaryKeyName = lStruct.PK_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pPrimaryKeyName = "") Then lResultat.Add(lStruct)
            lStruct.COLUMN_NAME = "ID" : lStruct.PK_NAME = "PrimaryKey" : lStruct.TABLE_NAME = "TBL_TypeDonner"
            If (pTable = lStruct.TABLE_NAME And pPrimaryKeyName = lStruct.PK_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pPrimaryKeyName = "") Then lResultat.Add(lStruct)

            Return lResultat
        End Function

        '-- info de la FK Clef Etrangere
        Public Function InfoFK() As Collection
            ' Returns the model's single foreign key, TBL_FK.ID_PK referencing TBL_PK.ID. Its
            ' names must agree with what InfoChamps gives for those two columns.
            Dim lCol As New Collection
            Dim lInfo As Struct_ForeignKey

            lInfo.FK_COLUMN_NAME = "ID_PK"
            lInfo.FK_NAME = "TBL_PKTBL_FK"
            lInfo.FK_TABLE_NAME = "TBL_FK"
            lInfo.PK_COLUMN_NAME = "ID"
            lInfo.PK_NAME = "PrimaryKey"
            lInfo.PK_TABLE_NAME = "TBL_PK"

            lCol.Add(lInfo)

            Return lCol
        End Function

        '-- info des Index
        Public Function InfoIndex() As Collection
            Return InfoIndex("", "", False)
        End Function
        ''' <summary>
        ''' Filters the model's index rows, one row per indexed column, with the same rule as
        ''' InfoPK: exact table and index name, or both arguments empty for all 14 rows. Rows tested
        ''' with lTestFAUX are the second column of a two-column index. They are kept only when
        ''' pPremier is False, so pPremier True asks for just the first column of each index.
        ''' </summary>
        Public Function InfoIndex(ByVal pTable As String, ByVal pIndexName As String, ByVal pPremier As Boolean) As Collection
            Dim lResultat As New Collection
            Dim lIndex As Struct_Index
            Dim lTest As Boolean = True, lTestFAUX As Boolean = False

            ' First row: the Access system-table index. Verification discards rows of tables
            ' listed by TablesIgnorer before comparing, so the system rows only reach direct
            ' callers of InfoIndex.
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "5" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "AOIndex" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "1"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = True : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "MSysAccessObjects" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)

            '-- MSysAccessXML ---
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "Id" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "Id" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "1"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = True : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "MSysAccessXML" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)

            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ObjectGuid" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ObjectGuidProperty" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "MSysAccessXML" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "Property" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ObjectGuidProperty" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 2 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "MSysAccessXML" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            ' lTestFAUX makes this second-column row depend on pPremier being False. Example:
            ' InfoIndex("MSysAccessXML", "ObjectGuidProperty", True) returns only the ObjectGuid
            ' row, while passing False returns both the ObjectGuid and Property rows.
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTestFAUX) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)

            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ObjectName" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ObjectNameProperty" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "MSysAccessXML" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "Property" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ObjectNameProperty" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 2 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "MSysAccessXML" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTestFAUX) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)

            '-- TBL_FK --
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            ' Each model table has a unique PrimaryKey index on ID and, further down, a separate
            ' non-unique index named ID on the same column. Verification compares these as two
            ' distinct rows.
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "PrimaryKey" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "1"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = True : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_FK" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)
            '-- TBL_PK --
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "PrimaryKey" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "1"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = True : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_PK" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)
            '-- TBL_TypeDonner --
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "PrimaryKey" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "1"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = True : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_TypeDonner" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = True
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)

            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ID" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_FK" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = False
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ID" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_PK" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = False
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ID" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_TypeDonner" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = False
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)

            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID_PK" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            ' TBL_FK.ID_PK carries two index rows, ID_PK and TBL_PKTBL_FK; the latter has the same
            ' name as the foreign key in InfoFK.
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "ID_PK" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_FK" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = False
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)
            lIndex.AUTO_UPDATE = True : lIndex.CARDINALITY = "0" : lIndex.CLUSTERED = False : lIndex.COLLATION = "1"
            lIndex.COLUMN_GUID = "" : lIndex.COLUMN_NAME = "ID_PK" : lIndex.COLUMN_PROPID = "" : lIndex.FILL_FACTOR = "100"
            lIndex.FILTER_CONDITION = "" : lIndex.INDEX_CATALOG = "" : lIndex.INDEX_NAME = "TBL_PKTBL_FK" : lIndex.INDEX_SCHEMA = ""
            lIndex.INITIAL_SIZE = "4096" : lIndex.INTEGRATED = True : lIndex.NULL_COLLATION = "4" : lIndex.NULLS = "0"
            lIndex.ORDINAL_POSITION = 1 : lIndex.PAGES = "1" : lIndex.PRIMARY_KEY = False : lIndex.SORT_BOOKMARKS = False
            lIndex.TABLE_CATALOG = "" : lIndex.TABLE_NAME = "TBL_FK" : lIndex.TABLE_SCHEMA = "" : lIndex.TYPE = "1"
            lIndex.UNIQUE = False
            If (pTable = lIndex.TABLE_NAME And pIndexName = lIndex.INDEX_NAME) And ((pPremier And lTest) Or (Not pPremier)) Or (pTable = "" And pIndexName = "") Then lResultat.Add(lIndex)

            ' With both filters empty this holds 14 rows. After Verification drops the six rows of
            ' ignored system tables, 8 remain for the three model tables.
            Return lResultat
        End Function

        '-- info des Table
        Public Function Tables() As Collection
            Return Tables(False)
        End Function
        ''' <summary>
        ''' The model's table list, always in the order TBL_FK, TBL_PK, TBL_TypeDonner. pReturnType
        ''' False yields plain names. True yields Struct_Table items with TABLE_TYPE "TABLE", the
        ''' form that Verification and Table_Type read.
        ''' </summary>
        Public Function Tables(ByVal pReturnType As Boolean) As Collection
            Dim lCol As New Collection, lInfo As Struct_Table
            If Not pReturnType Then
                lCol.Add("TBL_FK")
                lCol.Add("TBL_PK")
                lCol.Add("TBL_TypeDonner")
            Else
                lInfo.TABLE_NAME = "TBL_FK" : lInfo.TABLE_TYPE = "TABLE" : lCol.Add(lInfo)
                lInfo.TABLE_NAME = "TBL_PK" : lInfo.TABLE_TYPE = "TABLE" : lCol.Add(lInfo)
                lInfo.TABLE_NAME = "TBL_TypeDonner" : lInfo.TABLE_TYPE = "TABLE" : lCol.Add(lInfo)
            End If
            Return lCol
        End Function

        '-- info des champs d'une table
        Public Function Champs(ByVal pTable As String) As Collection
            Dim lCol As New Collection
            ' The name is lower-cased before RObjectDBEntoureNO and matched against lower-cased
            ' literals, so case does not matter. An unknown table falls through and returns an
            ' empty collection, which callers treat as a table with no model columns.
            Select Case pStructure.nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(pTable.ToLower, ModgenBD.TypeBase)
                Case "TBL_FK".ToLower
                    '    ID	            Long Entier
                    '    ID_PK	        Long Entier
                    '    Libelle	    Texte (50)
                    '    Description	Texte (50)
                    lCol.Add("ID")
                    lCol.Add("ID_PK")
                    lCol.Add("Libelle")
                    lCol.Add("Description")

                Case "TBL_PK".ToLower
                    '    ID	            Long Entier
                    '    Libelle	    Texte (50)
                    '    Description	Texte (50)

                    lCol.Add("ID")
                    lCol.Add("Libelle")
                    lCol.Add("Description")

                Case "TBL_TypeDonner".ToLower
                    '    ID	                Texte (50)
                    '    Nom	            Texte (255)
                    '    Prenom         	Texte (255)
                    '    Ages	            Long Entier
                    '    DateNaissance	    Date/Heure
                    '    ChampsLongeur50	Texte (50)
                    '    ChampsReelDouble	Double
                    '    ChampsMemo	        Memo
                    '    ChampsOctet        	Octet

                    lCol.Add("ID")
                    lCol.Add("Nom")
                    lCol.Add("Prenom")
                    lCol.Add("Ages")
                    lCol.Add("DateNaissance")
                    lCol.Add("ChampsLongeur50")
                    lCol.Add("ChampsReelDouble")
                    lCol.Add("ChampsMemo")
                    lCol.Add("ChampsOctet")

            End Select
            Return lCol
        End Function

        ''' <summary>
        ''' Looks the name up only in the model list from Tables(True), not in the live database,
        ''' using an exact = match after RObjectDBEntoureNO. A name the model lacks returns Aucun.
        ''' </summary>
        Public Function Table_Type(ByVal pTable As String) As enumTABLE_TYPE
            Dim lCol As Collection = Tables(True)
            Dim lResultat As enumTABLE_TYPE = enumTABLE_TYPE.Aucun
            pTable = pStructure.nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(pTable, ModgenBD.TypeBase)
            Dim lStruTable As Struct_Table
            For Each lStruTable In lCol
                If lStruTable.TABLE_NAME = pTable Then
                    lResultat = lStruTable.TABLE_TYPE_ToEnum()
                    Exit For
                End If
            Next
            lCol = Nothing
            Return lResultat
        End Function

        ''' <summary>
        ''' Because Table_Type only knows model tables, any name absent from the model gives Aucun
        ''' there and therefore False here.
        ''' </summary>
        Public Function IsView(ByVal pTable As String) As Boolean
            Return Table_Type(pTable) = enumTABLE_TYPE.VIEW
        End Function

        ''' <summary>
        ''' Compares trimmed, lower-cased names, so " msysobjects" matches MSysObjects. Verification
        ''' uses this to leave Access system tables out of table drops, key checks and index
        ''' comparison.
        ''' </summary>
        Public Function TablesIgnorer(ByVal pTable As String) As Boolean
            Dim lCol As Collection = TablesIgnorer()
            Dim l As Integer
            For l = 1 To lCol.Count
                If CStr(lCol(l)).Trim.ToLower = pTable.Trim.ToLower Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Tables that Verification leaves out of its reports. Adding a name here hides that table
        ''' wherever Verification consults this list.
        ''' </summary>
        Public Function TablesIgnorer() As Collection
            Dim lCol As New Collection
            lCol.Add("MSysAccessObjects")
            lCol.Add("MSysAccessXML")
            lCol.Add("MSysACEs")
            lCol.Add("MSysObjects")
            lCol.Add("MSysQueries")
            lCol.Add("MSysRelationships")
            Return lCol
        End Function

        ''' <summary>
        ''' Creates a fresh ClassBaseDonnerStructure and opens it with the given connection string
        ''' and provider, OLE DB by default. This must run before Verification or
        ''' Sql_UpdateDataBase, which read the live structure through it.
        ''' </summary>
        Public Function Connexion(ByVal pConnexionString As String, Optional ByVal pTypeProvider As Enum_TypeProviderConnexion = Enum_TypeProviderConnexion.Oledb)
            lStructureBD = New ClassBaseDonnerStructure
            lStructureBD.Connexion(pConnexionString, pTypeProvider)
        End Function


        ''' <summary>
        ''' Builds the SQL text without executing any of it.
        ''' </summary>
        Public Function Sql_UpdateDataBase(ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne, ByVal pTypeModification As EnumStructureModification) As String
            Return Sql_UpdateDataBase(pTypeBase, pTypeModification, False)
        End Function
        ''' <summary>
        ''' Produces the SQL for the selected modification kinds, one kind at a time in the order
        ''' set below. Before each kind it re-runs Verification. When pExecute is True, statements
        ''' already executed, such as dropped foreign keys, are therefore seen by the next
        ''' comparison rather than reported again. The return value joins the SQL of every selected
        ''' kind.
        ''' </summary>
        Public Function Sql_UpdateDataBase(ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne, ByVal pTypeModification As EnumStructureModification, ByVal pExecute As Boolean) As String
            Dim lCol As New Collection
            Dim lEnumStruct As EnumStructureModification
            Dim lSql As String = ""
            Dim m As Integer
            ' The order keeps dependencies straight. Keys, constraints, indexes and columns are
            ' dropped before tables are dropped or renamed. Tables and columns are added or
            ' altered before keys and indexes are created on them, and key renames come last.
            With lCol
                .Add(EnumStructureModification.FK_Delete)
                .Add(EnumStructureModification.PK_Delete)
                .Add(EnumStructureModification.ConstraintDelete)
                .Add(EnumStructureModification.IndexDelete)
                .Add(EnumStructureModification.ColumnDelete)

                .Add(EnumStructureModification.TableDelete)
                .Add(EnumStructureModification.TableRename)

                .Add(EnumStructureModification.ColumnRename)
                .Add(EnumStructureModification.TableAdd)

                .Add(EnumStructureModification.ColumnAdd)
                .Add(EnumStructureModification.ColumnModifiedLen)
                .Add(EnumStructureModification.ColumnModifiedType)


                .Add(EnumStructureModification.PK_Add)
                .Add(EnumStructureModification.FK_Add)
                .Add(EnumStructureModification.IndexAdd)
                .Add(EnumStructureModification.ConstraintAdd)
                .Add(EnumStructureModification.IndexModified)

                .Add(EnumStructureModification.PK_ModifiedName)
                .Add(EnumStructureModification.FK_ModifiedName)

            End With
            For m = 1 To lCol.Count
                lEnumStruct = lCol(m)
                ' A kind runs when All is requested or when every bit of that kind is set in
                ' pTypeModification. If the members are distinct bits, passing TableAdd Or
                ' ColumnAdd runs exactly those two steps, in this list's order regardless of how
                ' the mask was written.
                If pTypeModification = EnumStructureModification.All Or (pTypeModification And lEnumStruct) = lEnumStruct Then
                    ' Each selected step waits SleepInterval (at least 250 ms) with Windows
                    ' message pumping around it, then rebuilds the difference lists. With All, 19
                    ' steps plus the final wait give at least 20 × 250 = 5000 ms of sleeping.
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(SleepInterval)
                    Application.DoEvents()
                    Verification()
                    Application.DoEvents()
                    ' Only this single kind is passed on, not the caller's mask, so each call
                    ' collects just the records of one step.
                    lSql &= Sql_UpdateDataBase_ALL(pTypeBase, lEnumStruct, pExecute)
                End If
            Next
            lCol = Nothing
            ' A last pause after the loop. It runs even when no kind was selected, so every call
            ' takes at least SleepInterval.
            System.Threading.Thread.Sleep(SleepInterval)
            Return lSql
        End Function

        ''' <summary>
        ''' The pause Sql_UpdateDataBase uses between steps. A read never returns less than 250:
        ''' setting 100 and reading back gives 250, and the getter also stores that 250.
        ''' </summary>
        Public Property SleepInterval() As Integer
            Get
                If mvarSleepInterval < 250 Then mvarSleepInterval = 250
                SleepInterval = mvarSleepInterval
            End Get
            Set(ByVal Value As Integer)
                mvarSleepInterval = Value
            End Set
        End Property

        ''' <summary>
        ''' Walks the current lColModification in insertion order and keeps the records whose kind
        ''' matches, or all records for All. Each record's SQL for pTypeBase is appended. With
        ''' pExecute, each non-blank statement is executed at once; nothing here catches errors, so
        ''' when a later statement raises, the earlier ones have already been applied.
        ''' </summary>
        Private Function Sql_UpdateDataBase_ALL(ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne, ByVal pTypeModification As EnumStructureModification, ByVal pExecute As Boolean) As String
            Dim l As Integer
            Dim lSql As String, lSqlTemp As String, lStru As Struct_Modification
            For l = 1 To lColModification.Count
                lStru = lColModification(l)
                If pTypeModification = EnumStructureModification.All Or (pTypeModification And lStru.StructModifiedType) = lStru.StructModifiedType Then
                    lSqlTemp = lStru.SQL(pTypeBase)
                    ' Every fragment is preceded by vbCrLf, so the result starts with a line
                    ' break, and a record with empty SQL still adds an empty line.
                    lSql &= vbCrLf & lSqlTemp
                    If pExecute And Not lSqlTemp.Trim = "" Then ModgenBD.clBaseDonne.Execute(lSqlTemp)
                End If
            Next
            Return lSql
        End Function


        ''' <summary>
        ''' French label for each single kind. A value that matches no Case, such as a combination
        ''' of kinds other than All, gives an empty string.
        ''' </summary>
        Private Function EnumStructureModification_ToString(ByVal pEnum As EnumStructureModification) As String
            Dim lResultat As String = ""
            Select Case pEnum
                Case EnumStructureModification.All
                    lResultat = "Toute les Modifications"

                Case EnumStructureModification.TableAdd
                    lResultat = "Table Ajoutée"
                Case EnumStructureModification.TableDelete
                    lResultat = "Table Supprimée"

                Case EnumStructureModification.ColumnAdd
                    lResultat = "Colonne Ajoutée"
                Case EnumStructureModification.ColumnDelete
                    lResultat = "Colonne Supprimée"
                Case EnumStructureModification.ColumnModifiedLen
                    lResultat = "Colonne Modification de Longueur"
                Case EnumStructureModification.ColumnModifiedType
                    lResultat = "Colonne Modificatio nde Type"

                Case EnumStructureModification.ConstraintAdd
                    lResultat = "Contrainte Ajoutée"
                Case EnumStructureModification.ConstraintDelete
                    lResultat = "Contrainte Supprimée"

                Case EnumStructureModification.ColumnRename
                    lResultat = "Colonne Renomée"
                Case EnumStructureModification.TableRename
                    lResultat = "Table Renomée"

                Case EnumStructureModification.PK_ModifiedName
                    lResultat = "Primary Key Modification de Nom"
                Case EnumStructureModification.FK_ModifiedName
                    lResultat = "Clef étrangère Modification de nom"

                Case EnumStructureModification.PK_Add
                    lResultat = "Primary Key Ajoutée"
                Case EnumStructureModification.PK_Delete
                    lResultat = "Primary Key Supprimée"

                Case EnumStructureModification.FK_Add
                    lResultat = "Clef étrangère Ajoutée"
                Case EnumStructureModification.FK_Delete
                    lResultat = "Clef étrangère Supprimée"

                Case EnumStructureModification.IndexAdd
                    lResultat = "Index Ajoutée"
                Case EnumStructureModification.IndexDelete
                    lResultat = "Index Supprimée"
                Case EnumStructureModification.IndexModified
                    lResultat = "Index modifiée"
            End Select
            Return lResultat
        End Function

        ''' <summary>
        ''' Writes the text difference lists to a ListBox under section headers: tables to add and
        ''' drop, then columns to add, with a type change, with a length change, and to drop. It
        ''' reads the module lists as the last Verification left them. Before any Verification they
        ''' are Nothing, and ColToListeBox fails on them.
        ''' </summary>
        Public Function Affiche(ByRef pList As ListBox)
            pList.Items.Add("")
            pList.Items.Add("==== Affiche les informations de modification de la base de donnÃƒÂ©e =======")

            pList.Items.Add("")
            pList.Items.Add("--- TABLE ---")


            pList.Items.Add("")
            pList.Items.Add("---- liste des Table a ajouter ----")
            ColToListeBox(lColTable_Ajouter, pList)

            pList.Items.Add("---- liste des table a Supprimer ----")
            ColToListeBox(lColtable_Supprimer, pList)

            pList.Items.Add("")
            pList.Items.Add("")

            pList.Items.Add("--- CHAMPS ---")


            pList.Items.Add("")
            pList.Items.Add("---- Liste des champs a Ajouter ----")
            ColToListeBox(lColChamps_Ajouter, pList)

            pList.Items.Add("---- liste des champs avec une modification de Type ----")
            ColToListeBox(lColChamps_ModifierType, pList)

            pList.Items.Add("---- Liste des champs avec une modification de Longeur ----")
            ColToListeBox(lColChamps_ModifierLongueur, pList)


            pList.Items.Add("---- Liste des champs a supprimer ----")
            ColToListeBox(lColChamps_Supprimer, pList)

            pList.Items.Add("")
            pList.Items.Add("=======================================================================")
            pList.Items.Add("")
        End Function
        ''' <summary>
        ''' Appends each item in collection order; Collection indexes start at 1.
        ''' </summary>
        Private Function ColToListeBox(ByRef pCol As Collection, ByRef pListBox As ListBox)
            Dim l As Integer
            For l = 1 To pCol.Count
                pListBox.Items.Add(pCol(l))
            Next
        End Function

        ''' <summary>
        ''' Console version of the ListBox overload, with the same sections and the same need for a
        ''' prior Verification.
        ''' </summary>
        Public Function Affiche()
            Console.WriteLine()
            Console.WriteLine("==== Affiche les informations de modification de la base de donnée =======")
            Console.WriteLine()
            Console.WriteLine("--- TABLE ---")
            Console.WriteLine()
            Console.WriteLine("---- liste des Table a ajouter ----")
            Console_WriteLine(lColTable_Ajouter)

            Console.WriteLine("---- liste des table a Supprimer ----")
            Console_WriteLine(lColtable_Supprimer)

            Console.WriteLine()
            Console.WriteLine()

            Console.WriteLine("--- CHAMPS ---")
            Console.WriteLine()
            Console.WriteLine("---- Liste des champs a Ajouter ----")
            Console_WriteLine(lColChamps_Ajouter)

            Console.WriteLine("---- liste des champs avec une modification de Type ----")
            Console_WriteLine(lColChamps_ModifierType)

            Console.WriteLine("---- Liste des champs avec une modification de Longeur ----")
            Console_WriteLine(lColChamps_ModifierLongueur)

            Console.WriteLine("---- Liste des champs a supprimer ----")
            Console_WriteLine(lColChamps_Supprimer)

            Console.WriteLine()
            Console.WriteLine("=======================================================================")
            Console.WriteLine()
        End Function
        ''' <summary>
        ''' Writes one line per item; like ColToListeBox, it fails on a Nothing collection.
        ''' </summary>
        Private Function Console_WriteLine(ByRef pCol As Collection)
            Dim l As Integer
            For l = 1 To pCol.Count
                Console.WriteLine(pCol(l))
            Next
        End Function

        ''' <summary>
        ''' Shows every modification, with the SQL column generated for Const_TypeBaseDonne_Aucun.
        ''' </summary>
        Public Function Affiche(ByRef pListeView As ListView)
            Affiche(pListeView, EnumStructureModification.All, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Aucun)
        End Function
        Public Function Affiche(ByRef pListeView As ListView, ByVal pTypemodification As EnumStructureModification)
            Affiche(pListeView, pTypemodification, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Aucun)
        End Function
        ''' <summary>
        ''' Rebuilds the ListView from lColModification. It clears and recreates the columns, then
        ''' adds one row per record whose kind passes the same filter as Sql_UpdateDataBase_ALL. The
        ''' SQL column is computed here for pTypeBase, so it shows what would run against that
        ''' database type.
        ''' </summary>
        Public Function Affiche(ByRef pListeView As ListView, ByVal pTypemodification As EnumStructureModification, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne)
            Dim l As Integer, lColListItem As Windows.Forms.ListViewItem, lStru As Struct_Modification
            ' Eighteen 100-pixel columns. Each row below supplies its text plus 17 subitems in
            ' exactly this order, so a column added here needs a matching SubItems.Add at the same
            ' position.
            pListeView.Columns.Clear()
            pListeView.Columns.Add("Table", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Champs", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Changement", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Type Donnée Initial", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Type Donnée Final", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Longueur Initial", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Longueur Final", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Sql", 100, HorizontalAlignment.Left)

            pListeView.Columns.Add("PK_Table", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("PK_Column", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("PK_Name", 100, HorizontalAlignment.Left)

            pListeView.Columns.Add("FK_Table", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("FK_Column", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("FK_NAME", 100, HorizontalAlignment.Left)

            pListeView.Columns.Add("Index_Name", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Index_AUTO_UPDATE", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Index_PRIMARY_KEY", 100, HorizontalAlignment.Left)
            pListeView.Columns.Add("Index_UNIQUE", 100, HorizontalAlignment.Left)


            pListeView.Items.Clear()
            ' Rows appear in the order Verification added records: table adds, table drops, column
            ' changes and adds, column drops, key drops and renames, key adds, index adds, then
            ' index drops.
            For l = 1 To lColModification.Count
                lStru = lColModification(l)
                If pTypemodification = EnumStructureModification.All Or (pTypemodification And lStru.StructModifiedType) = lStru.StructModifiedType Then
                    lColListItem = pListeView.Items.Add(lStru.Table)
                    lColListItem.SubItems.Add(lStru.Column)
                    ' Converting to System.Enum before ToString prints the member name, e.g.
                    ' "ColumnAdd", rather than its number.
                    lColListItem.SubItems.Add(CType(lStru.StructModifiedType, System.Enum).ToString)
                    lColListItem.SubItems.Add(lStru.Type_Old)
                    lColListItem.SubItems.Add(lStru.Type_New)
                    lColListItem.SubItems.Add(lStru.Len_Old)
                    lColListItem.SubItems.Add(lStru.Len_New)
                    lColListItem.SubItems.Add(lStru.SQL(pTypeBase))

                    lColListItem.SubItems.Add(lStru.PK_Table)
                    lColListItem.SubItems.Add(lStru.PK_Column)
                    lColListItem.SubItems.Add(lStru.PK_Name)

                    lColListItem.SubItems.Add(lStru.FK_Table)
                    lColListItem.SubItems.Add(lStru.FK_Column)
                    lColListItem.SubItems.Add(lStru.FK_NAME)

                    lColListItem.SubItems.Add(lStru.Index_Name)
                    lColListItem.SubItems.Add(lStru.Index_AUTO_UPDATE)
                    lColListItem.SubItems.Add(lStru.Index_PRIMARY_KEY)
                    lColListItem.SubItems.Add(lStru.Index_UNIQUE)
                End If
            Next
        End Function



        ''' <summary>
        ''' Rebuilds every difference list by comparing the live database with the model. It checks
        ''' tables first, then the columns of tables on both sides, leftover live columns, primary
        ''' and foreign keys in both directions, and finally indexes. Each step rethrows any failure
        ''' as a plain Exception whose French message names the step, without attaching the original
        ''' exception. Connexion must have run first.
        ''' </summary>
        Public Function Verification()

            ' Starts from empty lists on every call, so results never accumulate across calls.
            ' Sql_UpdateDataBase depends on this, since it calls Verification once per step.
            lColChamps_Ajouter = Nothing
            lColChamps_ModifierType = Nothing
            lColChamps_ModifierLongueur = Nothing
            lColChamps_Supprimer = Nothing
            lColTable_Ajouter = Nothing
            lColtable_Supprimer = Nothing
            lColModification = Nothing

            lColChamps_Ajouter = New Collection
            lColChamps_ModifierType = New Collection
            lColChamps_ModifierLongueur = New Collection
            lColChamps_Supprimer = New Collection
            lColTable_Ajouter = New Collection
            lColtable_Supprimer = New Collection
            lColModification = New Collection

            Dim lColTable_Access As Collection
            Dim lColTable_Etablit As Collection
            Dim lColTable_Identique As Collection

            ' Both lists hold Struct_Table items. Matched pairs are removed from both, so the live
            ' list ends up holding tables to drop and the model list tables to add.
            lColTable_Access = lStructureBD.Liste_Table(True)
            lColTable_Etablit = Tables(True)
            lColTable_Identique = New Collection
            Dim lColTempo As Collection
            Dim l, m, d As Integer
            Dim lStruTable As Struct_Table, lStr As String, lStr_20 As String

            '-- Vérifie les Tables identique (il pas en renomer)
            Try
                ' Both loops run backwards because Collection.Remove shifts later items down, and
                ' walking from the end keeps the indexes still to visit valid. Example: live
                ' {TBL_PK, TBL_Old, MSysObjects} against the model gives identical {TBL_PK}, to
                ' add {TBL_FK, TBL_TypeDonner} and to drop {TBL_Old, MSysObjects}.
                For l = lColTable_Access.Count To 1 Step -1
                    For m = lColTable_Etablit.Count To 1 Step -1
                        Dim lTableTempo As String = (CType(lColTable_Access.Item(l), Struct_Table)).TABLE_NAME
                        lStruTable = lColTable_Etablit.Item(m)
                        ' Names are matched with plain =, unlike the trimmed lower-case checks
                        ' used elsewhere. Unless Option Compare Text is in effect, a live table
                        ' spelled with different case therefore counts as both a drop and an add.
                        If lTableTempo = lStruTable.TABLE_NAME Then ' la table est identique
                            lColTable_Identique.Add(lColTable_Access.Item(l))

                            ' The Exit For after these removals matters. Continuing would re-read
                            ' item l of the live list, which now holds a different table or is
                            ' past the end.
                            lColTable_Access.Remove(l)
                            lColTable_Etablit.Remove(m)
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des table identique")
            End Try

            ' No copies are made: the module lists now point at the leftover collections
            ' themselves.
            lColTable_Ajouter = lColTable_Etablit
            lColtable_Supprimer = lColTable_Access

            Try
                Dim lStru As Struct_Modification
                ' Only leftovers whose type converts to TABLE become TableAdd records. lStru is
                ' reused, but only StructModifiedType and Table are ever set on it, so its other
                ' fields stay at their defaults.
                For l = 1 To lColTable_Ajouter.Count
                    lStru.StructModifiedType = EnumStructureModification.TableAdd
                    lStruTable = lColTable_Ajouter(l)
                    lStru.Table = lStruTable.TABLE_NAME
                    If lStruTable.TABLE_TYPE_ToEnum() = enumTABLE_TYPE.TABLE Then
                        lColModification.Add(lStru)
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des table identique, Table Ajouter")
            End Try

            Try
                Dim lStru As Struct_Modification
                ' Leftover live tables become TableDelete records unless TablesIgnorer lists them
                ' or their type is not TABLE. Views and Access system tables still stay in
                ' lColtable_Supprimer for now; the column pass below may take ignored ones out.
                For l = 1 To lColtable_Supprimer.Count
                    lStruTable = lColtable_Supprimer(l)
                    If Not TablesIgnorer(lStruTable.TABLE_NAME) Then
                        lStru.StructModifiedType = EnumStructureModification.TableDelete
                        lStru.Table = lStruTable.TABLE_NAME
                        If lStruTable.TABLE_TYPE_ToEnum = enumTABLE_TYPE.TABLE Then
                            lColModification.Add(lStru)
                        End If
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des table identique, Table Supprimer")
            End Try

            Dim lColChamps As Collection
            Dim lChampsTable As Collection
            Dim lTable, lChamps As String
            Dim lStruChamps As Stru_Champs
            Dim lInfoChamps As Struct_InfoChamps
            ' Every live column of every table, as Stru_Champs items. Matched columns are removed
            ' from this list below, so what remains afterwards are columns the model does not pair
            ' with anything.
            lColChamps = lStructureBD.Liste_Champs(True)

            Try
                For l = 1 To lColTable_Identique.Count
                    lStruTable = lColTable_Identique(l)
                    ' Only identical tables whose type converts to TABLE are checked column by
                    ' column. Model tables still to be added get no column records here.
                    If lStruTable.TABLE_TYPE_ToEnum = enumTABLE_TYPE.TABLE Then
                        lTable = CType(lColTable_Identique(l), Struct_Table).TABLE_NAME
                        lChampsTable = Champs(lTable)

                        '-- verifie les champs qui existent
                        For m = lChampsTable.Count To 1 Step -1
                            ' Model columns are walked backwards against the live columns, also
                            ' walked backwards. Each matched pair is removed from both lists at
                            ' the end of the match, which keeps the remaining indexes valid.
                            lChamps = lChampsTable(m)
                            Dim [Type] As Long
                            For d = lColChamps.Count To 1 Step -1
                                lStruChamps = lColChamps.Item(d)
                                ' Table and column names are matched with plain =, so the spelling
                                ' must agree with what the live structure reports.
                                If lStruChamps.TABLE_NAME = lTable And lStruChamps.COLUMN_NAME = lChamps Then
                                    lInfoChamps = InfoChamps(lTable, lChamps)
                                    [Type] = CLng(lInfoChamps.TypeDonnerADO)
                                    lStr = lStruChamps.DATA_TYPE
                                    ' Record check: a differing SQL_TypeLibelle takes priority and
                                    ' gives ColumnModifiedType; SQL_MaxLen is compared only when
                                    ' the labels agree. Example: a live Nom as Texte with
                                    ' SQL_MaxLen 100, against the model's Texte 255, gives
                                    ' ColumnModifiedLen with Len_Old 100 and Len_New 255.
                                    If lInfoChamps.SQL_TypeLibelle <> lStruChamps.SQL_TypeLibelle Then
                                        Dim lStruModif As Struct_Modification
                                        lStruModif.StructModifiedType = EnumStructureModification.ColumnModifiedType
                                        lStruModif.Table = lTable
                                        lStruModif.Column = lChamps
                                        lStruModif.Type_Old = lStruChamps.SQL_TypeLibelle
                                        lStruModif.Type_New = lInfoChamps.SQL_TypeLibelle
                                        ' A type-change record carries Type_Old, Type_New and
                                        ' Len_New but leaves Len_Old unset. The length-change
                                        ' record below leaves Type_Old unset.
                                        lStruModif.Len_New = lInfoChamps.SQL_MaxLen
                                        lColModification.Add(lStruModif)
                                    Else
                                        If lInfoChamps.SQL_MaxLen <> lStruChamps.SQL_MaxLen Then
                                            Dim lStruModif As Struct_Modification
                                            lStruModif.StructModifiedType = EnumStructureModification.ColumnModifiedLen
                                            lStruModif.Table = lTable
                                            lStruModif.Column = lChamps
                                            lStruModif.Len_Old = lStruChamps.SQL_MaxLen
                                            lStruModif.Len_New = lInfoChamps.SQL_MaxLen
                                            lStruModif.Type_New = lInfoChamps.SQL_TypeLibelle
                                            lColModification.Add(lStruModif)
                                        End If
                                    End If

                                    ' Separate text check on the ADO code. The model code is
                                    ' round-tripped through CLng so it compares as plain decimal
                                    ' text with DATA_TYPE. A different code lists
                                    ' "Table.Column|live=>model" among type changes; an equal code
                                    ' goes on to compare LongeurMax with CHARACTER_MAXIMUM_LENGTH
                                    ' for the length list.
                                    If CStr([Type]) <> lStr Then
                                        lStr_20 = ""
                                        lStr_20 &= lTable & "." & lChamps
                                        lStr_20 &= "|" & lStruChamps.DATA_TYPE & "=>" & InfoChamps(lTable, lChamps).TypeDonnerADO
                                        lColChamps_ModifierType.Add(lStr_20)
                                    Else
                                        If lInfoChamps.LongeurMax <> lStruChamps.CHARACTER_MAXIMUM_LENGTH Then
                                            lStr = ""
                                            lStr &= lTable & "." & lChamps & "|"
                                            lStr &= lStruChamps.CHARACTER_MAXIMUM_LENGTH & "=>" & InfoChamps(lTable, lChamps).LongeurMax
                                            lColChamps_ModifierLongueur.Add(lStr)
                                        End If
                                    End If
                                    ' Removing both entries marks the pair as handled. Leftover
                                    ' model columns become ColumnAdd below, and leftover live
                                    ' columns are examined later for ColumnDelete.
                                    lColChamps.Remove(d)
                                    lChampsTable.Remove(m)
                                End If
                            Next
                        Next
                        '-- verifie si les champs sont a ajouter
                        For d = lChampsTable.Count To 1 Step -1
                            ' Columns the model has but the live table lacks. Each adds a text
                            ' entry and a ColumnAdd record with the model's type label and
                            ' SQL_MaxLen. Because the walk runs from the end, they are recorded in
                            ' reverse of Champs order.
                            lColChamps_Ajouter.Add(lTable & "." & lChampsTable(d))
                            Dim lStruModif As Struct_Modification
                            lStruModif.StructModifiedType = EnumStructureModification.ColumnAdd
                            lStruModif.Table = lTable
                            lStruModif.Column = lChampsTable(d)
                            lInfoChamps = InfoChamps(lTable, lChampsTable(d))
                            lStruModif.Len_New = lInfoChamps.SQL_MaxLen
                            lStruModif.Type_New = lInfoChamps.SQL_TypeLibelle
                            lColModification.Add(lStruModif)

                        Next
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des Colonnes")
            End Try

            '-- verifie si les chamnps ont été supprimer
            Dim lColTableIgnorer As Collection
            ' Handles live columns left unmatched. A column whose table is in the drop list, or is
            ' an ignored system table, is left out; the rest become ColumnDelete records. Example:
            ' an extra live column Code in TBL_PK reaches this point and is recorded for deletion.
            lColTableIgnorer = TablesIgnorer()
            Try
                For l = 1 To lColChamps.Count
                    lStruChamps = CType(lColChamps.Item(l), Stru_Champs)
                    Dim lTableTrouver As Boolean = False
                    ' Looks for the column's table among the tables to drop. When that table is
                    ' also ignored, it is taken out of lColtable_Supprimer, which also removes it
                    ' from what Affiche lists.
                    For m = lColtable_Supprimer.Count To 1 Step -1
                        lStruTable = lColtable_Supprimer(m)
                        If lStruTable.TABLE_NAME = lStruChamps.TABLE_NAME Then
                            lTableTrouver = True
                            Dim lTrouverIgnorer As Boolean = False
                            For d = lColTableIgnorer.Count To 1 Step -1
                                If lStruTable.TABLE_NAME = lColTableIgnorer(d) Then
                                    lTrouverIgnorer = True
                                    Exit For
                                End If
                            Next
                            If lTrouverIgnorer Then lColtable_Supprimer.Remove(m)
                        End If
                    Next
                    ' This second check is needed as well as the loop above. Once the first column
                    ' of an ignored table has removed it from lColtable_Supprimer, later columns
                    ' of that table are caught only here.
                    For d = lColTableIgnorer.Count To 1 Step -1
                        If lStruChamps.TABLE_NAME = lColTableIgnorer(d) Then
                            lTableTrouver = True
                        End If
                    Next

                    Dim lStru As Struct_Modification
                    If Not lTableTrouver And Not IsView(lStruChamps.TABLE_NAME) Then
                        lColChamps_Supprimer.Add(lStruChamps.TABLE_NAME & "." & lStruChamps.COLUMN_NAME)

                        lStru.StructModifiedType = EnumStructureModification.ColumnDelete
                        lStru.Table = lStruChamps.TABLE_NAME
                        lStru.Column = lStruChamps.COLUMN_NAME
                        ' The column is absent from the model, so InfoChamps returns its defaults,
                        ' and the record gets Len_New 0 and a Type_New of Nothing.
                        lInfoChamps = InfoChamps(lStruChamps.TABLE_NAME, lStruChamps.COLUMN_NAME)
                        lStru.Len_New = lInfoChamps.SQL_MaxLen
                        lStru.Type_New = lInfoChamps.SQL_TypeLibelle
                        lColModification.Add(lStru)
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des Colonnes Supprimer")
            End Try

            Dim lColPK As Collection
            ' Live primary keys, one Struct_PrimaryKey per key column. Each one on a non-ignored
            ' table is checked against the model column it sits on.
            lColPK = lStructureBD.Liste_PK(True)

            Try
                For l = 1 To lColPK.Count
                    Dim lStruPK As Struct_PrimaryKey = lColPK(l)
                    If Not TablesIgnorer(lStruPK.TABLE_NAME) Then
                        lInfoChamps = InfoChamps(lStruPK.TABLE_NAME, lStruPK.COLUMN_NAME)
                        ' IsPK False also covers columns and tables the model lacks, whose lookup
                        ' returns the default structure. All of these become PK_Delete records,
                        ' including keys of tables about to be dropped; the step order drops such
                        ' keys before the table.
                        If Not lInfoChamps.IsPK Then
                            Dim lStru As Struct_Modification
                            lStru.Column = lStruPK.COLUMN_NAME
                            lStru.Table = lStruPK.TABLE_NAME
                            lStru.StructModifiedType = EnumStructureModification.PK_Delete
                            lStru.PK_Name = lStruPK.PK_NAME
                            lStru.PK_Table = lStruPK.TABLE_NAME
                            lStru.PK_Column = lStruPK.COLUMN_NAME
                            lColModification.Add(lStru)
                        Else
                            ' Same column but another key name, compared trimmed and
                            ' case-insensitively, gives PK_ModifiedName with the live name in
                            ' PK_Name. Example: a live key "PK_TBL_PK" on TBL_PK.ID against the
                            ' model's "PrimaryKey".
                            If lInfoChamps.PK_NAME.Trim.ToLower <> lStruPK.PK_NAME.Trim.ToLower Then
                                Dim lStru As Struct_Modification
                                lStru.Column = lStruPK.COLUMN_NAME
                                lStru.Table = lStruPK.TABLE_NAME
                                lStru.StructModifiedType = EnumStructureModification.PK_ModifiedName
                                lStru.PK_Name = lStruPK.PK_NAME
                                lStru.PK_Table = lStruPK.TABLE_NAME
                                lStru.PK_Column = lStruPK.COLUMN_NAME
                                lColModification.Add(lStru)

                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des Ckef Primaire (Ajouter, Modifier Nom)")
            End Try


            Dim lColFK As Collection
            ' Foreign keys get the same check as primary keys, keyed on the referencing table and
            ' column. Each record carries both the referencing side (FK_*) and the referenced side
            ' (PK_*) read from the live key.
            lColFK = lStructureBD.Liste_FK(True)
            Try
                For l = 1 To lColFK.Count
                    Dim lStruFK As Struct_ForeignKey = lColFK(l)
                    If Not TablesIgnorer(lStruFK.FK_TABLE_NAME) Then
                        lInfoChamps = InfoChamps(lStruFK.FK_TABLE_NAME, lStruFK.FK_COLUMN_NAME)
                        If Not lInfoChamps.IsFK Then
                            Dim lStru As Struct_Modification
                            lStru.Column = lStruFK.FK_COLUMN_NAME
                            lStru.Table = lStruFK.FK_TABLE_NAME
                            lStru.StructModifiedType = EnumStructureModification.FK_Delete
                            lStru.PK_Name = lStruFK.PK_NAME
                            lStru.PK_Table = lStruFK.PK_TABLE_NAME
                            lStru.PK_Column = lStruFK.PK_COLUMN_NAME
                            lStru.FK_Table = lStruFK.FK_TABLE_NAME
                            lStru.FK_Column = lStruFK.FK_COLUMN_NAME
                            lStru.FK_NAME = lStruFK.FK_NAME
                            lColModification.Add(lStru)
                        Else
                            ' A name difference, compared trimmed and case-insensitively, gives
                            ' FK_ModifiedName carrying the live FK_NAME.
                            If lInfoChamps.FK_NAME.Trim.ToLower <> lStruFK.FK_NAME.Trim.ToLower Then
                                Dim lStru As Struct_Modification
                                lStru.Column = lStruFK.FK_COLUMN_NAME
                                lStru.Table = lStruFK.FK_TABLE_NAME
                                lStru.StructModifiedType = EnumStructureModification.FK_ModifiedName
                                lStru.PK_Name = lStruFK.PK_NAME
                                lStru.PK_Table = lStruFK.PK_TABLE_NAME
                                lStru.PK_Column = lStruFK.PK_COLUMN_NAME
                                lStru.FK_Table = lStruFK.FK_TABLE_NAME
                                lStru.FK_Column = lStruFK.FK_COLUMN_NAME
                                lStru.FK_NAME = lStruFK.FK_NAME

                                lColModification.Add(lStru)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des Clef Etrangere (Ajouter, Modifier Nom)")
            End Try


            ' Reverse direction: every model column flagged IsPK or IsFK is searched in the live
            ' key lists by table and column name, and absence gives PK_Add or FK_Add. This covers
            ' all model tables, including those still to be created, so a new table also gets its
            ' key records; Sql_UpdateDataBase runs those after TableAdd.
            lColTempo = Tables(True)
            Dim lIsPK, lIsFK As Boolean
            Try
                Dim lColChampsTempo As Collection
                For l = 1 To lColTempo.Count
                    lStruTable = lColTempo(l)
                    lColChampsTempo = Champs(lStruTable.TABLE_NAME)
                    For d = 1 To lColChampsTempo.Count
                        lInfoChamps = InfoChamps(lStruTable.TABLE_NAME, lColChampsTempo(d))
                        If lInfoChamps.IsPK Then
                            lIsPK = False
                            For Each lStruPK As Struct_PrimaryKey In lColPK 'Champ de type Primary Key
                                ' lColPK still contains keys of ignored system tables, but their
                                ' table names cannot equal a model table name.
                                If lStruPK.TABLE_NAME = CType(lColTempo(l), Struct_Table).TABLE_NAME And lStruPK.COLUMN_NAME = lColChampsTempo(d) Then
                                    lIsPK = True
                                    Exit For
                                End If
                            Next
                            If Not lIsPK Then
                                Dim lStru As Struct_Modification
                                lStru.Column = lColChampsTempo(d)
                                lStru.Table = lStruTable.TABLE_NAME
                                lStru.StructModifiedType = EnumStructureModification.PK_Add
                                lStru.PK_Name = lInfoChamps.PK_NAME
                                lStru.PK_Table = lStruTable.TABLE_NAME
                                lStru.PK_Column = lColChampsTempo(d)

                                lColModification.Add(lStru)
                            End If
                        End If
                        If lInfoChamps.IsFK Then
                            lIsFK = False
                            For Each lStruFK As Struct_ForeignKey In lColFK 'Champ de type Clef Etrangere
                                If lStruFK.FK_TABLE_NAME = CType(lColTempo(l), Struct_Table).TABLE_NAME And lStruFK.FK_COLUMN_NAME = lColChampsTempo(d) Then
                                    lIsFK = True
                                    Exit For
                                End If
                            Next
                            If Not lIsFK Then
                                Dim lStru As Struct_Modification
                                lStru.Column = lColChampsTempo(d)
                                lStru.Table = lStruTable.TABLE_NAME
                                ' The referenced side comes from the model's FK_Table and
                                ' FK_Champs (TBL_PK.ID for TBL_FK.ID_PK), and FK_NAME comes from
                                ' the model. The rename check above compares against that same
                                ' name.
                                lStru.StructModifiedType = EnumStructureModification.FK_Add
                                lStru.PK_Name = lInfoChamps.PK_NAME
                                lStru.FK_NAME = lInfoChamps.FK_NAME
                                lStru.FK_Table = lStruTable.TABLE_NAME
                                lStru.FK_Column = lColChampsTempo(d)
                                lStru.PK_Table = lInfoChamps.FK_Table
                                lStru.PK_Column = lInfoChamps.FK_Champs
                                lColModification.Add(lStru)
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche PK,FK (Ajouter)")
            End Try

            Dim lColIndexModel As Collection
            Dim lColIndexAccess As Collection
            Dim lStruIndex As Struct_Index
            ' Indexes are compared as rows, each describing one column of one index. Model rows
            ' come from InfoIndex() and live rows from Liste_Index, and rows of ignored tables are
            ' first removed from both.
            lColIndexModel = InfoIndex()
            lColIndexAccess = lStructureBD.Liste_Index


            Try
                '-- jete les index des table Ignorer
                For l = lColIndexModel.Count To 1 Step -1
                    lStruIndex = lColIndexModel(l)
                    ' Walks backwards for the same index-shift reason as the table matching.
                    If TablesIgnorer(lStruIndex.TABLE_NAME) Then lColIndexModel.Remove(l)
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des index Ajouter")
            End Try

            Try
                '-- jete les index des table Ignorer
                For l = lColIndexAccess.Count To 1 Step -1
                    lStruIndex = lColIndexAccess(l)
                    If TablesIgnorer(lStruIndex.TABLE_NAME) Then lColIndexAccess.Remove(l)
                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des Index Supprimer")
            End Try


            '-- verifier les l'index présent
            Try

                ' A model row pairs with a live row when table, column and index name agree after
                ' trimming and lower-casing. Other properties such as UNIQUE or PRIMARY_KEY are
                ' not compared, so a uniqueness change alone produces no record.
                For l = lColIndexModel.Count To 1 Step -1
                    Dim lStruIndexModel As Struct_Index = lColIndexModel(l)
                    Dim lIndexTrouver As Struct_Index
                    For d = lColIndexAccess.Count To 1 Step -1
                        lIndexTrouver = lColIndexAccess(d)
                        If lStruIndexModel.TABLE_NAME.ToLower.Trim = lIndexTrouver.TABLE_NAME.ToLower.Trim And lStruIndexModel.COLUMN_NAME.ToLower.Trim = lIndexTrouver.COLUMN_NAME.ToLower.Trim And lStruIndexModel.INDEX_NAME.ToLower.Trim = lIndexTrouver.INDEX_NAME.ToLower.Trim Then
                            ' The Exit For is required. Without it, a second matching live row
                            ' would call Remove(l) again and delete a different model row.
                            lColIndexModel.Remove(l)
                            lColIndexAccess.Remove(d)
                            Exit For
                        End If
                    Next

                Next
            Catch ex As Exception
                Throw New Exception("Erreur dans la recherche des Comparaisons d'index")
            End Try


            Try
                Dim lStru As Struct_Modification
                ' Unpaired model rows become IndexAdd records. Example: a live TBL_FK lacking the
                ' ID_PK index gives one IndexAdd with Index_UNIQUE and Index_PRIMARY_KEY False. A
                ' missing two-column index gives one record per column row.
                For Each lInde As Struct_Index In lColIndexModel
                    lStru.Column = lInde.COLUMN_NAME
                    lStru.Table = lInde.TABLE_NAME
                    lStru.StructModifiedType = EnumStructureModification.IndexAdd
                    lStru.Index_Name = lInde.INDEX_NAME
                    lStru.Index_PRIMARY_KEY = lInde.PRIMARY_KEY
                    lStru.Index_AUTO_UPDATE = lInde.AUTO_UPDATE
                    lStru.Index_UNIQUE = lInde.UNIQUE
                    lColModification.Add(lStru)
                Next

            Catch ex As Exception
                Throw New Exception("Erreur dans l'ajout des IndexAdd")
            End Try


            Try
                Dim lStru As Struct_Modification
                ' Unpaired live rows become IndexDelete records. A live primary-key index named
                ' "PK_TBL_PK" therefore yields an IndexDelete for it plus an IndexAdd for the
                ' model's "PrimaryKey" row.
                For Each lInde As Struct_Index In lColIndexAccess
                    lStru.Column = lInde.COLUMN_NAME
                    lStru.Table = lInde.TABLE_NAME
                    lStru.StructModifiedType = EnumStructureModification.IndexDelete
                    lStru.Index_Name = lInde.INDEX_NAME
                    lStru.Index_PRIMARY_KEY = lInde.PRIMARY_KEY
                    lStru.Index_AUTO_UPDATE = lInde.AUTO_UPDATE
                    lStru.Index_UNIQUE = lInde.UNIQUE
                    lColModification.Add(lStru)
                Next


            Catch ex As Exception
                Throw New Exception("Erreur dans l'ajout des IndexDelete")

            End Try

        End Function

        ''' <summary>
        ''' The model's description of one column, produced by InfoChamps and compared field by
        ''' field with the live structure in Verification.
        ''' </summary>
        Public Structure Struct_InfoChamps
            Dim Table As String
            Dim Champs As String
            ''' <summary>
            ''' Declared String although InfoChamps assigns numbers to it, e.g. 50 becomes "50".
            ''' ToString converts it back with CDbl, and Verification compares it with the live
            ''' CHARACTER_MAXIMUM_LENGTH.
            ''' </summary>
            Dim LongeurMax As String
            ''' <summary>
            ''' A numeric code kept as text. Verification passes it through CLng, so it must hold a
            ''' whole number.
            ''' </summary>
            Dim TypeDonnerADO As String
            Dim TypeDonnerVB As String
            Dim Description As String
            Dim DescriptionPerso As String

            Dim IsPK As Boolean
            Dim IsFK As Boolean
            Dim FK_Table As String
            Dim FK_Champs As String

            Dim TypeDonnerSQL As ModgenBD.EnumTypeDonnerSQL

            Dim IsNullable As Boolean

            ''' <summary>
            ''' These two fields describe the column in the same terms the live structure reports,
            ''' e.g. "Texte" and 50, and they decide between ColumnModifiedType and
            ''' ColumnModifiedLen.
            ''' </summary>
            Dim SQL_TypeLibelle As String
            Dim SQL_MaxLen As Double

            Dim PK_NAME As String
            Dim FK_NAME As String


            ''' <summary>
            ''' Builds a one-line description. Example: TBL_PK.ID gives "TBL_PK.ID (Clef Primaire)
            ''' (Long)", and TBL_TypeDonner.Nom gives "TBL_TypeDonner.Nom (String de 255)". When
            ''' IsPK is set the primary-key note wins, so the foreign-key target is shown only for
            ''' non-key columns.
            ''' </summary>
            Public Overrides Function ToString() As String
                Dim lResultat As String = Me.Table & "." & Me.Champs
                If Me.IsPK Then
                    lResultat &= " (Clef Primaire)"
                ElseIf Me.IsFK Then
                    lResultat &= " (Clef EtrangÃ¨re vers " & Me.FK_Table & "." & Me.FK_Champs & ")"
                Else
                End If
                ' The length is shown only when positive, so the numeric, date and memo columns,
                ' all with LongeurMax 0, print just their VB type.
                If CDbl(Me.LongeurMax) > 0 Then
                    lResultat &= " (" & Me.TypeDonnerVB & " de " & Me.LongeurMax & ")"
                Else
                    lResultat &= " (" & Me.TypeDonnerVB & ")"
                End If
                Return lResultat
            End Function


            ''' <summary>
            ''' True for Numeric_Point and Numeric_SansPoint, e.g. Ages, ChampsReelDouble and
            ''' ChampsOctet. False for text, memo and date columns, including the text primary key
            ''' of TBL_TypeDonner.
            ''' </summary>
            Public Function IsNumeric() As Boolean
                Return Me.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_Point Or Me.TypeDonnerSQL = ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint
            End Function

        End Structure

    End Module
End Namespace
