Option Strict Off
Option Explicit On 

Imports System
Imports Microsoft.VisualBasic

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient

Namespace nsClass

    ''' <summary>
    ''' Holds the fields of one TBL_TypeDonner row and loads, inserts or updates that row through
    ''' the derived class TBL_TypeDonner_Ligne. zCl_TBL_TypeDonner_Chp only stores the values and
    ''' creates its error object in its constructor. TBL_TypeDonner_Ligne reads a row by ID through
    ''' an OleDb reader into these properties, or passes them to the Ajouter, AjouterID and Modifier
    ''' routines. zLoad reports its outcome only through clErreur, so callers check clErreur.ID
    ''' after a load.
    ''' </summary>
    Public Class zCl_TBL_TypeDonner_Chp
        'Nom de la classe: zCl_TBL_TypeDonner_Chp
        '******************************************************************************
        'Gestion des Champs d'une ligne de la table
        '******************************************************************************

        Public Property ID() As String
            Get
                ID = mvarID
            End Get
            Set(ByVal Value As String)
                mvarID = Value
            End Set
        End Property
        Public Property Nom() As String
            Get
                Nom = mvarNom
            End Get
            Set(ByVal Value As String)
                mvarNom = Value
            End Set
        End Property
        Public Property Prenom() As String
            Get
                Prenom = mvarPrenom
            End Get
            Set(ByVal Value As String)
                mvarPrenom = Value
            End Set
        End Property
    Public Property Ages() As Long
        Get
                Ages = mvarAges
        End Get
        Set(ByVal Value As Long)
                mvarAges = Value
        End Set
    End Property
        Public Property DateNaissance() As Date
            Get
                DateNaissance = mvarDateNaissance
            End Get
            Set(ByVal Value As Date)
                mvarDateNaissance = Value
            End Set
        End Property
        Public Property ChampsLongeur50() As String
            Get
                ChampsLongeur50 = mvarChampsLongeur50
            End Get
            Set(ByVal Value As String)
                mvarChampsLongeur50 = Value
            End Set
        End Property
        Public Property ChampsReelDouble() As Double
            Get
                ChampsReelDouble = mvarChampsReelDouble
            End Get
            Set(ByVal Value As Double)
                mvarChampsReelDouble = Value
            End Set
        End Property
        Public Property ChampsMemo() As String
            Get
                ChampsMemo = mvarChampsMemo
            End Get
            Set(ByVal Value As String)
                mvarChampsMemo = Value
            End Set
        End Property
        Public Property ChampsOctet() As Byte
            Get
                ChampsOctet = mvarChampsOctet
            End Get
            Set(ByVal Value As Byte)
                mvarChampsOctet = Value
            End Set
        End Property

        Public Property clErreur() As zClassErreurDeClass
            Get
                clErreur = mvarclErreur
            End Get
            Set(ByVal Value As zClassErreurDeClass)
                mvarclErreur = Value
            End Set
        End Property

        'Variables locales pour conserver les valeurs des propriétés

        Private mvarID As String
        Private mvarNom As String
        Private mvarPrenom As String
    Private mvarAges As Long
        Private mvarDateNaissance As Date
        Private mvarChampsLongeur50 As String
        Private mvarChampsReelDouble As Double
        Private mvarChampsMemo As String
        Private mvarChampsOctet As Byte
        ''' <summary>
        ''' Created in the constructor so that zLoad can write clErreur.ID and Description directly;
        ''' setting clErreur to Nothing would make those writes fail.
        ''' </summary>
        Private mvarclErreur As zClassErreurDeClass

        Sub New()
            MyBase.New()
            mvarclErreur = New zClassErreurDeClass
        End Sub

    End Class

    'Nom de la classe: TBL_TypeDonner_Ligne
    '******************************************************************************
    'Gestion d'une ligne de la table TBL_TypeDonner
    '******************************************************************************
    Public Class TBL_TypeDonner_Ligne
    Inherits zCl_TBL_TypeDonner_Chp

        ''' <summary>
        ''' Inserts with the ID already held by the object, so the caller sets ID first; the
        ''' argument order must match Ajouter's parameters.
        ''' </summary>
        Public Function zAddNew()
            With Me
        Call nsBDStructure.Tables.ModFunction.TBL_TypeDonner.Ajouter(.ID, .Nom, .Prenom, .Ages, .DateNaissance, .ChampsLongeur50, .ChampsReelDouble, .ChampsMemo, .ChampsOctet)
    End With
        End Function

        Public Function zLoad(ByVal pID As String)

            Dim lSQL As String
            Dim lEnr As OleDbDataReader

            ' The key goes through RCote and then between single quotes, so ID is matched as text.
            lSQL = "Select * From [TBL_TypeDonner] Where ID = '" & nsBDStructure.nsFunction.ModFonction.RCote(pID) & "'"
            ' Enregistrement hands back an open reader, which this method closes after reading at
            ' most one row.
            lEnr = ModgenBD.clBaseDonne.Enregistrement(lSQL)

            ' Only the first matching row is read; any further rows with the same ID are ignored.
            If lEnr.Read Then
                With Me
            .ID = nsBDStructure.nsFunction.ModFonction.Nz(lEnr.Item("ID"))
            .Nom = nsBDStructure.nsFunction.ModFonction.Nz(lEnr.Item("Nom"))
            .Prenom = nsBDStructure.nsFunction.ModFonction.Nz(lEnr.Item("Prenom"))
            ' With Option Strict Off, the NzNumeric result is converted implicitly to Long here,
            ' to Double for ChampsReelDouble and to Byte for ChampsOctet.
            .Ages = nsBDStructure.nsFunction.ModFonction.NzNumeric(lEnr.Item("Ages"))
            .DateNaissance = nsBDStructure.nsFunction.ModFonction.NzDate(lEnr.Item("DateNaissance"))
            .ChampsLongeur50 = nsBDStructure.nsFunction.ModFonction.Nz(lEnr.Item("ChampsLongeur50"))
            .ChampsReelDouble = nsBDStructure.nsFunction.ModFonction.NzNumeric(lEnr.Item("ChampsReelDouble"))
            .ChampsMemo = nsBDStructure.nsFunction.ModFonction.Nz(lEnr.Item("ChampsMemo"))
            .ChampsOctet = nsBDStructure.nsFunction.ModFonction.NzNumeric(lEnr.Item("ChampsOctet"))
            ' A code of 0 marks a successful load.
            .clErreur.ID = 0
            .clErreur.Description = "Chargement Effectué"
        End With
            Else
                With Me
            ' A code of 1 means no row matched, and every field keeps the value it had before the
            ' call.
            .clErreur.ID = 1
            .clErreur.Description = "Aucun Enregistrement"
        End With
            End If

            ' Close runs on both branches, so the reader is released whether or not a row was
            ' found.
            lEnr.Close()
            lEnr = Nothing
        End Function

        ''' <summary>
        ''' AjouterID is not given an ID; its return value becomes this object's ID, so a later
        ''' zUpdate targets the row just inserted.
        ''' </summary>
        Public Function zAddNewID()
            With Me
        .ID = nsBDStructure.Tables.ModFunction.TBL_TypeDonner.AjouterID(.Nom, .Prenom, .Ages, .DateNaissance, .ChampsLongeur50, .ChampsReelDouble, .ChampsMemo, .ChampsOctet)
    End With
        End Function

        ''' <summary>
        ''' Passes every field, including ones never loaded or set, which still hold their type
        ''' defaults, so load or fill the object before calling this.
        ''' </summary>
        Public Function zUpdate()
            With Me
        Call nsBDStructure.Tables.ModFunction.TBL_TypeDonner.Modifier(.ID, .Nom, .Prenom, .Ages, .DateNaissance, .ChampsLongeur50, .ChampsReelDouble, .ChampsMemo, .ChampsOctet)
    End With
        End Function

        'Constructeur
        Sub New(ByVal pID As String)
            MyBase.New()
            ' Loading in the constructor still yields an object when no row matches; inspect
            ' clErreur.ID, which is 1 in that case.
            zLoad(pID)
        End Sub

    ''' <summary>
    ''' Gives an empty object whose fields are set before zAddNew or zAddNewID; clErreur is still
    ''' created by the base constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        End Sub
    End Class

End Namespace
