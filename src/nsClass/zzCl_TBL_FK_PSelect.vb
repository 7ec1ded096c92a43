Namespace nsClass
    ''' <summary>
    ''' Holds one select-list column. Sql brackets the text of Champs.ToString and appends " as "
    ''' plus Libelle, unbracketed, only when Libelle is not empty.
    ''' </summary>
    Public Class zzCl_TBL_FK_PSelect

        'variables locales pour conserver des valeurs de propriétés
#Region "Déclarations variables locales de propriétés"
        Private mvarChamps As eTBL_FK 'variable locale


        Private mvarLibelle As String 'variable locale

#End Region

#Region "Sql"

        Public Function Sql() As String

            ' Libelle starts as Nothing, and in VB Nothing = "" is True, so a member whose label
            ' was never set also gives the bare column.
            If Libelle = "" Then
                Sql = "[" & Champs.ToString & "]"
            Else
                Sql = "[" & Champs.ToString & "] as " & Libelle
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

        Public Property Libelle() As String
            Get

                Libelle = mvarLibelle
            End Get
            Set(ByVal Value As String)

                mvarLibelle = Value
            End Set
        End Property

#End Region

        Public Sub New()
            Champs = Nothing
        End Sub

    End Class
End Namespace
