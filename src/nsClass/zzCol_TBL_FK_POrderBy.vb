Imports pStructure.nsBDStructure.Tables.ModFunction

Namespace nsClass
    ''' <summary>
    ''' Ordered list of ORDER BY terms kept in a 1-based VB Collection; Add appends terms and Sql
    ''' joins them into the clause.
    ''' </summary>
    Public Class zzCol_TBL_FK_POrderBy
        Implements IEnumerable
        'variables locales pour conserver des valeurs de propriétés
#Region "Déclarations variables locales de propriétés"
        ''' <summary>
        ''' Set only by Nouveau and Terminer; no method of this class reads it.
        ''' </summary>
        Private mvarActiver As Boolean 'variable locale
#End Region

#Region "Propriétés"

        Public Property Activer() As Boolean
            Get

                Activer = mvarActiver
            End Get
            Set(ByVal Value As Boolean)


                mvarActiver = Value
            End Set
        End Property


#End Region


#Region "Sql"

        ''' <summary>
        ''' Joins each term's Sql with commas in insertion order. For terms whose Champs text is Nom
        ''' (ascending) and Prenom (DESC), the result is " Order By  [Nom],[Prenom] DESC". With no
        ''' terms the result is "", so a caller can append it unconditionally.
        ''' </summary>
        Public Function Sql() As String
            Dim i As Short
            Dim lSql As String
            For i = 1 To Count()
                If i = 1 Then
                    lSql = lSql & Item(i).Sql
                Else
                    lSql = lSql & "," & Item(i).Sql
                End If

            Next

            ' lSql starts as Nothing, which compares equal to "", so an empty list reaches this
            ' branch.
            If lSql = "" Then
                Sql = ""
            Else
                Sql = " Order By  " & lSql
            End If

        End Function

#End Region

#Region "Add"


        Public Function Add(ByVal Champs As eTBL_FK) As zzCl_TBL_FK_POrderBy
            ' Ascending is the default direction.
            Add = Add(Champs, Enum_Order.ASC)
        End Function

#End Region


#Region "Nouveau-Terminer"
        Public Function Nouveau()
            ' Nouveau and Terminer both empty the list; they differ only in the Activer value left
            ' behind.
            Activer = True
            Clear()
        End Function

        Public Function Terminer()
            Activer = False
            Clear()
        End Function
#End Region


#Region "Methodes" 'apparaîtra dans la section Methodes

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            GetEnumerator = lCol.GetEnumerator
        End Function


        ''' <summary>
        ''' Each call creates a new term, so adding the same field twice writes it twice in the
        ''' clause. The term is returned so the caller can still change it.
        ''' </summary>
        Public Function Add(ByVal Champs As eTBL_FK, ByVal Order As Enum_Order) As zzCl_TBL_FK_POrderBy
            Dim objNewMember As zzCl_TBL_FK_POrderBy

            objNewMember = New zzCl_TBL_FK_POrderBy

            objNewMember.Champs = Champs
            objNewMember.Order = Order


            lCol.Add(objNewMember)

            Add = objNewMember
            objNewMember = Nothing
        End Function


        ''' <summary>
        ''' Rebuilds the ListView from scratch with one row per term. Clearing the rows first is
        ''' what makes row i - 1 match term i in the loop.
        ''' </summary>
        Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Integer = 100)
            'efface le ListView
            pListView.Columns.Clear()
            pListView.Items.Clear()

            pListView.Columns.Add("Champs", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("Order", pLargeurColonne, HorizontalAlignment.Left)

            'Ajoute les valeurs du collection
            Dim i As Short
            For i = 1 To Count()

                pListView.Items.Add(Item(i).Champs)
                pListView.Items(i - 1).SubItems.Add(Item(i).Order)

            Next
        End Function

        ''' <summary>
        ''' Collection indices start at 1, and Add never gives a key, so only a number finds a term
        ''' here.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal pIndex As Object) As zzCl_TBL_FK_POrderBy
            Get
                'utilisée lorsque vous vous référerez à un élément de la collection
                'pIndex contient soit l'index soit la clé de la collection
                Item = lCol.Item(pIndex)
            End Get
        End Property

        Public Function Remove(ByVal pIndex As Object)
            'utilisée lorsque vous supprimerez un élément de la collection
            'pIndex contient soit l'index soit la clé de la collection
            lCol.Remove(pIndex)
        End Function

        Public Function Clear()
            ' Removes the first element until none is left.
            While Count() > 0
                Remove(1)
            End While

        End Function

        Public Function Count() As Integer
            'utilisée lorsque vous recupererez le nombre d'éléments dans
            'la collection utilisez: x.Count
            Count = lCol.Count
        End Function

        Public ReadOnly Property Dernier() As zzCl_TBL_FK_POrderBy
            Get
                ' Dernier and Premier return Nothing on an empty list instead of raising.
                If Count() > 0 Then
                    Dernier = Item(Count())
                Else
                    Dernier = Nothing
                End If

            End Get
        End Property

        Public ReadOnly Property Premier() As zzCl_TBL_FK_POrderBy
            Get
                If Count() > 0 Then
                    Premier = Item(1)
                Else
                    Premier = Nothing
                End If

            End Get
        End Property
#End Region


#Region "Variables Locales"
        ''' <summary>
        ''' Created in New, so every method can use it without a Nothing check.
        ''' </summary>
        Private lCol As Collection

#End Region

        Public Sub New()
            lCol = New Collection
        End Sub

    End Class
End Namespace
