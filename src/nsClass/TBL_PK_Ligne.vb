' Holds one TBL_PK record in memory. zCl_TBL_PK_Chp keeps the ID, Libelle and Description values
' plus an error object. TBL_PK_Ligne fills these values from the database, or passes them to
' ModFunction.TBL_PK routines that insert or modify the record. zLoad reports its outcome in
' clErreur: ID 0 when a row was loaded and 1 when none matched.
Imports System.Data.OleDb
Imports pStructure.nsBDStructure.Tables
Imports pStructure.nsBDStructure.nsFunction
Namespace nsClass
Public Class zCl_TBL_PK_Chp
    Private mvarID As Long
    Public Property ID() As Long
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Long)
            mvarID = Value
        End Set
    End Property
    Private mvarLibelle As String
    Public Property Libelle() As String
        Get
            Libelle = mvarLibelle
        End Get
        Set(ByVal Value As String)
            mvarLibelle = Value
        End Set
    End Property
    Private mvarDescription As String
    Public Property Description() As String
        Get
            Description = mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property

    Private mvarclErreur As zClassErreurDeClass
    Public Property clErreur() As zClassErreurDeClass
        Get
            clErreur = mvarclErreur
        End Get
        Set(ByVal Value As zClassErreurDeClass)
            mvarclErreur = Value
        End Set
    End Property

    Public Sub New()
        ' The error object exists from construction, so zLoad can set clErreur without checking
        ' for Nothing.
        mvarclErreur = New zClassErreurDeClass
    End Sub

End Class

Public Class TBL_PK_Ligne
    Inherits zCl_TBL_PK_Chp

    Public Function zAddNew()

        With Me
            Call ModFunction.TBL_PK.Ajouter(.ID, .Libelle, .Description)
        End With
    End Function

    ''' <summary>
    ''' zLoad(7) runs "Select * From [TBL_PK] Where ID = 7" and copies the first row read. When
    ''' nothing matches, the fields keep their previous values and only clErreur changes.
    ''' </summary>
    Public Function zLoad(ByVal pID As Long)
        Dim lMySql As String
        Dim lMyEnr As OleDbDataReader

        lMySql = "Select * From [TBL_PK] Where ID = " & CStr(pID) & ""
        lMyEnr = ModgenBD.clBaseDonne.Enregistrement(lMySql)
        If lMyEnr.Read = True Then
            With Me
                .ID = ModFonction.NzNumeric(lMyEnr("ID"))
                .Libelle = ModFonction.Nz(lMyEnr("Libelle"))
                .Description = ModFonction.Nz(lMyEnr("Description"))

                Me.clErreur.ID = 0
                Me.clErreur.Description = "Chargement Effectué"
            End With
        Else
            With Me
                Me.clErreur.ID = 1
                Me.clErreur.Description = "Aucun Enregistrement"
            End With
        End If
        lMyEnr.Close()
        lMyEnr = Nothing
    End Function

    ''' <summary>
    ''' Replaces this object's ID with the value AjouterID returns.
    ''' </summary>
    Public Function zAddNewID()
        With Me
            .ID = CLng(ModFunction.TBL_PK.AjouterID(.Libelle, .Description))
        End With
    End Function

    Public Function zUpdate()
        With Me
            Call ModFunction.TBL_PK.Modifier(.ID, .Libelle, .Description)
        End With
    End Function

    ''' <summary>
    ''' Loads the row at once, so clErreur.ID tells the caller whether it was found.
    ''' </summary>
    Public Sub New(ByVal pID As Long)
        MyBase.New()
        zLoad(pID)
    End Sub

    Public Sub New()
        MyBase.New()

    End Sub

End Class
End Namespace
