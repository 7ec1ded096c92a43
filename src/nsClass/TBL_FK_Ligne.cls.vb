' Row object for TBL_FK: it inherits the field properties and the error holder, and moves them to
' and from the database through TBL_FK and the shared clBaseDonne. zLoad fills the fields from the
' row with the given ID and records the outcome in clErreur. The add and update methods send the
' current fields.
Imports pStructure.nsBDStructure.Tables.ModFunction
Imports pStructure.nsBDStructure.nsFunction.ModFonction

Namespace nsClass
Public Class TBL_FK_Ligne
    Inherits zCl_TBL_FK_Chp

	Public Function zAddNew()
		With Me
			Call TBL_FK.Ajouter(.ID, .ID_PK, .Libelle, .Description)
		End With
	End Function
	Public Function zLoad(ByVal pID As Long)
		Dim lEnr As System.Data.OleDb.OleDbDataReader = clBaseDonne.Enregistrement("Select * From [TBL_FK] Where ID = " & pID & "")
		If lEnr.Read() Then
			With Me
				.ID = CLng(NzNumeric(lEnr("ID")))
				.ID_PK = CLng(NzNumeric(lEnr("ID_PK")))
				.Libelle = Nz(lEnr("Libelle"))
				.Description = Nz(lEnr("Description"))
				.clErreur.ID = 0
				.clErreur.Description = "Chargement Effectué"
			End With
		Else
			With Me
				' Code 1 means no row matched, and the fields keep their previous values.
				.clErreur.ID = 1
				.clErreur.Description = "Aucun Enregistrement"
			End With
		End If
		lEnr.Close()
		lEnr = Nothing
	End Function
	Public Function zAddNewID()
		With Me
			' AjouterID produces the new ID, which is stored back so that a later zUpdate targets
			' the new row; zAddNew sends the ID the object already holds.
			.ID = CLng(TBL_FK.AjouterID(.ID_PK, .Libelle, .Description))
		End With
	End Function
	Public Function zUpdate()
		With Me
			Call TBL_FK.Modifier(.ID, .ID_PK, .Libelle, .Description)
		End With
	End Function

	Public Sub New(ByVal pID As Long)
		Me.New()
		zLoad(pID)
	End Sub
	Public Sub New()
		MyBase.New()
	End Sub
End Class
End Namespace
