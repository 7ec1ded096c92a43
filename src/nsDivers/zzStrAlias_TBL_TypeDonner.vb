' Holds display options for nine columns and sets their Format strings by SQL data kind. The
' parameterless ChangeFormat blanks all nine Formats. The other overload applies pFormat only to
' the columns of the chosen kind, and each column belongs to exactly one kind, so calling it once
' per kind gives every column a format.
Imports pStructure.nsBDStructure.nsFunction

Namespace nsDivers

    Public Structure zzStrAlias_TBL_TypeDonner

        Dim ID As Struc_OptionColumn

        Dim Nom As Struc_OptionColumn

        Dim Prenom As Struc_OptionColumn

        Dim Ages As Struc_OptionColumn

        Dim DateNaissance As Struc_OptionColumn

        Dim ChampsLongeur50 As Struc_OptionColumn

        Dim ChampsReelDouble As Struc_OptionColumn

        Dim ChampsMemo As Struc_OptionColumn

        Dim ChampsOctet As Struc_OptionColumn

        Public Function ChangeFormat()
            ID.Format = ""
            Nom.Format = ""
            Prenom.Format = ""
            Ages.Format = ""
            DateNaissance.Format = ""
            ChampsLongeur50.Format = ""
            ChampsReelDouble.Format = ""
            ChampsMemo.Format = ""
            ChampsOctet.Format = ""
        End Function
        Public Function ChangeFormat(ByVal pChoix As ModgenBD.EnumTypeDonnerSQL, ByVal pFormat As String)
            Select Case pChoix
                ' Here ID takes the string format along with Nom, Prenom, ChampsLongeur50 and
                ' ChampsMemo, not the Numeric_SansPoint format it gets in the other two alias
                ' structures.
                Case ModgenBD.EnumTypeDonnerSQL.Chaine_Cote
                    ID.Format = pFormat

                    Nom.Format = pFormat

                    Prenom.Format = pFormat

                    ChampsLongeur50.Format = pFormat

                    ChampsMemo.Format = pFormat

                Case ModgenBD.EnumTypeDonnerSQL.Date_Diese
                    DateNaissance.Format = pFormat

                Case ModgenBD.EnumTypeDonnerSQL.Numeric_Point
                    ChampsReelDouble.Format = pFormat

                Case ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint
                    Ages.Format = pFormat

                    ChampsOctet.Format = pFormat
            End Select
        End Function
    End Structure
End Namespace
