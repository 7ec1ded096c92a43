Imports System.Windows.Forms
Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsClass
Imports Xunit

''' <summary>
''' Exercises the generated TBL_TypeDonner classes against a reference database; the table has a
''' text key and date, integer, double, memo and byte columns. Table() inserts A (Ages 30) and B
''' (Ages 40), and Noms reads names back ordered by Ages. The tests check how dates and numbers are
''' written to SQL, the GUID key from AjouterID, and filtering on a date. They also cover DataGrid
''' columns with combo and date picker editors, driven through reflection by EditCommit.
''' </summary>
Public Class TblTypeDonnerTests

    ''' <summary>
    ''' Shared birth date; B is stored one day and ten hours later, so a filter or delete on this
    ''' exact date matches only A.
    ''' </summary>
    Private Shared ReadOnly Naissance As New Date(1980, 12, 31)

    ''' <summary>A reference database with the rows "A" (Ages 30) and "B" (Ages 40, born a day later).</summary>
    Private Shared Function Table() As zClass_TBL_TypeDonner
        TestDb.ConnectReference()
        Dim lTable As New zClass_TBL_TypeDonner
        lTable.Ajouter("A", "Alpha", "Al", 30, Naissance, "L50", 1.5, "memo", 7)
        lTable.Ajouter("B", "Beta", "Be", 40, Naissance.AddDays(1).AddHours(10), "L50", 2.25, "memo", 8)
        Return lTable
    End Function

    Private Shared Function Noms() As String
        Return String.Join(",", ModgenBD.clBaseDonne.Collection_("Select [Nom] From [TBL_TypeDonner] Order By [Ages]").Cast(Of Object).Select(Function(o) CStr(o)))
    End Function

    <Fact>
    Public Sub Ajouter_AndAjouterID_WriteDatesNumbersAndAGuidKey()
        Dim lTable As zClass_TBL_TypeDonner = Table()
        ' 300 characters, more than the 255 of the shorter text columns, to check that the memo
        ' keeps them all.
        Dim lMemo As New String("m"c, 300)
        ' For the text key, AjouterID returns a new GUID string instead of a next number.
        Dim lID As String = lTable.AjouterID("Gamma", "Ga", 50, Naissance, "x", 3.75, lMemo, 255)
        Assert.True(Guid.TryParse(lID, Nothing))
        Dim lLigne As New TBL_TypeDonner_Ligne(lID)
        Assert.Equal(Naissance, lLigne.DateNaissance)
        Assert.Equal("3.75 255 300", lLigne.ChampsReelDouble.ToString(Globalization.CultureInfo.InvariantCulture) & " " & lLigne.ChampsOctet & " " & lLigne.ChampsMemo.Length)
        Assert.Equal("Alpha,Beta,Gamma", Noms())
        ' The date is stored with a midnight time part.
        Assert.Equal("1980-12-31 00:00:00", ModgenBD.clBaseDonne.ExecuteScalar("Select CAST([DateNaissance] AS TEXT) From [TBL_TypeDonner] Where [ID] = 'A'"))
    End Sub

    <Fact>
    Public Sub Modifier_AndUpdate_IncludingADate()
        Dim lTable As zClass_TBL_TypeDonner = Table()
        lTable.Modifier("A", "Alpha2", "Al", 31, Naissance.AddYears(1), "L", 1.5, "m", 1)
        Dim lSql As String = lTable.Update(eTBL_TypeDonner.DateNaissance, New Date(2001, 2, 3), eTBL_TypeDonner.ChampsReelDouble, 9.5, "[ID] = 'B'")
        ' The date is written as #MM/dd/yyyy#, so 3 February 2001 becomes #02/03/2001#, and the
        ' double keeps a dot decimal.
        Assert.Equal("Update [TBL_TypeDonner] set [DateNaissance] = #02/03/2001# ,[ChampsReelDouble] = 9.5  Where [ID] = 'B'", lSql)
        Assert.Equal(New Date(2001, 2, 3), New TBL_TypeDonner_Ligne("B").DateNaissance)
        ' Modifier moved A's date one year on, to 31 December 1981.
        Assert.Equal(Naissance.AddYears(1), New TBL_TypeDonner_Ligne("A").DateNaissance)
        Assert.Equal("Alpha2", lTable.Valeur(eTBL_TypeDonner.Nom, "[ID] = 'A'"))
    End Sub

    <Fact>
    Public Sub Supprimer_ByDateAndDouble_ThenAll()
        Dim lTable As zClass_TBL_TypeDonner = Table()
        Dim lCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' This culture uses a comma decimal separator, yet the delete on 1.5 and the date must
        ' still match row A. The Finally restores the previous culture for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            lTable.Supprimer(pDateNaissance:=Naissance, pChampsReelDouble:=1.5)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = lCulture
        End Try
        ' Only A matched, because B has another date and 2.25.
        Assert.Equal("Beta", Noms())
        lTable.Supprimer()
        Assert.Equal("", Noms())
    End Sub

    <Fact>
    Public Sub Affiche_ComboBoxAndListBox()
        Dim lTable As zClass_TBL_TypeDonner = Table()
        Dim lCombo As New ComboBox
        lTable.Affiche(lCombo)
        ' With a text key the hashtable maps Beta to the string B.
        Assert.Equal("B", lTable.Affiche(lCombo, eTBL_TypeDonner.Nom, eTBL_TypeDonner.ID)("Beta"))
        Assert.Equal("Beta", CType(lTable.AfficheID(lCombo, eTBL_TypeDonner.Nom).Rows(1)("Nom"), String))
        Dim lList As New ListBox
        lTable.Affiche(lList)
        ' An empty clSelect adds nothing to the ListBox.
        Assert.Equal(0, lList.Items.Count)
        lTable.clSelect.Add(eTBL_TypeDonner.Prenom)
        lTable.Affiche(lList)
        Assert.Equal(2, lList.Items.Count)
    End Sub

    <Fact>
    Public Sub Where_OnADate_SelectAndOrderBy()
        Dim lTable As zClass_TBL_TypeDonner = Table()
        lTable.clWhere.Nouveau()
        ' EnumSigne2ToSigne turns the InfEgale of EnumSigne2 into EnumSigne's InfEgale for a date;
        ' the value becomes #12/31/1980#.
        lTable.clWhere.Add(eTBL_TypeDonner.DateNaissance, ModgenBD.EnumSigne2ToSigne(EnumSigne2.InfEgale, ModgenBD.EnumTypeDonnerSQL.Date_Diese), Naissance)
        Assert.Equal(" Where [DateNaissance] <= #12/31/1980#", lTable.clWhere.Sql)
        lTable.clSelect.Add(eTBL_TypeDonner.Nom, "N")
        lTable.clOrderBy.Nouveau()
        lTable.clOrderBy.Add(eTBL_TypeDonner.Ages, Enum_Order.DESC)
        Dim lView As New ListView
        lTable.Affiche(lView)
        ' Alpha, born on 31 December 1980, passes <=; Beta, born on 1 January 1981 at 10:00, does
        ' not.
        Assert.Equal({"Alpha"}, lView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        lTable.clWhere.Activer = False
        lTable.Affiche(lView)
        ' Without the filter both rows come back, Ages descending: Beta (40) then Alpha (30).
        Assert.Equal({"Beta", "Alpha"}, lView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
    End Sub

    <Fact>
    Public Sub DataGrid_ComboAndDatePickerColumns_ChangeOnlyWhatTheUserChanges()
        Dim lTable As zClass_TBL_TypeDonner = Table()
        Dim lValeurs As New Collection
        lValeurs.Add("Alpha") : lValeurs.Add("Beta") : lValeurs.Add("Gamma")
        ' These styles are set on shared column metadata and are set back to Text in the Finally.
        Tables.ModFunction.TBL_TypeDonner.Colonnes.Nom.Style = nsFunction.ModFonction.EnumDataGridStyle.Combo
        Tables.ModFunction.TBL_TypeDonner.Colonnes.Nom.Valeurs = lValeurs
        Tables.ModFunction.TBL_TypeDonner.Colonnes.DateNaissance.Style = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
        Dim lForm As New Form
        Dim lGrid As New DataGrid With {.Dock = DockStyle.Fill}
        lForm.Controls.Add(lGrid)
        lForm.Show()
        Try
            zClass_TBL_TypeDonner.clDataGridOption.AllowEdit = True
            lTable.clOrderBy.Nouveau()
            ' Ordering by Ages fixes row 0 as A and row 1 as B.
            lTable.clOrderBy.Add(eTBL_TypeDonner.Ages)
            lTable.Affiche(lGrid, eTBL_TypeDonner.Nom, eTBL_TypeDonner.DateNaissance)
            ' AppliqueStyle turns the two styled columns into the combo and time picker column
            ' classes checked below.
            zClass_TBL_TypeDonner.clDataGridOption.AppliqueStyle(lGrid)
            Dim lStyles As GridColumnStylesCollection = lGrid.TableStyles(0).GridColumnStyles
            Assert.IsType(Of nsFunction.classDataGrid_ComboColumn)(lStyles(0))
            Assert.IsType(Of nsFunction.classDataGrid_TimePickerColumn)(lStyles(1))
            Dim lRows As DataTable = CType(lGrid.DataSource, DataTable)

            ' The grid edits and commits each cell it passes through; none is changed here.
            Dim lSource As CurrencyManager = CType(lGrid.BindingContext(lGrid.DataSource, lGrid.DataMember), CurrencyManager)
            For lRow As Integer = 0 To 1
                For lCol As Integer = 0 To 1
                    EditCommit(lStyles(lCol), lSource, lRow, Nothing)
                Next
            Next
            ' Entering and committing a cell without any change must leave the DataTable with no
            ' changes, so GetChanges gives Nothing.
            Assert.Null(lRows.GetChanges())

            ' The user picks another name in the first row and another date in the second.
            EditCommit(lStyles(0), lSource, 0, Sub() lGrid.Controls.OfType(Of ComboBox)().First().SelectedItem = "Gamma")
            EditCommit(lStyles(1), lSource, 1, Sub() lGrid.Controls.OfType(Of DateTimePicker)().First().Value = New Date(2002, 3, 4))
            Assert.Equal("Gamma", lRows.Rows(0)("Nom"))
            Assert.Equal(New Date(2002, 3, 4), lRows.Rows(1)("DateNaissance"))
            zClass_TBL_TypeDonner.clDataGridOption.Update()
            ' Ordered by Ages: A (30) is now Gamma, while B (40) keeps Beta.
            Assert.Equal("Gamma,Beta", Noms())
            Assert.Equal(New Date(2002, 3, 4), New TBL_TypeDonner_Ligne("B").DateNaissance)
        Finally
            Tables.ModFunction.TBL_TypeDonner.Colonnes.Nom.Style = nsFunction.ModFonction.EnumDataGridStyle.Text
            Tables.ModFunction.TBL_TypeDonner.Colonnes.DateNaissance.Style = nsFunction.ModFonction.EnumDataGridStyle.Text
            lForm.Close()
        End Try
    End Sub

    ''' <summary>What the grid does with a column style when the user enters a cell, then leaves its row.</summary>
    Private Shared Sub EditCommit(ByVal pStyle As DataGridColumnStyle, ByVal pSource As CurrencyManager, ByVal pRow As Integer, ByVal pUser As Action)
        ' Edit and Commit on these column styles are not public instance methods, so they are
        ' reached through reflection.
        Dim lFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The position is set first so the edit and the EndCurrentEdit below act on that row.
        pSource.Position = pRow
        ' Picks the six-parameter Edit: source, row, bounds, not read-only, no display text, cell
        ' visible.
        pStyle.GetType().GetMethod("Edit", lFlags, Nothing, {GetType(CurrencyManager), GetType(Integer), GetType(Drawing.Rectangle), GetType(Boolean), GetType(String), GetType(Boolean)}, Nothing).Invoke(pStyle, {pSource, pRow, New Drawing.Rectangle(0, 0, 100, 20), False, Nothing, True})
        If pUser IsNot Nothing Then pUser()
        pStyle.GetType().GetMethod("Commit", lFlags).Invoke(pStyle, {pSource, pRow})
        ' EndCurrentEdit pushes the row's pending edit into the DataTable, as leaving the row
        ' would.
        pSource.EndCurrentEdit()
    End Sub

    <Fact>
    Public Sub Ligne_LoadsAddsAndUpdates()
        Table()
        Dim lLigne As New TBL_TypeDonner_Ligne("B")
        Assert.Equal("0 Beta", lLigne.clErreur.ID & " " & lLigne.Nom)
        Assert.Equal(1L, New TBL_TypeDonner_Ligne("Z").clErreur.ID)
        lLigne.ID = "C" : lLigne.Ages = 50
        ' zAddNew inserts the loaded B values with ID C and Ages 50, so the name Beta appears
        ' twice.
        lLigne.zAddNew()
        lLigne.Nom = "Delta" : lLigne.Ages = 60
        lLigne.zAddNewID()
        ' zAddNewID puts a 36-character GUID into ID, and zUpdate then renames that row.
        Assert.Equal(36, lLigne.ID.Length)
        lLigne.Nom = "Epsilon"
        lLigne.zUpdate()
        ' By Ages: Alpha 30, Beta 40, Beta 50 (C), Epsilon 60.
        Assert.Equal("Alpha,Beta,Beta,Epsilon", Noms())
    End Sub

    <Fact>
    Public Sub DataSet_LoadsChangesAndWritesBack()
        Table()
        Dim lSet As New TBL_TypeDonner_DataSet
        lSet.Load("Select * From [TBL_TypeDonner] Order By [Ages]")
        Assert.Equal(2, lSet.Count)
        Assert.Equal(1, lSet.Existe("beta", eTBL_TypeDonner.Nom, False, True))
        lSet.Item(0).DateNaissance = New Date(1999, 1, 2)
        lSet.Add("C", "Gamma", "Ga", 50, Naissance, "x", 0.5, "m", 3)
        ' Remove keeps index positions, so Gamma, added at 2, is still found at 2.
        lSet.Remove(1)
        Assert.Equal(2, lSet.Existe("Gamma", eTBL_TypeDonner.Nom))
        Dim lView As New ListView
        lSet.Affiche(lView, eTBL_TypeDonner.Nom, eTBL_TypeDonner.Ages)
        Assert.Equal({"Alpha 30", "Gamma 50"}, lView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray())
        lSet.Update()
        Assert.Equal("Alpha,Gamma", Noms())
        Assert.Equal(New Date(1999, 1, 2), New TBL_TypeDonner_Ligne("A").DateNaissance)

        lSet.Affiche(lView, eTBL_TypeDonner.Nom, eTBL_TypeDonner.Ages)
        Assert.Equal("[Nom] [Ages]", lView.Columns(0).Text & " " & lView.Columns(1).Text)
        ' Headers use the bracketed column name, and each column is 100 wide.
        Assert.Equal(100, lView.Columns(0).Width)

        ' A row that the database refuses (ID "A" is taken) stays pending for the next Update.
        Dim lPart As New TBL_TypeDonner_DataSet
        lPart.Load("*", "[ID] = 'C'")
        lPart.Add("A", "Delta", "De", 60, Naissance, "x", 0.5, "m", 3)
        ' ID A is taken, so Boxes returns 1 and the row stays pending; after it becomes D the next
        ' Update gives 0.
        Assert.Equal(1, TestDb.Boxes(Sub() lPart.Update()))
        lPart.Item(1).ID = "D"
        Assert.Equal(0, TestDb.Boxes(Sub() lPart.Update()))
        ' By Ages: Alpha 30, Gamma 50, Delta 60.
        Assert.Equal("Alpha,Gamma,Delta", Noms())
    End Sub

    <Fact>
    Public Sub DataSet_OptimisedUpdate_WritesEachValueToItsColumn()
        Table()
        Dim lSet As New TBL_TypeDonner_DataSet
        lSet.Load("Select * From [TBL_TypeDonner] Order By [Ages]")
        lSet.Item(1).Prenom = "Be2"
        lSet.Item(1).ChampsOctet = 9
        lSet.Update(pUpdateCmdOptimise:=True)
        ' Row 1 is B; Nom keeps Beta while Prenom and ChampsOctet get their new values.
        Assert.Equal("Beta|Be2|9", ModgenBD.clBaseDonne.Valeur("Select [Nom] & '|' & [Prenom] & '|' & [ChampsOctet] From [TBL_TypeDonner] Where [ID] = 'B'"))
    End Sub

    <Fact>
    Public Sub DataReader_ReadsTypedFields()
        Table()
        Dim lReader As New TBL_TypeDonner_DataReader
        lReader.zLoad("Select * From [TBL_TypeDonner] Where [ID] = 'B'")
        Assert.True(lReader.zEnr.Read())
        ' The reader returns the date with its 10:00 time part kept.
        Assert.Equal(Naissance.AddDays(1).AddHours(10), lReader.DateNaissance)
        Assert.Equal("Beta 40 2.25 8", lReader.Nom & " " & lReader.Ages & " " & lReader.ChampsReelDouble.ToString(Globalization.CultureInfo.InvariantCulture) & " " & lReader.ChampsOctet)
        lReader.zClose()
        Assert.True(lReader.zEnr.IsClosed)
    End Sub

    <Fact>
    Public Sub DernierAjouterEtModifier_HoldTheLastRowWritten()
        Dim lTable As zClass_TBL_TypeDonner = Table()
        lTable.clOptions.MAJ_DernierAjouter = True
        lTable.clOptions.MAJ_DernierModifier = True
        lTable.Ajouter("C", "Gamma", "Ga", 50, Naissance, "x", 0.5, "m", 3)
        lTable.Modifier("A", "Alpha2", "Al", 30, Naissance, "x", 0.5, "m", 3)
        Assert.Equal("C Gamma", lTable.DernierAjouter.ID & " " & lTable.DernierAjouter.Nom)
        Assert.Equal("A Alpha2", lTable.DernierModifier.ID & " " & lTable.DernierModifier.Nom)
    End Sub

End Class
