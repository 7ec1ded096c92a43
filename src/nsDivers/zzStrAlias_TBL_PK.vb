' Follows the same pattern for three columns. The parameterless ChangeFormat blanks each Format,
' and the other overload copies pFormat onto Libelle and Description for Chaine_Cote, or onto ID
' for Numeric_SansPoint, while Date_Diese and Numeric_Point leave every column unchanged. Dim
' fields in a Structure are Public.
Imports pStructure.nsBDStructure.nsFunction

Namespace nsDivers

    Public Structure zzStrAlias_TBL_PK

        Dim ID As Struc_OptionColumn

        Dim Libelle As Struc_OptionColumn

        Dim Description As Struc_OptionColumn

        Public Function ChangeFormat()
            ID.Format = ""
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

            End Select
        End Function
    End Structure
End Namespace
