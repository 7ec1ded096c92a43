Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsStructure
Imports Xunit

''' <summary>
''' Checks the structure comparison against a live test database. Each test first moves the database
''' away from the declared structure with direct SQL. It then runs ModStructure.Verification or
''' Sql_UpdateDataBase and reads the resulting modification rows or script. The last test checks one
''' sign conversion for dates.
''' </summary>
Public Class ComparisonTests

    <Fact>
    Public Sub UpdateDataBase_PrimaryKeyDeleteStep_DoesNotRunColumnAddsAgain()
        Dim lForm As pStructure.F_Structure = TestDb.ConnectWithTables()
        ' Dropping the column leaves the database without a column the structure declares, so a
        ' column add is due.
        ModgenBD.clBaseDonne.Execute("ALTER TABLE [TBL_TypeDonner] DROP COLUMN [ChampsMemo]")
        Dim lSql As String = ModStructure.Sql_UpdateDataBase(ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access, EnumStructureModification.ColumnAdd Or EnumStructureModification.PK_Delete, False)
        ' Exactly one match is required; a second ADD COLUMN would mean the add steps ran again
        ' during the primary key delete step.
        Assert.Single(Text.RegularExpressions.Regex.Matches(lSql, "ADD COLUMN \[ChampsMemo\]"))
    End Sub

    <Fact>
    Public Sub Verification_IndexRows_CarryUnique()
        TestDb.Connect()
        ModStructure.Verification()
        Dim lAdd As Struct_Modification = TestDb.Modification(EnumStructureModification.IndexAdd, "TBL_PK", "ID")
        Assert.True(lAdd.Index_UNIQUE)
        Assert.Equal("CREATE UNIQUE INDEX [PrimaryKey] ON [TBL_PK]([ID])", lAdd.SQL(ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access))

        ' A unique index that the structure does not declare must come back as an index delete
        ' that still carries its UNIQUE flag.
        TestDb.ConnectWithTables()
        ModgenBD.clBaseDonne.Execute("CREATE UNIQUE INDEX [UX_Libelle] ON [TBL_PK]([Libelle])")
        ModStructure.Verification()
        Assert.True(TestDb.Modification(EnumStructureModification.IndexDelete, "TBL_PK", "Libelle").Index_UNIQUE)
    End Sub

    <Fact>
    Public Sub Verification_ForeignKeyRows_CarryTheirName()
        TestDb.ConnectWithTables()
        ModgenBD.clBaseDonne.Execute("ALTER TABLE [TBL_TypeDonner] ADD CONSTRAINT [Ages_PK] FOREIGN KEY ([Ages]) REFERENCES [TBL_PK] ([ID])")
        ModgenBD.clBaseDonne.Execute("ALTER TABLE [TBL_FK] DROP CONSTRAINT [TBL_PKTBL_FK]")
        ModgenBD.clBaseDonne.Execute("ALTER TABLE [TBL_FK] ADD CONSTRAINT [Autre] FOREIGN KEY ([ID_PK]) REFERENCES [TBL_PK] ([ID])")
        ModStructure.Verification()
        Assert.Equal("Ages_PK", TestDb.Modification(EnumStructureModification.FK_Delete, "TBL_TypeDonner", "Ages").FK_NAME)
        Assert.Equal("Autre", TestDb.Modification(EnumStructureModification.FK_ModifiedName, "TBL_FK", "ID_PK").FK_NAME)
    End Sub

    <Fact>
    Public Sub EnumSigne2ToSigne_InfEgaleOnDate_GivesThePlainSign()
        Assert.Equal(EnumSigne.InfEgale, ModgenBD.EnumSigne2ToSigne(EnumSigne2.InfEgale, ModgenBD.EnumTypeDonnerSQL.Date_Diese))
    End Sub

End Class
