Imports pStructure.nsBDStructure.Tables.ModFunction

Namespace nsClass
    ''' <summary>
    ''' Holds one ORDER BY term created by zzCol_TBL_FK_POrderBy.Add. Sql puts the text of
    ''' Champs.ToString in brackets and adds DESC only for Enum_Order.DESC.
    ''' </summary>
    Public Class zzCl_TBL_FK_POrderBy

        'variables locales
        'conserve les valeurs de proprietés
#Region "Déclarations variables locales de propriétés"

        Private mvarChamps As eTBL_FK 'variable locale

        Private mvarOrder As Enum_Order 'variable locale
#End Region

#Region "Sql"

        Public Function Sql() As String

            ' Any other Order, including ASC and the default left by New, gives the bracketed
            ' field alone, which SQL sorts ascending.
            If Order = Enum_Order.DESC Then
                Sql = "[" & Champs.ToString & "] DESC"
            Else
                Sql = "[" & Champs.ToString & "]"
            End If


        End Function

#End Region


#Region "PropriétésPublic"

        Public Property Champs() As eTBL_FK
            Get

                Champs = mvarChamps
            End Get
            Set(ByVal Value As eTBL_FK)

                mvarChamps = Value
            End Set
        End Property


        Public Property Order() As Enum_Order
            Get

                Order = mvarOrder
            End Get
            Set(ByVal Value As Enum_Order)

                mvarOrder = Value
            End Set
        End Property


#End Region

        Public Sub New()
            ' Assigning Nothing gives each property its type's default value.
            Champs = Nothing

            Order = Nothing
        End Sub

    End Class

End Namespace
