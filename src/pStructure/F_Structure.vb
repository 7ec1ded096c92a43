' Compares an Access database file next to the executable with the structure ModStructure checks
' it against, lists the differences, and applies the kinds of change the user selects. The buttons
' enforce an order: Connexion opens the database, Recherche checks and lists differences, B_MAJ
' applies the ticked change types and lists again, and Fermer closes the connection. ModgenBD and
' ModStructure hold the connection and pending changes that these steps share.
Imports pStructure.nsBDStructure
Namespace Global.pStructure
Partial Public Class F_Structure
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Connexion "
    Private Sub Bt_Connexion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Connexion.Click
        Connexion()
    End Sub
    Function Connexion()
        Dim lRep, lLien As String

        lRep = System.Windows.Forms.Application.StartupPath
        ' StartupPath may or may not end with a backslash, so one is added only when missing,
        ' giving e.g. "C:\App\bdStructure.mdb" rather than "C:\Appbd...".
        If Strings.Right(lRep, 1) <> "\" Then lRep = lRep & "\"

        lLien = lRep & "bdStructure.mdb"
        lLien = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & lLien & ";User Id=;Password=;"
        ' The same Jet connection string goes to both ModgenBD and ModStructure, with OleDb given
        ' as the provider type.
        nsBDStructure.ModgenBD.Initialise(lLien)

        nsBDStructure.nsStructure.ModStructure.Connexion(lLien, nsBDStructure.nsStructure.Enum_TypeProviderConnexion.Oledb)

        ' Only ModgenBD's connection state decides; once it is open, Connexion is disabled so the
        ' connection is not opened twice, and on failure it stays enabled for a retry.
        If nsBDStructure.ModgenBD.clBaseDonne.BaseDonne.State = ConnectionState.Open Then
            Bt_Recherche.Enabled = True
            Bt_Connexion.Enabled = False
        Else
            Bt_Recherche.Enabled = False
        End If
    End Function
#End Region


#Region " Affichage "
    Private Sub Bt_Recherche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Recherche.Click
        ' Both buttons stay disabled while the check runs, so it cannot be started again or the
        ' form closed partway through.
        Bt_Recherche.Enabled = False
        Bt_Fermer.Enabled = False
        Affiche()
        Bt_Fermer.Enabled = True
        Bt_Recherche.Enabled = True

        GroupBox_Modification.Enabled = True
    End Sub

    Function Affiche()

        ' Verification runs before every listing, including the one after an update.
        nsBDStructure.nsStructure.ModStructure.Verification()

        nsBDStructure.nsStructure.ModStructure.Affiche(ListView_Modification)


    End Function
#End Region


#Region " Mise a jour "
    Private Sub B_MAJ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_MAJ.Click
        ' lValueCode starts at zero and each ticked box adds its member, e.g. ColumnAdd plus
        ' TableAdd gives the sum of those two values.
        Dim lValueCode As nsBDStructure.nsStructure.EnumStructureModification

        If CheckBox_Colonnes_ColumnAdd.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.ColumnAdd
        If CheckBox_Colonnes_ColumnDelete.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.ColumnDelete

        If CheckBox_Colonnes_UpdateLen.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.ColumnModifiedLen
        If CheckBox_Colonnes_UpdateType.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.ColumnModifiedType


        If CheckBox_Table_TableAdd.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.TableAdd
        If CheckBox_Table_TableDrop.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.TableDelete

        If CheckBox_FK_FKAdd.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.FK_Add


        If CheckBox_FK_FKDelete.Checked Then _
            lValueCode += nsBDStructure.nsStructure.EnumStructureModification.FK_Delete

        ' Nothing is run when ModStructure holds no pending modifications.
        If nsBDStructure.nsStructure.ModStructure.lColModification.Count = 0 Then
            MsgBox("Aucune modification a effectuer sur la base", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' A selection whose sum equals All is refused with a message.
        If lValueCode = nsBDStructure.nsStructure.EnumStructureModification.All Then
            MsgBox("Impossible d'effectuer la mise à jour compléte de la base. Séléctionnée au moins un type de mise a jour")
            Exit Sub
        End If

        Bt_Fermer.Enabled = False
        Bt_Recherche.Enabled = False
        GroupBox_Modification.Enabled = False


        ' The interval is set on ModStructure before the update call.
        nsBDStructure.nsStructure.ModStructure.SleepInterval = 500
        nsBDStructure.nsStructure.ModStructure.Sql_UpdateDataBase(nsBDStructure.ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access, lValueCode, True)

        ' The wait blocks the UI thread for two seconds before listing again.
        System.Threading.Thread.Sleep(2000)              ' attendre que ca finisse. car pas possible d'affiche
        Affiche()
        Bt_Fermer.Enabled = True
        Bt_Recherche.Enabled = True
        GroupBox_Modification.Enabled = True
    End Sub

    Private Sub Bt_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Fermer.Click
        ' The shared connection is closed through ModgenBD before the form closes.
        nsBDStructure.ModgenBD.Ferme()
        Me.Close()
    End Sub

#End Region

    Private Sub F_Structure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MsgBox("Pour voir afficher des modifications, aller dans la base donnée, modifier la longeur des champs, leur type, supprimer des cléf étrangere, ... " & vbCrLf & "ensuite relancé le logiciel, il remetra la base comme d'origine.", MsgBoxStyle.Information)
        ' Checking and modifying stay unavailable until Connexion has opened the database.
        Bt_Recherche.Enabled = False
        GroupBox_Modification.Enabled = False

    End Sub

End Class
End Namespace
