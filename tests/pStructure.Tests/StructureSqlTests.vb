Imports pStructure.nsBDStructure
Imports pStructure.nsBDStructure.nsStructure
Imports Xunit

''' <summary>
''' Builds SQL from structure data for Access and compares it with the exact expected text.
''' </summary>
Public Class StructureSqlTests

    <Fact>
    Public Sub TableAdd_TypeDonner_Access_BuildsCreateTable()
        Dim lStru As Struct_Modification
        lStru.StructModifiedType = EnumStructureModification.TableAdd
        lStru.Table = "TBL_TypeDonner"
        ' The expected text fixes the Access type of each declared column, an unsized TEXT for the
        ' memo field, and the key as a PrimaryKey constraint.
        Assert.Equal("CREATE TABLE [TBL_TypeDonner] ([ID] TEXT(50),[Nom] TEXT(255),[Prenom] TEXT(255),[Ages] INTEGER," &
                     "[DateNaissance] DATETIME,[ChampsLongeur50] TEXT(50),[ChampsReelDouble] FLOAT,[ChampsMemo] TEXT," &
                     "[ChampsOctet] TINYINT,CONSTRAINT [PrimaryKey] PRIMARY KEY ([ID]));",
                     lStru.SQL(ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access))
    End Sub

    <Fact>
    Public Sub ColumnAdd_AutoNumber_GivesTheSqlType()
        ' The NumeroAuto type name is turned into the COUNTER column type.
        Assert.Equal("ALTER TABLE [T] ADD COLUMN [N] COUNTER", nsStructure.nsFunctionStructure.ModStructureDataBase.TABLE_Champs_ADD("T", "N", "NumeroAuto", 0, ModgenBD.EnumTypeBaseDonne.Const_TypeBaseDonne_Access))
    End Sub

End Class
