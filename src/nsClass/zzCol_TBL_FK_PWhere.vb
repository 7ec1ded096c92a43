Imports pStructure.nsBDStructure.Tables.ModFunction

Namespace nsClass
    ''' <summary>
    ''' Ordered list of WHERE conditions plus an optional free-text condition. Sql joins each
    ''' condition's own Sql and builds the whole Where clause.
    ''' </summary>
    Public Class zzCol_TBL_FK_PWhere
        Implements IEnumerable


#Region "Déclarations variables locales de propriétés"

        Private mvarActiver As Boolean 'variable locale
        ''' <summary>
        ''' Raw SQL added after the generated conditions with " and ". It starts as Nothing, which
        ''' compares equal to "".
        ''' </summary>
        Private mvarWhereSupp As String 'variable locale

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

        Public Property WhereSupp() As String
            Get

                WhereSupp = mvarWhereSupp
            End Get
            Set(ByVal Value As String)


                mvarWhereSupp = Value
            End Set
        End Property

#End Region

#Region "Add"

        Public Function Add(ByVal Champs As eTBL_FK, ByVal Signe As EnumSigne, ByVal Valeur As Object, ByVal AndOr As EnumAndOr)
            ' Puts no brackets around the condition.
            Add(Champs, Signe, Valeur, AndOr, 0, 0, 0, 0)
        End Function

        Public Function Add(ByVal Champs As eTBL_FK, ByVal Signe As EnumSigne, ByVal Valeur As Object)
            ' Connects to the next condition with And and puts no brackets around it.
            Add(Champs, Signe, Valeur, EnumAndOr.And, 0, 0, 0, 0)
        End Function

#End Region

#Region "Nouveau-Terminer"

        Public Function Nouveau()
            ' Nouveau and Terminer both empty the list; only the Activer value left behind
            ' differs.
            Clear()
            Activer = True
        End Function

        Public Function Terminer()
            Clear()
            Activer = False
        End Function

#End Region

#Region "Sql"

        Public Function Sql() As String
            Dim lAndOr As EnumAndOr
            ' The last condition's connector is set to Aucun for the build, so the clause does not
            ' end with And or Or. It is then restored, so the stored list is unchanged and
            ' repeated calls give the same text. With A (And) then B (Or), the text is "A And B",
            ' and B keeps Or afterwards.
            If Count() > 0 Then
                lAndOr = Item(Count()).AndOr
                Item(Count()).AndOr = EnumAndOr.Aucun
            End If

            Dim Texte As String
            Dim lSql As String
            Dim i As Short
            For i = 1 To Count()
                lSql = lSql & Item(i).Sql
            Next
            ' If a condition's Sql raises before this line, the last connector stays Aucun.
            If Count() > 0 Then Item(Count()).AndOr = lAndOr

            'Vérifie si le mvarWhereSupp est vide
            If lSql = "" And mvarWhereSupp = "" Then
                Texte = ""
            ElseIf lSql = "" _
            Then
                Texte = " Where " & mvarWhereSupp
            ElseIf mvarWhereSupp = "" _
            Then
                Texte = " Where " & lSql
            ElseIf mvarWhereSupp <> "" And lSql <> "" _
            Then
                Texte = " Where " & lSql & " and " & mvarWhereSupp
            Else : Texte = ""
            End If


            Sql = Texte
        End Function

#End Region


#Region "Add"

        ''' <summary>
        ''' Creates a new condition on each call. The four counts give how many closing and then
        ''' opening brackets go before the condition (DF, DO) and after it (FF, FO), in the order
        ''' zzCl_TBL_FK_PWhere.Sql writes them.
        ''' </summary>
        Public Function Add(ByVal Champs As eTBL_FK, ByVal Signe As EnumSigne, ByVal Valeur As Object, ByVal AndOr As EnumAndOr, ByVal ParentheseDO As Long, ByVal ParentheseDF As Long, ByVal ParentheseFO As Long, ByVal ParentheseFF As Long) As zzCl_TBL_FK_PWhere
            Dim objNewMember As zzCl_TBL_FK_PWhere


            objNewMember = New zzCl_TBL_FK_PWhere

            objNewMember.Champs = Champs
            objNewMember.Signe = Signe
            objNewMember.Valeur = Valeur
            objNewMember.AndOr = AndOr
            objNewMember.ParentheseDO = ParentheseDO
            objNewMember.ParentheseDF = ParentheseDF
            objNewMember.ParentheseFO = ParentheseFO
            objNewMember.ParentheseFF = ParentheseFF

            lCol.Add(objNewMember)

            Add = objNewMember
            objNewMember = Nothing
        End Function

#End Region

#Region "Affiche"

        ''' <summary>
        ''' Rebuilds the ListView with one column per condition property and one row per condition.
        ''' The rows are cleared first so that row i - 1 belongs to condition i.
        ''' </summary>
        Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Integer = 100)
            'efface le ListView
            pListView.Columns.Clear()
            pListView.Items.Clear()

            pListView.Columns.Add("Champs", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("Signe", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("Valeur", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("AndOr", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("ParentheseDO", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("ParentheseDF", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("ParentheseFO", pLargeurColonne, HorizontalAlignment.Left)
            pListView.Columns.Add("ParentheseFF", pLargeurColonne, HorizontalAlignment.Left)

            'Ajoute les valeurs du collection

            Dim i As Short
            For i = 1 To Count()

                pListView.Items.Add(Item(i).Champs)
                pListView.Items(i - 1).SubItems.Add(Item(i).Signe)
                pListView.Items(i - 1).SubItems.Add(Item(i).Valeur)
                pListView.Items(i - 1).SubItems.Add(Item(i).AndOr)
                pListView.Items(i - 1).SubItems.Add(Item(i).ParentheseDO)
                pListView.Items(i - 1).SubItems.Add(Item(i).ParentheseDF)
                pListView.Items(i - 1).SubItems.Add(Item(i).ParentheseFO)
                pListView.Items(i - 1).SubItems.Add(Item(i).ParentheseFF)

            Next
        End Function

#End Region


#Region "Methodes" 'apparaîtra dans la section Methodes

        ''' <summary>
        ''' Indices start at 1, and Add gives no key, so only a number finds a condition.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal pIndex As Object) As zzCl_TBL_FK_PWhere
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

        Public ReadOnly Property Dernier() As zzCl_TBL_FK_PWhere
            Get
                ' Returns Nothing when the list is empty.
                If Count() > 0 Then
                    Dernier = Item(Count())
                Else
                    Dernier = Nothing
                End If

            End Get
        End Property

        Public ReadOnly Property Premier() As zzCl_TBL_FK_PWhere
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
        ''' Created in New, so every method reads it without a Nothing check.
        ''' </summary>
        Private lCol As Collection

#End Region

        ''' <summary>
        ''' Yields conditions in insertion order.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            GetEnumerator = lCol.GetEnumerator
        End Function

        Public Sub New()
            lCol = New Collection
        End Sub

    End Class
End Namespace
