Imports System.Reflection
Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsStructure
Imports Xunit

''' <summary>
''' Each test drives the F_Structure window against a fresh temporary copy of the empty database
''' made by TestDb, and reads the result from the window's list or from
''' ModStructure.lColModification.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' Rows left once the tables and the relationship exist: only index additions remain.
    ''' Assert.Equal compares the arrays in order, so this order is also expected.
    ''' </summary>
    Private Shared ReadOnly IndexesOnly As String() = {"TBL_FK.ID:IndexAdd", "TBL_PK.ID:IndexAdd", "TBL_TypeDonner.ID:IndexAdd", "TBL_FK.ID_PK:IndexAdd"}

    <Fact>
    Public Sub Connexion_OpensTheFile()
        TestDb.Connect()
        ' Connect already asserts that ModgenBD.Initialise succeeded; this checks that the shared
        ' connection object is really open.
        Assert.Equal(ConnectionState.Open, ModgenBD.clBaseDonne.BaseDonne.State)
    End Sub

    <Fact>
    Public Sub Recherche_OnEmptyFile_ListsTablesKeysRelationshipAndIndexes()
        TestDb.Connect()
        Dim lForm As New pStructure.F_Structure()
        lForm.Affiche()
        Dim lRows As List(Of String) = TestDb.Rows(lForm)
        ' A row with nothing between the dot and the colon is a table-level change with no column.
        ' Assert.Contains ignores order and extra rows.
        For Each lRow As String In {"TBL_FK.:TableAdd", "TBL_PK.:TableAdd", "TBL_TypeDonner.:TableAdd", "TBL_FK.ID:PK_Add", "TBL_PK.ID:PK_Add", "TBL_TypeDonner.ID:PK_Add", "TBL_FK.ID_PK:FK_Add", "TBL_FK.ID_PK:IndexAdd"}
            Assert.Contains(lRow, lRows)
        Next
        ' The missing relationship names both ends and its name, and its SQL is the constraint.
        Dim lFk As Struct_Modification = TestDb.Modification(EnumStructureModification.FK_Add, "TBL_FK", "ID_PK")
        ' The relationship name is the primary-key table name followed by the foreign-key table
        ' name: "TBL_PK" & "TBL_FK".
        Assert.Equal("TBL_PK.ID TBL_PKTBL_FK", lFk.PK_Table & "." & lFk.PK_Column & " " & lFk.FK_NAME)
        ' The match is exact, so the double space after ADD belongs to the expected SQL.
        Assert.Equal("ALTER TABLE [TBL_FK] ADD  CONSTRAINT [TBL_PKTBL_FK] FOREIGN KEY ([ID_PK]) REFERENCES [TBL_PK] ([ID])", lFk.SQL(ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access))
        Assert.Equal(lRows.Count, lForm.ListView_Modification.Items.Count)
        Assert.Equal("Sql", lForm.ListView_Modification.Columns(7).Text)
    End Sub

    <Fact>
    Public Sub MiseAJour_TableAndRelationshipAdd_BuildsTheReference()
        Dim lForm As pStructure.F_Structure = TestDb.ConnectWithTables()
        Assert.Equal(IndexesOnly, TestDb.Rows(lForm))
        ' The relationship is checked by a direct query on the database, not through the window's
        ' list.
        Assert.Equal("TBL_PK", ModgenBD.clBaseDonne.Valeur("SELECT ""table"" FROM pragma_foreign_key_list('TBL_FK')"))
    End Sub

    <Fact>
    Public Sub MiseAJour_PutsBackWhatWasChangedBehindItsBack()
        Dim lForm As pStructure.F_Structure = TestDb.ConnectWithTables()
        ' Each statement changes the file behind the window's back, so the next Affiche must
        ' detect one kind of difference for each.
        For Each lSql As String In {"ALTER TABLE [TBL_PK] ALTER COLUMN [Libelle] TEXT(100)", "ALTER TABLE [TBL_TypeDonner] ALTER COLUMN [ChampsOctet] SMALLINT",
                                    "ALTER TABLE [TBL_TypeDonner] DROP COLUMN [ChampsMemo]", "ALTER TABLE [TBL_FK] ADD COLUMN [Extra] TEXT(10)", "CREATE TABLE [TBL_X] ([A] INTEGER)"}
            ModgenBD.clBaseDonne.Execute(lSql)
        Next
        lForm.Affiche()
        ' Only the first five rows are checked, in order; the index rows come after them.
        Assert.Equal({"TBL_X.:TableDelete", "TBL_TypeDonner.ChampsOctet:ColumnModifiedType", "TBL_TypeDonner.ChampsMemo:ColumnAdd", "TBL_PK.Libelle:ColumnModifiedLen", "TBL_FK.Extra:ColumnDelete"}, TestDb.Rows(lForm).GetRange(0, 5))
        ' A length change keeps the type and carries both lengths; a type change carries both labels.
        Dim lLen As Struct_Modification = TestDb.Modification(EnumStructureModification.ColumnModifiedLen, "TBL_PK", "Libelle")
        ' "Old" is what the file now holds and "New" is the reference. The column was widened to
        ' 100 against a reference of 50, so the expected text is "100>50 Texte".
        Assert.Equal("100>50 Texte", lLen.Len_Old & ">" & lLen.Len_New & " " & lLen.Type_New)
        Dim lType As Struct_Modification = TestDb.Modification(EnumStructureModification.ColumnModifiedType, "TBL_TypeDonner", "ChampsOctet")
        Assert.Equal("Entier>Octet", lType.Type_Old & ">" & lType.Type_New)

        ' One box is ticked for each of the five kinds of change above. Afterwards only the index
        ' rows should remain.
        TestDb.MiseAJour(lForm, lForm.CheckBox_Colonnes_UpdateLen, lForm.CheckBox_Colonnes_UpdateType, lForm.CheckBox_Colonnes_ColumnAdd, lForm.CheckBox_Colonnes_ColumnDelete, lForm.CheckBox_Table_TableDrop)
        Assert.Equal(IndexesOnly, TestDb.Rows(lForm))
    End Sub

    <Fact>
    Public Sub Recherche_TextInPlaceOfMemo_IsATypeChange()
        Dim lForm As pStructure.F_Structure = TestDb.ConnectWithTables()
        ModgenBD.clBaseDonne.Execute("ALTER TABLE [TBL_TypeDonner] ALTER COLUMN [ChampsMemo] TEXT(255)")
        lForm.Affiche()
        Dim lType As Struct_Modification = TestDb.Modification(EnumStructureModification.ColumnModifiedType, "TBL_TypeDonner", "ChampsMemo")
        Assert.Equal("Texte>Mémo", lType.Type_Old & ">" & lType.Type_New)
        ' Unlike a length change, the SQL for the Memo type carries no length.
        Assert.Equal("ALTER TABLE [TBL_TypeDonner] ALTER COLUMN [ChampsMemo] TEXT", lType.SQL(ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access))
    End Sub

    <Fact>
    Public Sub Fermer_ClosesTheConnection()
        TestDb.Connect()
        ' The connection object is kept before the click so that its state can still be read after
        ' the handler sets clBaseDonne to Nothing.
        Dim lConnection = ModgenBD.clBaseDonne.BaseDonne
        Dim lForm As New pStructure.F_Structure()
        ' The handler is private, so it is invoked through reflection. The form is never shown
        ' with Affiche first.
        GetType(pStructure.F_Structure).GetMethod("Bt_Fermer_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lForm, {Nothing, EventArgs.Empty})
        Assert.Equal(ConnectionState.Closed, lConnection.State)
        Assert.Null(ModgenBD.clBaseDonne)
        Assert.True(lForm.IsDisposed)
    End Sub

End Class
