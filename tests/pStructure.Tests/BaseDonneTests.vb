Imports System.Windows.Forms
Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsFunction
Imports Xunit

Public Class BaseDonneTests

    Private Shared Function Jet(ByVal pFile As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & pFile & ";User Id=;Password=;"
    End Function

    <Fact>
    Public Sub Initialise_ConnectsOrSaysFalse_AndFermeCloses()
        ' Tests that call ConnectReference then work on the shared ModgenBD.clBaseDonne, so its
        ' state carries from one call to the next.
        Dim lFile As String = TestDb.ConnectReference()
        ModgenBD.clBaseDonne.ConnectClose()
        ' A missing file gives False, because the stub opens SQLite with FailIfMissing and does
        ' not create the file.
        Assert.False(ModgenBD.Initialise(Jet(lFile & ".absent")))
        Assert.True(ModgenBD.Initialise(Jet(lFile)))
        ' A failed Initialise after a good one still returns False, and the query below shows that
        ' the earlier connection keeps answering.
        Assert.False(ModgenBD.Initialise(Jet(lFile & ".absent")))
        Assert.Equal("Un", ModgenBD.clBaseDonne.ExecuteScalar("Select [Libelle] From [TBL_PK] Where [ID] = 1"))
        ModgenBD.clBaseDonne.ConnectClose()
        ' In Access mode with user and password, TypeBase becomes "access" and CheminUtiliser
        ' becomes the file path.
        ModgenBD.Initialise_Access(lFile, "admin", "secret")
        Assert.Equal("access " & lFile, ModgenBD.clBaseDonne.TypeBase & " " & ModgenBD.clBaseDonne.CheminUtiliser)
        Assert.Equal("Un", ModgenBD.Valeur("Select [Libelle] From [TBL_PK] Where [ID] = 1"))
        ' The connection is kept in a local because Ferme sets ModgenBD.clBaseDonne to Nothing, so
        ' its closed state can only be read through this reference.
        Dim lConnection = ModgenBD.clBaseDonne.BaseDonne
        ModgenBD.Ferme()
        Assert.Equal(ConnectionState.Closed, lConnection.State)
        Assert.Null(ModgenBD.clBaseDonne)
        ' Ferme left the shared field Nothing, so a fresh instance is put back, and
        ' Initialise_Access with the path alone opens it.
        ModgenBD.clBaseDonne = New ClassBaseDonne
        ModgenBD.Initialise_Access(lFile)
        Assert.Equal(ConnectionState.Open, ModgenBD.clBaseDonne.BaseDonne.State)
    End Sub

    <Fact>
    Public Sub Valeur_GivesBothColumns_OrEmptyWithoutRow()
        TestDb.ConnectReference()
        Dim lDeuxieme As String = ""
        ' With Nothing as the second argument, the third receives the row's second column ("d")
        ' while the return value is the first ("Deux").
        Assert.Equal("Deux", ModgenBD.Valeur("Select [Libelle], [Description] From [TBL_PK] Where [ID] = 2", Nothing, lDeuxieme))
        Assert.Equal("d", lDeuxieme)
        ' Naming a column picks it from the row, so Description of ID 2 gives "d".
        Assert.Equal("d", ModgenBD.clBaseDonne.Valeur("Select [Libelle], [Description] From [TBL_PK] Where [ID] = 2", "Description"))
        ' ID 9 has no row, which gives an empty string rather than Nothing.
        Assert.Equal("", ModgenBD.Valeur("Select [Libelle] From [TBL_PK] Where [ID] = 9"))
        ' A column missing from the result gives "" and leaves no reader open: the only statement
        ' that SQLite runs is the one counting them.
        Assert.Equal("", ModgenBD.clBaseDonne.Valeur("Select [Libelle] From [TBL_PK]", "Absent"))
        ' sqlite_stmt is SQLite's virtual table of the connection's prepared statements, and busy
        ' marks those still running; the count comes back as Int64, hence CLng.
        Assert.Equal(1L, CLng(ModgenBD.clBaseDonne.ExecuteScalar("Select Count(*) From sqlite_stmt Where busy")))
    End Sub

    <Fact>
    Public Sub ChangeFormat_SetsAndClearsTheThreeTables()
        ' Chaine_Cote puts "@" on the text columns of the three tables, and Date_Diese puts "d" on
        ' the date column.
        ModgenBD.ChangeFormat(ModgenBD.EnumTypeDonnerSQL.Chaine_Cote, "@")
        ModgenBD.ChangeFormat(ModgenBD.EnumTypeDonnerSQL.Date_Diese, "d")
        Assert.Equal("@ @ @ d", Tables.ModFunction.TBL_FK.Colonnes.Libelle.Format & " " & Tables.ModFunction.TBL_PK.Colonnes.Description.Format & " " &
                     Tables.ModFunction.TBL_TypeDonner.Colonnes.ChampsMemo.Format & " " & Tables.ModFunction.TBL_TypeDonner.Colonnes.DateNaissance.Format)
        ' Called without arguments, it clears the formats to empty strings.
        ModgenBD.ChangeFormat()
        Assert.Equal("", Tables.ModFunction.TBL_FK.Colonnes.Libelle.Format & Tables.ModFunction.TBL_PK.Colonnes.Description.Format & Tables.ModFunction.TBL_TypeDonner.Colonnes.DateNaissance.Format)
    End Sub

    <Fact>
    Public Sub SignConverters_AndGuid()
        ' Like_PourPour wraps the value in % on both sides and doubles its quote, so l'a becomes
        ' '%l''a%'.
        Assert.Equal(" Like '%l''a%'", ModgenBD.EnumSigneToString(EnumSigne.Like_PourPour, "l'a"))
        ' InfEgale on a text type maps to the quoted sign, so b comes out as 'b'.
        Assert.Equal(" <= 'b'", ModgenBD.EnumSigneToString(ModgenBD.EnumSigne2ToSigne(EnumSigne2.InfEgale, ModgenBD.EnumTypeDonnerSQL.Chaine_Cote), "b"))
        ' In_ passes its list through unquoted.
        Assert.Equal(" In (1,2)", ModgenBD.EnumSigneToString(EnumSigne.In_, "(1,2)"))
        ' The data type picks the quoted or bare sign: numeric turns Str_Egale into Egale, text
        ' turns Sup into Str_Sup, and a date leaves Sup as it is.
        Assert.Equal(EnumSigne.Egale, ModgenBD.EnumSigneToSigne(EnumSigne.Str_Egale, ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint))
        Assert.Equal(EnumSigne.Str_Sup, ModgenBD.EnumSigneToSigne(EnumSigne.Sup, ModgenBD.EnumTypeDonnerSQL.Chaine_Cote))
        Assert.Equal(EnumSigne.Sup, ModgenBD.EnumSigneToSigne(EnumSigne.Sup, ModgenBD.EnumTypeDonnerSQL.Date_Diese))
        ' Two calls differ, and each result parses as a GUID.
        Assert.NotEqual(ModgenBD.Guid_NewString(), ModgenBD.Guid_NewString())
        Assert.True(Guid.TryParse(ModgenBD.Guid_NewString(), Nothing))
    End Sub

    <Fact>
    Public Sub Execute_ExecSQL_AndExecuteScalar()
        TestDb.ConnectReference()
        Dim lBase As ClassBaseDonne = ModgenBD.clBaseDonne
        lBase.Execute("Insert Into [TBL_PK]([ID],[Libelle]) Values (3,'Trois')")
        ' Execute and ExecSQL both run a statement: row 3 is inserted, then its Description is set
        ' to 't'.
        lBase.ExecSQL("Update [TBL_PK] Set [Description] = 't' Where [ID] = 3")
        Assert.Equal("t", lBase.ExecuteScalar("Select [Description] From [TBL_PK] Where [ID] = 3"))
        ' No row gives Nothing here, unlike Valeur, which gives an empty string.
        Assert.Null(lBase.ExecuteScalar("Select [Description] From [TBL_PK] Where [ID] = 9"))
        ' Assert.Throws matches the exact type, so the failure must come as a plain Exception, not
        ' a subclass; its message is a fixed French heading, two line breaks, then text naming the
        ' table.
        Dim lErreur As Exception = Assert.Throws(Of Exception)(Sub() lBase.Execute("Insert Into [TBL_Absente] Values (1)"))
        Assert.StartsWith("Une erreur est survenu lors de l'execution de la requette." & vbCrLf & vbCrLf, lErreur.Message)
        Assert.Contains("TBL_Absente", lErreur.Message)
    End Sub

    <Fact>
    Public Sub ChercheMax_CollectionAndReader()
        TestDb.ConnectReference()
        Dim lBase As ClassBaseDonne = ModgenBD.clBaseDonne
        ' TBL_FK is empty, so its maximum is 0 and the next ID is 1; TBL_PK holds IDs 1 and 2, so
        ' its next ID is 3.
        Assert.Equal(0, lBase.ChercheMax("[TBL_FK]", "[ID]"))
        Assert.Equal(1, lBase.ChercheMaxPlus1("[TBL_FK]", "[ID]"))
        Assert.Equal(3, lBase.ChercheMaxPlus1("[TBL_PK]", "[ID]"))
        ' Collection_ gives the first column of each row, in query order.
        Assert.Equal({"Deux", "Un"}, lBase.Collection_("Select [Libelle] From [TBL_PK] Order By [Libelle]").Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
        ' Enregistrement hands back an open reader that the caller closes; in the stub, closing it
        ' also disposes the command.
        Dim lReader = lBase.Enregistrement("Select [ID], [Libelle] From [TBL_PK] Where [ID] = 2")
        Assert.True(lReader.Read())
        Assert.Equal("Deux", lReader("Libelle"))
        lReader.Close()
        ' A query on a missing table gives Nothing rather than throwing, and TestDb.Boxes must
        ' report 1 for that call.
        Assert.Equal(1, TestDb.Boxes(Sub() Assert.Null(lBase.Enregistrement("Select [X] From [TBL_Absente]"))))
    End Sub

    <Fact>
    Public Sub MathCalcul_EvaluatesInTheEngine()
        TestDb.ConnectReference()
        ' A one-row TProprieter table is created before MathCalcul runs.
        ModgenBD.clBaseDonne.Execute("CREATE TABLE [TProprieter] ([X] INTEGER)")
        ModgenBD.clBaseDonne.Execute("INSERT INTO [TProprieter] ([X]) VALUES (1)")
        ' The line break inside the expression still gives 2*3+1.5 = 7.5.
        Assert.Equal(7.5, ModgenBD.clBaseDonne.MathCalcul("2*3" & vbCrLf & "+1.5"))
        ' The result 3.5 shows this is not SQLite's integer division, which gives 3 for 7/2.
        Assert.Equal(3.5, ModgenBD.clBaseDonne.MathCalcul("7/2"))
    End Sub

    <Fact>
    Public Sub Affiche_ComboListBoxAndListView()
        TestDb.ConnectReference()
        Dim lBase As ClassBaseDonne = ModgenBD.clBaseDonne
        Dim lCombo As New ComboBox
        ' The first column fills the combo, and the Hashtable maps each text to its second column;
        ' the 2 ends on Deux, whose ID is 2, since two items have no index 2.
        Dim lHash As Hashtable = lBase.Affiche("Select [Libelle], [ID] From [TBL_PK] Order By [ID]", lCombo, 2)
        Assert.Equal({"Un", "Deux"}, lCombo.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
        ' CLng keeps the check independent of the integer type the reader gives for ID.
        Assert.Equal(1L, CLng(lHash("Un")))
        Assert.Equal("Deux", lCombo.SelectedItem)
        Dim lList As New ListBox
        lBase.Affiche("Select [Description] From [TBL_PK] Order By [ID]", lList)
        Assert.Equal({"u", "d"}, lList.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
        Dim lView As New ListView
        ' With True and "Nom", the ListView gets headers with the first one renamed Nom, and the
        ' last column, ID, goes to each item's Tag instead of a column.
        lBase.Affiche("Select [Libelle], [Description], [ID] From [TBL_PK] Order By [ID]", lView, True, "Nom")
        Assert.Equal({"Nom", "Description"}, lView.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray())
        Assert.Equal("Deux d 2", lView.Items(1).Text & " " & lView.Items(1).SubItems(1).Text & " " & CStr(lView.Items(1).Tag))
    End Sub

    <Fact>
    Public Sub ConnectClose_ThenConnectRetry_Reconnects()
        TestDb.ConnectReference()
        ModgenBD.clBaseDonne.ConnectClose()
        Assert.Equal(ConnectionState.Closed, ModgenBD.clBaseDonne.BaseDonne.State)
        ' ConnectRetry takes no arguments, so the settings from ConnectReference must outlive
        ' ConnectClose.
        ModgenBD.clBaseDonne.ConnectRetry()
        Assert.Equal(ConnectionState.Open, ModgenBD.clBaseDonne.BaseDonne.State)
        Assert.Equal("Un", ModgenBD.clBaseDonne.Valeur("Select [Libelle] From [TBL_PK] Where [ID] = 1"))
    End Sub

    <Fact>
    Public Sub StructBD_DataTableAndDataSet_WriteChangesBack()
        TestDb.ConnectReference()
        Dim lTable As New Struct_BD_DataTable
        ' Enregistrement fills lDataTable; rows are then edited, and added in column order ID,
        ' Libelle, Description, before Update writes them back.
        lTable.Enregistrement("Select * From [TBL_PK] Order By [ID]")
        lTable.lDataTable.Rows(0)("Libelle") = "Un2"
        lTable.lDataTable.Rows.Add(3, "Trois", "t")
        lTable.Update()
        ' Destruct releases the table and leaves the field Nothing.
        lTable.Destruct()
        Assert.Null(lTable.lDataTable)
        Dim lSet As New Struct_BD_DataSet
        ' "Table" is the name DbDataAdapter.Fill gives an unnamed table; with ID > 1 it holds rows
        ' 2 and the new 3, and the final check shows that Deux is the one deleted.
        lSet.Enregistrement("Select * From [TBL_PK] Where [ID] > 1")
        lSet.lDataSet.Tables("Table").Rows(0).Delete()
        lSet.Update()
        lSet.Destruct()
        ' The list shows that the edit, the insert and the delete all reached the file.
        Assert.Equal({"Un2", "Trois"}, ModgenBD.clBaseDonne.Collection_("Select [Libelle] From [TBL_PK] Order By [ID]").Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
    End Sub

    <Fact>
    Public Sub ModFonction_QuotingNumbersDatesAndNz()
        Assert.Equal("l''eau", ModFonction.RCote("l'eau"))
        ' RCrochet adds brackets only when they are missing.
        Assert.Equal("[Nom] [Nom]", ModFonction.RCrochet("Nom") & " " & ModFonction.RCrochet("[Nom]"))
        ' Access takes brackets and MySql takes backticks, and RObjectDBEntoureNO strips them
        ' again.
        Assert.Equal("[Nom] `Nom` Nom", ModFonction.RObjectDBEntoure("Nom", ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access) & " " &
                     ModFonction.RObjectDBEntoure("Nom", ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_MySql) & " " &
                     ModFonction.RObjectDBEntoureNO("`Nom`", ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_MySql))
        ' RPoint turns the decimal comma into a point.
        Assert.Equal("3.25", ModFonction.RPoint("3,25"))
        ' DateA writes month/day/year and adds the time only when it is not midnight.
        Assert.Equal("12/31/1980 12/31/1980 14:05:09", ModFonction.DateA(New Date(1980, 12, 31)) & " " & ModFonction.DateA(New Date(1980, 12, 31, 14, 5, 9)))
        ' The Nz helpers give a default for DBNull or Nothing: empty text, 0, 1 January 1900 and
        ' False.
        Assert.Equal("", ModFonction.Nz(DBNull.Value))
        Assert.Equal(0.0, ModFonction.NzNumeric(Nothing))
        Assert.Equal(New Date(1900, 1, 1), ModFonction.NzDate(DBNull.Value))
        Assert.False(ModFonction.NzOuiNon(DBNull.Value))
    End Sub

    <Fact>
    Public Sub GenCode_UpdateCommand_AndDataGridAccess()
        TestDb.ConnectReference()
        Dim lTable As New Struct_BD_DataTable
        lTable.Enregistrement("Select * From [TBL_PK]", True, True, True)
        ' The table name is set after the fill, because the generator writes it into the UPDATE
        ' and Fill names the table "Table".
        lTable.lDataTable.TableName = "TBL_PK"
        ' The key column ID goes to WHERE and the others go to SET, each with a positional ?, and
        ' the spacing is compared exactly.
        Assert.Equal("UPDATE [TBL_PK] SET [Libelle] = ? ,[Description] = ?  WHERE ([ID] = ? )", ModFonction.GENCODE_CommandSQL_UpdateCommande(lTable.lDataTable, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access))
        Dim lGrid As New DataGrid
        lGrid.DataSource = lTable.lDataTable
        ' The flags are in the order delete, edit, new, as the assertion reads them back from the
        ' table's DefaultView.
        ModFonction.DataGrid_Access(lGrid, False, True, False)
        Assert.Equal("False True False", lTable.lDataTable.DefaultView.AllowDelete & " " & lTable.lDataTable.DefaultView.AllowEdit & " " & lTable.lDataTable.DefaultView.AllowNew)

        ' A grid on a form, bound to a data set and a table name, gets the flags on its own view.
        Dim lSet As New DataSet
        ' Copy gives a table that no DataSet owns, which Tables.Add requires.
        lSet.Tables.Add(lTable.lDataTable.Copy())
        Using lForm As New Form
            Dim lBound As New DataGrid
            ' On a form, the grid gets the form's BindingContext, without which the currency
            ' manager below could not be looked up.
            lForm.Controls.Add(lBound)
            lBound.SetDataBinding(lSet, "TBL_PK")
            ModFonction.DataGrid_Access(lBound, False, False, False)
            ' The flags land on the DataView behind the currency manager for this data set and
            ' table name.
            Assert.False(CType(CType(lBound.BindingContext(lSet, "TBL_PK"), CurrencyManager).List, DataView).AllowNew)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectSQLServeur2000_ConnectsByOdbcDsn()
        ' ODBCINI points unixODBC at the odbc.ini beside the test assembly, which must define the
        ' pStructure DSN.
        Environment.SetEnvironmentVariable("ODBCINI", IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(BaseDonneTests).Assembly.CodeBase).LocalPath), "odbc.ini"))
        ' The N format writes the Guid as 32 hex digits without dashes, giving a unique file name.
        Dim lFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "pStructure" & Guid.NewGuid().ToString("N") & ".db")
        Dim lBase As New ClassBaseDonne
        ' DSN, user, password and description end up in the Extended Properties of the MSDASQL
        ' connection string checked below.
        lBase.ConnectSQLServeur2000(lFile, "pStructure", "sa", "mdp", "Test", "poste")
        Assert.Equal("sql2000", lBase.TypeBase)
        Assert.StartsWith("Provider=MSDASQL.1;Extended Properties='DSN=pStructure;Description=Test;UID=sa;PWD=mdp;", lBase.ChaineConnexionUtiliser)
        ' On the ODBC path the stub does no Jet translation, so these statements reach the driver
        ' as written.
        lBase.Execute("CREATE TABLE [T] ([ID] INTEGER, [Nom] TEXT(10))")
        lBase.Execute("INSERT INTO [T] ([ID], [Nom]) VALUES (1, 'odbc')")
        Assert.Equal(2, lBase.ChercheMaxPlus1("[T]", "[ID]"))
        Assert.Equal("odbc", lBase.Valeur("Select [Nom] From [T]"))
        lBase.ConnectClose()
        ' The database file exists at the given path once the connection is closed.
        Assert.True(IO.File.Exists(lFile))
    End Sub

End Class
