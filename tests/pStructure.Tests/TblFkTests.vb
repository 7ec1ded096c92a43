Imports System.Windows.Forms
Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsClass
Imports Xunit

''' <summary>
''' Exercises the generated TBL_FK classes against a reference database. zClass_TBL_FK writes, reads
''' and fills WinForms controls, and TBL_FK_Ligne handles one row. TBL_FK_DataSet edits rows in
''' memory and writes them back, while TBL_FK_DataReader reads forward. Table() reconnects and
''' inserts rows 1 and 2, and Libelles reads the stored result back. Column headers and grid options
''' are shared state, so a change made in one test can be seen by later ones.
''' </summary>
Public Class TblFkTests

    ''' <summary>A reference database with the TBL_FK rows 1 (PK 1 "A") and 2 (PK 2 "B").</summary>
    Private Shared Function Table() As zClass_TBL_FK
        TestDb.ConnectReference()
        Dim lTable As New zClass_TBL_FK
        lTable.Ajouter(1, 1, "A", "a")
        lTable.Ajouter(2, 2, "B", "b")
        Return lTable
    End Function

    Private Shared Function Libelles() As String
        ' An empty table gives an empty string, which the delete test relies on.
        Return String.Join(",", ModgenBD.clBaseDonne.Collection_("Select [Libelle] From [TBL_FK] Order By [ID]").Cast(Of Object).Select(Function(o) CStr(o)))
    End Function

    <Fact>
    Public Sub Ajouter_AndAjouterID_InsertRows()
        Dim lTable As zClass_TBL_FK = Table()
        ' Without an ID argument the next ID is chosen and returned as text: after rows 1 and 2 it
        ' is 3.
        Assert.Equal("3", lTable.AjouterID(1, "C", "c"))
        Assert.Equal("A,B,C", Libelles())
    End Sub

    <Fact>
    Public Sub Modifier_AndUpdate_ChangeRows()
        Dim lTable As zClass_TBL_FK = Table()
        lTable.Modifier(1, 2, "A2", "a2")
        ' Update takes field and value pairs then a where clause, runs it and returns the SQL; the
        ' apostrophe in the text is doubled.
        Assert.Equal("Update [TBL_FK] set [Libelle] = 'l''x' ,[ID_PK] = 1  Where [ID] = 2", lTable.Update(eTBL_FK.Libelle, "l'x", eTBL_FK.ID_PK, 1, "[ID] = 2"))
        Assert.Equal("A2,l'x", Libelles())
        Assert.Equal("2", lTable.Valeur(eTBL_FK.ID_PK, "[ID] = 1"))
    End Sub

    <Fact>
    Public Sub Supprimer_ByFields_ThenAll()
        Dim lTable As zClass_TBL_FK = Table()
        ' Only the row matching every given field is deleted; the call with no arguments below
        ' clears the table.
        lTable.Supprimer(pID_PK:=2, pLibelle:="B")
        Assert.Equal("A", Libelles())
        lTable.Supprimer()
        Assert.Equal("", Libelles())
    End Sub

    <Fact>
    Public Sub Affiche_ComboBoxes()
        Dim lTable As zClass_TBL_FK = Table()
        Dim lCombo As New ComboBox
        Dim lHash As Hashtable = lTable.Affiche(lCombo, eTBL_FK.Libelle, eTBL_FK.ID)
        Assert.Equal(2L, CLng(lHash("B")))
        lTable.Affiche(lCombo, eTBL_FK.Description)
        ' With no field and an empty clSelect nothing is added, and no call clears the items, so
        ' the list holds A, B then a, b.
        lTable.Affiche(lCombo)
        Assert.Equal({"A", "B", "a", "b"}, lCombo.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())

        lTable.clSelect.Add(eTBL_FK.Libelle)
        lTable.Affiche(lCombo)
        Assert.Equal(6, lCombo.Items.Count)

        Dim lBound As New ComboBox
        Assert.Equal(2, lTable.AfficheID(lBound, eTBL_FK.Libelle).Rows.Count)
        Assert.Equal("Libelle", lBound.DisplayMember)
        Dim lTable2 As DataTable = lTable.AfficheID(lBound, "[Libelle] & '-' & [Description]", eTBL_FK.ID)
        ' A SQL expression is shown through a computed column named ChampsConcatener_ComboBox; row
        ' 1 gives B-b.
        Assert.Equal("B-b", lTable2.Rows(1)("ChampsConcatener_ComboBox"))
    End Sub

    <Fact>
    Public Sub Affiche_ListBoxListViewAndDataGrid()
        Dim lTable As zClass_TBL_FK = Table()
        Dim lList As New ListBox
        lTable.Affiche(lList)
        Assert.Equal(0, lList.Items.Count)
        lTable.clSelect.Add(eTBL_FK.Libelle)
        lTable.Affiche(lList)
        Assert.Equal(2, lList.Items.Count)

        Dim lView As New ListView
        ' HeaderText is shared column metadata, so it is cleared right after the call to keep
        ' later tests on the default header.
        Tables.ModFunction.TBL_FK.Colonnes.Libelle.HeaderText = "Nom"
        lTable.Affiche(lView, eTBL_FK.Libelle, eTBL_FK.Description, eTBL_FK.ID)
        Tables.ModFunction.TBL_FK.Colonnes.Libelle.HeaderText = ""
        ' Of the three fields only two become columns; the last one, ID, goes into each item's
        ' Tag.
        Assert.Equal({"Nom", "Description"}, lView.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray())
        Assert.Equal("b", lView.Items(1).SubItems(1).Text)
        Assert.Equal("2", CStr(lView.Items(1).Tag))

        Dim lGrid As New DataGrid
        zClass_TBL_FK.clDataGridOption.AllowEdit = True
        lTable.Affiche(lGrid, eTBL_FK.Libelle, eTBL_FK.Description)
        zClass_TBL_FK.clDataGridOption.AppliqueStyle(lGrid)
        Assert.Equal({"Libelle", "Description"}, lGrid.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.HeaderText).ToArray())
        Dim lRows As DataTable = CType(lGrid.DataSource, DataTable)
        lRows.Rows(0)("Libelle") = "Edit"
        zClass_TBL_FK.clDataGridOption.Update()
        Assert.Equal("Edit,B", Libelles())
    End Sub

    <Fact>
    Public Sub Where_SelectAndOrderBy_FilterChooseAndSort()
        Dim lTable As zClass_TBL_FK = Table()
        lTable.AjouterID(1, "C", "c")
        lTable.clWhere.Nouveau()
        ' The trailing numbers on these two conditions produce the parentheses in the expected
        ' SQL, and the Or given with the first joins it to the second.
        lTable.clWhere.Add(eTBL_FK.ID_PK, EnumSigne.Egale, 1, EnumAndOr.Or, 1, 0, 0, 0)
        lTable.clWhere.Add(eTBL_FK.Libelle, EnumSigne.Str_Egale, "B", EnumAndOr.And, 0, 0, 0, 1)
        lTable.clWhere.WhereSupp = "[ID] > 1"
        Assert.Equal(" Where ([ID_PK] = 1 or [Libelle] = 'B') and [ID] > 1", lTable.clWhere.Sql)
        lTable.clSelect.Add(eTBL_FK.Libelle, "Nom")
        lTable.clSelect.Add(eTBL_FK.ID)
        lTable.clOrderBy.Nouveau()
        lTable.clOrderBy.Add(eTBL_FK.Libelle, Enum_Order.DESC)
        Dim lView As New ListView
        lTable.Affiche(lView)
        Assert.Equal("Nom", lView.Columns(0).Text)
        ' Rows kept are 2 (Libelle B) and 3 (ID_PK 1); row 1 matches ID_PK 1 but fails ID > 1.
        ' Sorted by Libelle descending they give C, B.
        Assert.Equal({"C", "B"}, lView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        lTable.clWhere.Add(eTBL_FK.ID, EnumSigne.Egale, 3)
        ' The new condition comes after the group, so the And stored with the second condition now
        ' appears.
        Assert.Equal(" Where ([ID_PK] = 1 or [Libelle] = 'B') And [ID] = 3 and [ID] > 1", lTable.clWhere.Sql)
    End Sub

    <Fact>
    Public Sub Ligne_LoadsAddsAndUpdates()
        Table()
        Dim lLigne As New TBL_FK_Ligne(2)
        Assert.Equal(0L, lLigne.clErreur.ID)
        ' ID_PK called with an argument gives the TBL_PK row the key points to: row 2 has ID_PK 2,
        ' whose Libelle is Deux.
        Assert.Equal("Deux", lLigne.ID_PK(CByte(1)).Libelle)
        Assert.Equal(1L, New TBL_FK_Ligne(9).clErreur.ID)
        lLigne.ID = 7 : lLigne.Libelle = "G"
        lLigne.zAddNew()
        ' zAddNewID stores the same values again under the next ID, 8, and keeps that ID in the
        ' object, so zUpdate below changes row 8.
        lLigne.zAddNewID()
        Assert.Equal(8L, lLigne.ID)
        lLigne.Libelle = "H"
        lLigne.zUpdate()
        Assert.Equal("A,B,G,H", Libelles())
    End Sub

    <Fact>
    Public Sub DataSet_LoadsChangesAndWritesBack()
        Table()
        Dim lSet As New TBL_FK_DataSet
        lSet.Load(True)
        Assert.Equal(2, lSet.Count)
        Assert.Equal(1, lSet.Existe("b", eTBL_FK.Libelle, False, True))
        lSet.Item(0).Libelle = "A2"
        lSet.Add(3, 2, "C", Nothing)
        ' Remove keeps the row's place: C, added at index 2, is still found at 2 after index 1 is
        ' removed, and Affiche skips the removed row.
        lSet.Remove(1)
        Assert.Equal(2, lSet.Existe("C", eTBL_FK.Libelle))
        Dim lView As New ListView
        lSet.Affiche(lView, eTBL_FK.Libelle)
        Assert.Equal({"A2", "C"}, lView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        lSet.Update()
        Assert.Equal("A2,C", Libelles())

        lSet.Affiche(lView, eTBL_FK.Libelle, eTBL_FK.ID)
        ' This Affiche uses the bracketed column name as header and, unlike zClass_TBL_FK.Affiche,
        ' shows ID as a column rather than a Tag.
        Assert.Equal("[Libelle]", lView.Columns(0).Text)
        Assert.Equal("3", lView.Items(1).SubItems(1).Text)

        ' A row that the database refuses (no TBL_PK 9) stays pending for the next Update.
        lSet.Add(4, 9, "D", Nothing)
        ' Boxes returns 1 for the Update the database refuses, then 0 once the pending row points
        ' at an existing TBL_PK row.
        Assert.Equal(1, TestDb.Boxes(Sub() lSet.Update()))
        lSet.Item(lSet.Existe("D", eTBL_FK.Libelle)).ID_PK = 1
        Assert.Equal(0, TestDb.Boxes(Sub() lSet.Update()))
        Assert.Equal("A2,C,D", Libelles())

        Dim lOne As New TBL_FK_DataSet
        lOne.Load("[ID],[Libelle]", "[ID] = 3")
        Assert.Equal("C", lOne(0, eTBL_FK.Libelle))
    End Sub

    <Fact>
    Public Sub DataSet_OptimisedUpdate_WritesEachValueToItsColumn()
        Table()
        Dim lSet As New TBL_FK_DataSet
        lSet.Load("Select * From [TBL_FK] Order By [ID]")
        lSet.Item(1).ID_PK = 1
        lSet.Item(1).Libelle = "B2"
        ' Row 2 gets ID_PK 1 and B2 while its Description b must stay in place.
        lSet.Update(pUpdateCmdOptimise:=True)
        Assert.Equal("1|B2|b", ModgenBD.clBaseDonne.Valeur("Select [ID_PK] & '|' & [Libelle] & '|' & [Description] From [TBL_FK] Where [ID] = 2"))
    End Sub

    <Fact>
    Public Sub DataReader_ReadsTypedFields()
        Table()
        Dim lReader As New TBL_FK_DataReader
        lReader.zLoad("Select * From [TBL_FK] Order By [ID] Desc")
        Assert.True(lReader.zEnr.Read())
        Assert.Equal("2 2 B b", lReader.ID & " " & lReader.ID_PK & " " & lReader.Libelle & " " & lReader.Description)
        lReader.zClose()
        Assert.True(lReader.zEnr.IsClosed)
    End Sub

    <Fact>
    Public Sub DernierAjouterEtModifier_HoldTheLastRowWritten()
        Dim lTable As zClass_TBL_FK = Table()
        lTable.clOptions.MAJ_DernierAjouter = True
        lTable.clOptions.MAJ_DernierModifier = True
        lTable.Ajouter(5, 2, "E", "e")
        lTable.Modifier(1, 1, "A3", "a3")
        Assert.Equal("5 E", lTable.DernierAjouter.ID & " " & lTable.DernierAjouter.Libelle)
        Assert.Equal("1 A3", lTable.DernierModifier.ID & " " & lTable.DernierModifier.Libelle)
    End Sub

End Class
