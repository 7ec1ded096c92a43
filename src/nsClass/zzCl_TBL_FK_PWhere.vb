Imports pStructure.nsBDStructure.Tables.ModFunction
Imports pStructure.nsBDStructure.nsFunction.ModFonction

Namespace nsClass
    ''' <summary>
    ''' Holds one WHERE condition: the field, the operator, the value, the connector to the next
    ''' condition and four bracket counts placed around it.
    ''' </summary>
    Public Class zzCl_TBL_FK_PWhere

#Region "Déclarations variables locales de propriétés"
        Private mvarChamps As eTBL_FK
        Private mvarSigne As EnumSigne
        Private mvarValeur As Object
        Private mvarAndOr As EnumAndOr
        Private mvarParentheseDO As Long

        Private mvarParentheseDF As Long

        Private mvarParentheseFO As Long

        Private mvarParentheseFF As Long

#End Region

#Region "Public"

        Public Function Sql() As String

            ' Sql starts as Nothing, which concatenates as an empty string. Space(n) with each
            ' blank replaced gives n brackets, ParentheseDF closing ones first and then
            ' ParentheseDO opening ones; with ParentheseDF 0 and ParentheseDO 2 this adds "((".
            Sql = Sql & Replace(Space(ParentheseDF), " ", ")") & Replace(Space(ParentheseDO), " ", "(")

            Dim mChamps

            ' The name from TBL_FK.EnumToString is written into the SQL. It is also the key for
            ' looking up the field's SQL type in InfoChamps, and that type chooses how Valeur is
            ' formatted before EnumSigneToString joins the operator and the value.
            mChamps = TBL_FK.EnumToString(Champs)
            Dim mTypeDonnerSQL As ModgenBD.EnumTypeDonnerSQL = nsStructure.ModStructure.InfoChamps("TBL_FK", mChamps).TypeDonnerSQL
            ' A string value is passed as is, a date goes through DateA and a number through
            ' RPoint with False. A type outside these cases writes no field or value, only the
            ' brackets and the connector.
            Select Case mTypeDonnerSQL
                Case ModgenBD.EnumTypeDonnerSQL.Chaine_Cote
                    Sql = Sql & mChamps & ModgenBD.EnumSigneToString(Signe, "" & Valeur & "")
                Case ModgenBD.EnumTypeDonnerSQL.Date_Diese
                    Sql = Sql & mChamps & ModgenBD.EnumSigneToString(Signe, "" & DateA(Valeur) & "")
                Case ModgenBD.EnumTypeDonnerSQL.Numeric_Point, ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint
                    Sql = Sql & mChamps & ModgenBD.EnumSigneToString(Signe, "" & RPoint(Valeur, False) & "")
            End Select

            ' After the condition, ParentheseFF closing brackets come before ParentheseFO opening
            ' ones, mirroring the prefix.
            Sql = Sql & Replace(Space(ParentheseFF), " ", ")") & Replace(Space(ParentheseFO), " ", "(")

            ' The connector is written after the condition so the next condition can follow. Any
            ' other value, such as EnumAndOr.Aucun, adds nothing, and zzCol_TBL_FK_PWhere.Sql
            ' relies on that for the last condition.
            If AndOr = EnumAndOr.And Then
                Sql = Sql & " And "
            ElseIf AndOr = EnumAndOr.Or Then
                Sql = Sql & " or "
            End If

        End Function

#End Region

#Region "Propriétés"
        Public Property Champs() As eTBL_FK
            Get
                Champs = mvarChamps
            End Get
            Set(ByVal Value As eTBL_FK)
                mvarChamps = Value
            End Set
        End Property

        Public Property Signe() As EnumSigne
            Get
                Signe = mvarSigne
            End Get
            Set(ByVal Value As EnumSigne)
                mvarSigne = Value
            End Set
        End Property

        Public Property Valeur() As Object
            Get
                Valeur = mvarValeur
            End Get
            Set(ByVal Value As Object)
                mvarValeur = Value

            End Set
        End Property

        Public Property AndOr() As EnumAndOr
            Get
                AndOr = mvarAndOr
            End Get
            Set(ByVal Value As EnumAndOr)
                mvarAndOr = Value
            End Set
        End Property

        Public Property ParentheseDO() As Long
            Get

                ParentheseDO = mvarParentheseDO
            End Get
            Set(ByVal Value As Long)

                mvarParentheseDO = Value
            End Set
        End Property

        Public Property ParentheseDF() As Long
            Get

                ParentheseDF = mvarParentheseDF
            End Get
            Set(ByVal Value As Long)

                mvarParentheseDF = Value
            End Set
        End Property

        Public Property ParentheseFO() As Long
            Get

                ParentheseFO = mvarParentheseFO
            End Get
            Set(ByVal Value As Long)

                mvarParentheseFO = Value
            End Set
        End Property

        Public Property ParentheseFF() As Long
            Get

                ParentheseFF = mvarParentheseFF
            End Get
            Set(ByVal Value As Long)

                mvarParentheseFF = Value
            End Set
        End Property

#End Region

        Public Sub New()

            ' These three get their type's default value; the four counts stay 0 and Valeur stays
            ' Nothing.
            Champs = Nothing
            Signe = Nothing
            AndOr = Nothing

        End Sub

    End Class
End Namespace
