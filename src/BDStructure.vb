Imports pStructure.nsBDStructure.nsStructure
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

#Region "Enum"

''' <Summary>
''' Type de jointure
''' [And] = ... 
''' [Or] = ... := ...
''' </Summary>
Public Enum EnumAndOr
    ''' <summary>
    ''' Aucun is 0, the default of an unset variable, so no And or Or is put before the
    ''' condition.
    ''' </summary>
    Aucun = 0
    [And] = 1
    [Or] = 2
End Enum

''' <Summary>
''' Fermetue ou ouverture de parenthese dans une instruction SQL
''' </Summary>
Public Enum EnumParenthese
    ''' <summary>
    ''' Aucun is 0, so a value left unset adds no parenthesis.
    ''' </summary>
    Aucun = 0
    Ouvrire = 1
    Fermer = 2
End Enum

''' <Summary>
''' Type de signes ( = , &lt;&gt;, ...)
''' </Summary>
Public Enum EnumSigne
    ''' <summary>
    ''' No member is 0, so a variable left at its default holds no named sign. The Str_ members
    ''' repeat the six comparisons, each being the plain value plus 11, e.g. Str_Egale 15 =
    ''' Egale 4 + 11.
    ''' </summary>
    Sup = 1
    Inf = 2
    Dif = 3
    Egale = 4
    SupEgale = 5
    InfEgale = 6

    Like_PourPour = 7
    Like_NonePour = 8
    Like_PourNone = 9
    Like_NoneNone = 10

    [In_] = 11

    Str_Sup = 12
    Str_Inf = 13
    Str_Dif = 14
    Str_Egale = 15
    Str_SupEgale = 16
    Str_InfEgale = 17
End Enum
''' <Summary>
''' Type de signes ( = , &lt;&gt;, ...)
''' </Summary>
Public Enum EnumSigne2
    ''' <summary>
    ''' _Erreur is 0, the default. The comparisons are bit sums: InfEgale 3 = Inf 2 + Egale 1,
    ''' SupEgale 5 = Sup 4 + Egale 1, Dif 6 = Inf 2 + Sup 4.
    ''' </summary>
    _Erreur = 0
    Egale = 1
    Inf = 2
    [Sup] = 4
    InfEgale = 3
    SupEgale = 5
    Dif = 6

    ''' <summary>
    ''' The Like values start at 8, above the comparison bits 1, 2 and 4, so they never overlap
    ''' them. Like_PourPour 48 = Like_NonePour 16 + Like_PourNone 32, so a mask test for either
    ''' of those also matches it.
    ''' </summary>
    [Like] = 8
    Like_NonePour = 16
    Like_PourNone = 32
    Like_PourPour = 48
End Enum

Enum EnumTables
    MSysAccessObjects = 1
    MSysAccessXML
    MSysACEs
    MSysObjects
    MSysQueries
    MSysRelationships
    TBL_FK
    TBL_PK
    TBL_TypeDonner

    ''' <summary>
    ''' Numbering starts at 1, so _Count equals TBL_TypeDonner, 9, the number of tables, and a
    ''' loop from 1 to _Count visits each one.
    ''' </summary>
    _Count = TBL_TypeDonner
End Enum

''' <summary>
''' ASC is 0, so an order left unset is ascending.
''' </summary>
Public Enum Enum_Order
    ASC
    DESC
End Enum

Public Enum eTBL_FK
    Aucun
    ID
    ID_PK
    Libelle
    Description

    ''' <summary>
    ''' Aucun takes 0, so _Count = Description = 4 counts the real columns ID to Description and
    ''' leaves out Aucun.
    ''' </summary>
    _Count = Description
End Enum

Public Enum eTBL_PK
    Aucun
    ID
    Libelle
    Description

    ''' <summary>
    ''' Same rule as eTBL_FK: Description = 3 is the number of real columns.
    ''' </summary>
    _Count = Description
End Enum

Public Enum eTBL_TypeDonner
    Aucun
    ID
    Nom
    Prenom
    Ages
    DateNaissance
    ChampsLongeur50
    ChampsReelDouble
    ChampsMemo
    ChampsOctet

    ''' <summary>
    ''' ChampsOctet = 9 counts the columns ID to ChampsOctet and leaves out Aucun.
    ''' </summary>
    _Count = ChampsOctet
End Enum

#End Region 'enum

Namespace nsStructure
#Region "Enum"

    Public Enum EnumStructureModification
        ''' <summary>
        ''' All is 0, so masking a combination with it always gives 0; it can only be recognised by
        ''' comparing the whole value with 0.
        ''' </summary>
        All = 0
        TableAdd = 1
        TableDelete = 2
        ColumnAdd = 4
        ColumnDelete = 8
        ColumnModifiedLen = 16
        ColumnModifiedType = 32
        ConstraintAdd = 64
        ConstraintDelete = 128
        ColumnRename = 256
        TableRename = 512
        PK_ModifiedName = 1024
        FK_ModifiedName = 2048
        PK_Add = 4096
        PK_Delete = 8192
        FK_Add = 16384
        FK_Delete = 32768
        IndexAdd = 65536
        IndexDelete = 131072
        IndexModified = 262144
    End Enum

    Public Enum Enum_TypeProviderConnexion
        ''' <summary>
        ''' Numbering starts at 1, so a variable left at 0 names no provider.
        ''' </summary>
        Oledb = 1
        Odbc = 2
        Sql = 3
        MySql = 4
    End Enum

#End Region 'enum

#Region "Stucture"
    ''' <Summary>
    ''' Structure de forigne key 
    ''' </Summary>
    Public Structure Struct_ForeignKey
        ''' <Summary>
        ''' Base qui contiens la table lier
        ''' </Summary>
        Dim PK_TABLE_CATALOG As String
        ''' <Summary>
        ''' Schema 
        ''' </Summary>
        Dim PK_TABLE_SCHEMA As String
        ''' <Summary>
        ''' Table qui possede la primary key
        ''' </Summary>
        Dim PK_TABLE_NAME As String
        ''' <Summary>
        ''' Colonne qui possede la primary key 
        ''' </Summary>
        Dim PK_COLUMN_NAME As String
        ''' <Summary>
        ''' System 
        ''' </Summary>
        Dim PK_COLUMN_GUID As String
        ''' <Summary>
        ''' System 
        ''' </Summary>
        Dim PK_COLUMN_PROPID As String
        ''' <Summary>
        ''' Nom de la base qui contien la table ou il y a forign key  
        ''' </Summary>
        Dim FK_TABLE_CATALOG As String
        ''' <Summary>
        ''' Schema 
        ''' </Summary>
        Dim FK_TABLE_SCHEMA As String
        ''' <Summary>
        ''' Table qui contien le forign key 
        ''' </Summary>
        Dim FK_TABLE_NAME As String
        ''' <Summary>
        ''' La colonne qui contien le forign key 
        ''' </Summary>
        Dim FK_COLUMN_NAME As String
        ''' <Summary>
        ''' System 
        ''' </Summary>
        Dim FK_COLUMN_GUID As String
        ''' <Summary>
        ''' System 
        ''' </Summary>
        Dim FK_COLUMN_PROPID As String
        ''' <Summary>
        ''' System 
        ''' </Summary>
        Dim ORDINAL As Long
        ''' <Summary>
        ''' Comportement lors de la mise a jours 
        ''' </Summary>
        Dim UPDATE_RULE As String
        ''' <Summary>
        ''' Comportement lors de l'effacment de la primary Key :
        '''  * Cascading
        '''  * Aucun (None)
        ''' </Summary>
        Dim DELETE_RULE As String
        ''' <Summary>
        ''' Nom générer par le moteur de base 
        ''' </Summary>
        Dim PK_NAME As String
        ''' <Summary>
        ''' Nom Généré par le moteur de données
        ''' </Summary>
        Dim FK_NAME As String
        ''' <Summary>
        ''' Systeme
        ''' </Summary>
        Dim DEFERRABILITY As String
    End Structure 'Struct_ForeignKey

    ''' <Summary>
    ''' Stucture 
    ''' </Summary>
    Public Structure Struct_PrimaryKey
        ''' <summary>
        ''' The fields follow the columns of the OLE DB primary keys schema rowset; ORDINAL orders
        ''' the columns of a key made of several columns.
        ''' </summary>
        Dim TABLE_CATALOG As String
        Dim TABLE_SCHEMA As String
        Dim TABLE_NAME As String
        Dim COLUMN_NAME As String
        Dim COLUMN_GUID As String
        Dim COLUMN_PROPID As String
        Dim ORDINAL As Long
        Dim PK_NAME As String
    End Structure

    ''' <Summary>
    ''' Structure de la table 
    ''' </Summary>
    Public Structure Struct_Champs
        ''' <summary>
        ''' Name of the column; Table holds the table it belongs to.
        ''' </summary>
        Dim Champs As String
        ''' <Summary>
        ''' Table 
        ''' </Summary>
        Dim Table As String
        ''' <Summary>
        ''' Type du champs 
        ''' </Summary>
        Dim TypeDonne As String
        ''' <Summary>
        ''' Longeur Maxmimum 
        ''' </Summary>
        Dim LenMax As Long
        ''' <Summary>
        ''' Longeur Maxium2
        ''' </Summary>
        Dim LenMax2 As Long
        ''' <Summary>
        ''' Valeur par default 
        ''' </Summary>
        Dim [Default] As String
        ''' <Summary>
        ''' Position ou se trouve le champs
        ''' </Summary>
        Dim OrdinalPosition As Long

        Dim Description As String

        ''' <Summary>
        ''' Type (en chiffre du temps de sql server)
        ''' </Summary>
        Dim SQLSERVER_XType As String

        ''' <Summary>
        ''' Type (libeller du temps de sql )
        ''' </Summary>
        Dim SQLSERVER_XTypeLibelle As String

        ''' <Summary>
        ''' Longeur de sql server
        ''' </Summary>
        Dim SQLSERVER_MaxLen As Long

        ''' <Summary>
        ''' Type (libeller du temps de sql )
        ''' </Summary>
        Dim SQL_TypeLibelle As String

        ''' <Summary>
        ''' Longeur de sql server
        ''' </Summary>
        Dim SQL_MaxLen As Double

    End Structure

#End Region 'structure

End Namespace
