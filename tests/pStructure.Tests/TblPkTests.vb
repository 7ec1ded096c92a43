Imports System.Windows.Forms
Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsClass
Imports Xunit

''' <summary>
''' Exercises the generated TBL_PK classes against a reference database whose TBL_PK already holds 1
''' Un and 2 Deux, so Table() only reconnects. The tests write through zClass_TBL_PK and fill
''' ComboBox, ListBox, ListView and DataGrid controls. They filter and sort with clWhere, clSelect
''' and clOrderBy, and check TBL_PK_Ligne, TBL_PK_DataSet and TBL_PK_DataReader. Results are read
''' back from the database through Libelles.
''' </summary>
Public Class TblPkTests

    ''' <summary>A reference database, whose TBL_PK holds 1 "Un" and 2 "Deux".</summary>
    Private Shared Function Table() As zClass_TBL_PK
        TestDb.ConnectReference()
        Return New zClass_TBL_PK
    End Function

    Private Shared Function Libelles() As String
        Return String.Join(",", ModgenBD.clBaseDonne.Collection_("Select [Libelle] From [TBL_PK] Order By [ID]").Cast(Of Object).Select(Function(o) CStr(o)))
    End Function

    <Fact>
    Public Sub Ajouter_AndAjouterID_InsertRows()
        Dim lTable As zClass_TBL_PK = Table()
        lTable.Ajouter(5, "Cinq", "c")
        ' The next ID follows the highest one: with 1, 2 and 5 stored, AjouterID returns 6.
        Assert.Equal("6", lTable.AjouterID("Six", "s"))
        Assert.Equal("Un,Deux,Cinq,Six", Libelles())
    End Sub

    <Fact>
    Public Sub Modifier_AndUpdate_ChangeRows()
        Dim lTable As zClass_TBL_PK = Table()
        lTable.Modifier(1, "Un2", "u2")
        ' The ID pair moves row 2 to key 3, which is why Valeur below finds dx under [ID] = 3.
        Dim lSql As String = lTable.Update(eTBL_PK.Libelle, "D'x", eTBL_PK.Description, "dx", eTBL_PK.ID, 3, "[ID] = 2")
        Assert.Contains("[Libelle] = 'D''x'", lSql)
        Assert.Equal("Un2,D'x", Libelles())
        Assert.Equal("dx", lTable.Valeur(eTBL_PK.Description, "[ID] = 3"))
    End Sub

    <Fact>
    Public Sub Supprimer_ByFields_ThenAll()
        Dim lTable As zClass_TBL_PK = Table()
        ' Row 2 is deleted because both its ID and its Description d match.
        lTable.Supprimer(pID:=2, pDescription:="d")
        Assert.Equal("Un", Libelles())
        lTable.Supprimer()
        Assert.Equal("", Libelles())
    End Sub

    <Fact>
    Public Sub Affiche_ComboBoxes()
        Dim lTable As zClass_TBL_PK = Table()
        Dim lCombo As New ComboBox
        lCombo.Items.Add("déjà")
        lTable.Affiche(lCombo)
        ' Without a field and with an empty clSelect nothing is added, and the item already
        ' present is kept.
        Assert.Equal(1, lCombo.Items.Count)
        Assert.Equal(2L, CLng(lTable.Affiche(lCombo, eTBL_PK.Libelle, eTBL_PK.ID)("Deux")))
        lTable.Affiche(lCombo, eTBL_PK.Description)
        ' Each call appends: the earlier item, then the Libelle values, then the Description
        ' values.
        Assert.Equal({"déjà", "Un", "Deux", "u", "d"}, lCombo.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())

        Dim lBound As New ComboBox
        ' AfficheID returns the bound table with the ID column first.
        Assert.Equal("ID", lTable.AfficheID(lBound, eTBL_PK.Libelle).Columns(0).ColumnName)
        Assert.Equal("Un (u)", lTable.AfficheID(lBound, "[Libelle] & ' (' & [Description] & ')'", eTBL_PK.ID).Rows(0)("ChampsConcatener_ComboBox"))
    End Sub

    <Fact>
    Public Sub Affiche_ListBoxListViewAndDataGrid_HeadersFallBackToTheColumnName()
        Dim lTable As zClass_TBL_PK = Table()
        Dim lList As New ListBox
        lTable.clSelect.Add(eTBL_PK.Description)
        lTable.Affiche(lList)
        Assert.Equal({"u", "d"}, lList.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())

        Dim lView As New ListView
        Tables.ModFunction.TBL_PK.Colonnes.Description.HeaderText = "Détail"
        lTable.Affiche(lView, eTBL_PK.Libelle, eTBL_PK.Description, eTBL_PK.ID)
        Tables.ModFunction.TBL_PK.Colonnes.Description.HeaderText = ""
        ' An empty HeaderText falls back to the column name Libelle; the ID field passed last does
        ' not get a column.
        Assert.Equal({"Libelle", "Détail"}, lView.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray())

        Dim lGrid As New DataGrid
        zClass_TBL_PK.clDataGridOption.AllowEdit = True
        lTable.Affiche(lGrid, eTBL_PK.Libelle, eTBL_PK.Description)
        zClass_TBL_PK.clDataGridOption.AppliqueStyle(lGrid)
        Assert.Equal({"Libelle", "Description"}, lGrid.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.HeaderText).ToArray())
        ' Row 1 of the bound table is ID 2, so Update changes Deux to Edit.
        CType(lGrid.DataSource, DataTable).Rows(1)("Libelle") = "Edit"
        zClass_TBL_PK.clDataGridOption.Update()
        Assert.Equal("Un,Edit", Libelles())
    End Sub

    <Fact>
    Public Sub Where_SelectAndOrderBy_FilterChooseAndSort()
        Dim lTable As zClass_TBL_PK = Table()
        lTable.AjouterID("Trois", "t")
        lTable.clWhere.Nouveau()
        ' The Or given here joins this condition to the next one.
        lTable.clWhere.Add(eTBL_PK.Libelle, EnumSigne.Like_PourPour, "o", EnumAndOr.Or)
        lTable.clWhere.Add(eTBL_PK.ID, EnumSigne.Egale, 1)
        ' Activer False leaves the conditions stored but unused, so all three rows appear.
        lTable.clWhere.Activer = False
        lTable.clSelect.Add(eTBL_PK.Libelle, "Nom")
        lTable.clOrderBy.Nouveau()
        lTable.clOrderBy.Add(eTBL_PK.ID, Enum_Order.DESC)
        Dim lView As New ListView
        lTable.Affiche(lView)
        Assert.Equal(3, lView.Items.Count)
        lTable.clWhere.Activer = True
        lTable.Affiche(lView)
        Assert.Equal("Nom", lView.Columns(0).Text)
        ' Trois matches the Like condition on o and Un the ID = 1 condition, while Deux matches
        ' neither. ID descending puts Trois (3) before Un (1).
        Assert.Equal({"Trois", "Un"}, lView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
    End Sub

    <Fact>
    Public Sub Where_OnTextWithAnApostrophe_FindsItsRow()
        Dim lTable As zClass_TBL_PK = Table()
        lTable.Ajouter(3, "Prune d'Ente", "p")
        lTable.clWhere.Nouveau()
        ' The apostrophe in the value must not break the where clause; the row is found and its
        ' Description p shown.
        lTable.clWhere.Add(eTBL_PK.Libelle, EnumSigne.Str_Egale, "Prune d'Ente")
        Dim lCombo As New ComboBox
        lTable.Affiche(lCombo, eTBL_PK.Description)
        Assert.Equal({"p"}, lCombo.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
    End Sub

    <Fact>
    Public Sub DataGrid_AppliqueStyleInAffiche_EditsAComboColumnWithItsCombo()
        Dim lTable As zClass_TBL_PK = Table()
        Dim lValeurs As New Collection
        lValeurs.Add("Un") : lValeurs.Add("Deux")
        Tables.ModFunction.TBL_PK.Colonnes.Libelle.Style = nsFunction.ModFonction.EnumDataGridStyle.Combo
        Tables.ModFunction.TBL_PK.Colonnes.Libelle.Valeurs = lValeurs
        ' With AppliqueStyleInAffiche set, Affiche applies the column styles itself, so no
        ' AppliqueStyle call is made here.
        zClass_TBL_PK.clDataGridOption.AppliqueStyleInAffiche = True
        Dim lForm As New Form
        Dim lGrid As New DataGrid With {.Dock = DockStyle.Fill}
        lForm.Controls.Add(lGrid)
        ' The form is shown so the grid has a window and can host its combo editor.
        lForm.Show()
        Try
            zClass_TBL_PK.clDataGridOption.AllowEdit = True
            lTable.Affiche(lGrid, eTBL_PK.Libelle, eTBL_PK.Description)
            ' Entering row 1, column 0 opens the combo on the Libelle of that row, Deux.
            lGrid.CurrentCell = New DataGridCell(1, 0)
            Dim lCombo As ComboBox = lGrid.Controls.OfType(Of ComboBox)().Single()
            Assert.True(lCombo.Visible)
            Assert.Equal("Deux", lCombo.Text)
        Finally
            ' The style and the shared option are set back so later tests get plain text columns.
            Tables.ModFunction.TBL_PK.Colonnes.Libelle.Style = nsFunction.ModFonction.EnumDataGridStyle.Text
            zClass_TBL_PK.clDataGridOption.AppliqueStyleInAffiche = False
            lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Ligne_LoadsAddsAndUpdates()
        Table()
        Dim lLigne As New TBL_PK_Ligne(2)
        Assert.Equal("0 Deux", lLigne.clErreur.ID & " " & lLigne.Libelle)
        ' Loading a missing ID leaves clErreur.ID at 1.
        Assert.Equal(1L, New TBL_PK_Ligne(9).clErreur.ID)
        lLigne.ID = 7 : lLigne.Libelle = "Sept"
        lLigne.zAddNew()
        ' zAddNew has stored row 7; zAddNewID stores the same values under the next ID, 8, and
        ' keeps it in the object for zUpdate.
        lLigne.zAddNewID()
        Assert.Equal(8L, lLigne.ID)
        lLigne.Libelle = "Huit"
        lLigne.zUpdate()
        Assert.Equal("Un,Deux,Sept,Huit", Libelles())
    End Sub

    <Fact>
    Public Sub DataSet_LoadsChangesAndWritesBack()
        Table()
        Dim lSet As New TBL_PK_DataSet
        lSet.Load(True)
        Assert.Equal(2, lSet.Count)
        ' With both flags True, the spaced lower-case text still finds Deux at index 1.
        Assert.Equal(1, lSet.Existe(" deux ", eTBL_PK.Libelle, True, True))
        lSet.Item(0).Description = "u2"
        lSet.Add(3, "Trois", Nothing)
        lSet.Remove(1)
        ' Remove keeps index positions: Trois, added at 2, is still at 2 after index 1 is removed.
        Assert.Equal(2, lSet.Existe("Trois", eTBL_PK.Libelle))
        lSet.Update()
        Assert.Equal("Un,Trois", Libelles())

        Dim lView As New ListView
        lSet.Affiche(lView, eTBL_PK.Libelle, eTBL_PK.Description)
        Assert.Equal("u2", lView.Items(0).SubItems(1).Text)

        Dim lOne As New TBL_PK_DataSet
        lOne.Load("[ID],[Libelle]", "[ID] = 3")
        Assert.Equal("Trois", lOne(0, eTBL_PK.Libelle))

        ' A row that the database refuses (ID 1 is taken) stays pending for the next Update.
        Dim lPart As New TBL_PK_DataSet
        ' Only row 3 is loaded, so the row added next sits at index 1.
        lPart.Load("*", "[ID] = 3")
        lPart.Add(1, "Quatre", Nothing)
        ' ID 1 already exists, so Boxes returns 1 and the row stays pending; with ID 4 the next
        ' Update gives 0.
        Assert.Equal(1, TestDb.Boxes(Sub() lPart.Update()))
        lPart.Item(1).ID = 4
        Assert.Equal(0, TestDb.Boxes(Sub() lPart.Update()))
        Assert.Equal("Un,Trois,Quatre", Libelles())
    End Sub

    <Fact>
    Public Sub DataSet_OptimisedUpdate_WritesEachValueToItsColumn()
        Table()
        Dim lSet As New TBL_PK_DataSet
        lSet.Load("Select * From [TBL_PK] Order By [ID]")
        lSet.Item(0).Description = "u2"
        lSet.Update(pUpdateCmdOptimise:=True)
        ' Only Description changes; Libelle keeps Un.
        Assert.Equal("Un|u2", ModgenBD.clBaseDonne.Valeur("Select [Libelle] & '|' & [Description] From [TBL_PK] Where [ID] = 1"))
    End Sub

    <Fact>
    Public Sub DataReader_ReadsTypedFields()
        Table()
        Dim lReader As New TBL_PK_DataReader
        lReader.zLoad("Select * From [TBL_PK] Where [ID] = 2")
        Assert.True(lReader.zEnr.Read())
        Assert.Equal("2 Deux d", lReader.ID & " " & lReader.Libelle & " " & lReader.Description)
        lReader.zClose()
        Assert.True(lReader.zEnr.IsClosed)
    End Sub

    <Fact>
    Public Sub DernierAjouterEtModifier_HoldTheLastRowWritten()
        Dim lTable As zClass_TBL_PK = Table()
        lTable.clOptions.MAJ_DernierAjouter = True
        lTable.clOptions.MAJ_DernierModifier = True
        lTable.Ajouter(5, "Cinq", "c")
        lTable.Modifier(2, "Deux2", "d2")
        Assert.Equal("5 Cinq", lTable.DernierAjouter.ID & " " & lTable.DernierAjouter.Libelle)
        Assert.Equal("2 Deux2", lTable.DernierModifier.ID & " " & lTable.DernierModifier.Libelle)
    End Sub

End Class
