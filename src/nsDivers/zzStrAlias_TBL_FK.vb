' Holds display options for four columns, each a Struc_OptionColumn, and sets their Format strings
' by SQL data kind. The parameterless ChangeFormat blanks every Format. The other overload sets
' Format only on the columns of the chosen kind: Chaine_Cote reaches Libelle and Description,
' Numeric_SansPoint reaches ID and ID_PK, and the other two kinds change nothing.
Imports pStructure.nsBDStructure.nsFunction

Namespace nsDivers
    Public Structure zzStrAlias_TBL_FK

        Dim ID As Struc_OptionColumn

        Dim ID_PK As Struc_OptionColumn

        Dim Libelle As Struc_OptionColumn

        Dim Description As Struc_OptionColumn

        Public Function ChangeFormat()
            ID.Format = ""
            ID_PK.Format = ""
            Libelle.Format = ""
            Description.Format = ""
        End Function
        Public Function ChangeFormat(ByVal pChoix As ModgenBD.EnumTypeDonnerSQL, ByVal pFormat As String)
            Select Case pChoix
                Case ModgenBD.EnumTypeDonnerSQL.Chaine_Cote
                    Libelle.Format = pFormat

                    Description.Format = pFormat

                Case ModgenBD.EnumTypeDonnerSQL.Date_Diese

                Case ModgenBD.EnumTypeDonnerSQL.Numeric_Point

                Case ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint
                    ID.Format = pFormat
                    ID_PK.Format = pFormat
            End Select
        End Function
    End Structure
End Namespace
