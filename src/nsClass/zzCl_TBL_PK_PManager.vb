Option Explicit On

Imports pStructure.nsBDStructure.nsStructure
Imports pStructure.nsBDStructure.Tables
Imports pStructure.nsBDStructure.nsFunction

Namespace nsClass


#Region "Pattern WHERE "
''' <summary>
''' Builds the WHERE, ORDER BY and SELECT clauses of SQL text for the TBL_PK table from lists of
''' field choices held in memory. Each clause has an item class, whose Sql method renders one
''' fragment, and a collection class. The collection keeps its items in a 1-based Visual Basic
''' Collection, joins their fragments and adds the clause keyword. A WHERE item holds a field, a
''' comparison sign, a value, a connector and four parenthesis counts; the WHERE collection leaves
''' out the last item's connector and appends the free-text condition kept in WhereSupp. Every
''' collection also has an Activer flag, set by Nouveau and Terminer, and can list its items in a
''' ListView.
''' </summary>
Public Class zzCl_TBL_PK_PWhere

    Dim mvarChamps As eTBL_PK
    Dim mvarSigne As EnumSigne
    Dim mvarValeur As Object
    Dim mvarAndOr As EnumAndOr
    ''' <summary>
    ''' The four counts give how many brackets go around this condition. DF closes and DO opens
    ''' before the field; FF closes and FO opens after the value. Nested or grouped conditions are
    ''' made by spreading matching counts over several items.
    ''' </summary>
    Dim mvarParentheseDO As Long
    Dim mvarParentheseDF As Long
    Dim mvarParentheseFO As Long
    Dim mvarParentheseFF As Long

    Public Function Sql() As String

        ' Space(n) followed by Replace turns a count into that many brackets, so ParentheseDF = 1
        ' and ParentheseDO = 2 give ")((". A count of 0 adds nothing. Closing brackets come before
        ' opening ones, so one item can end one group and start the next.
        Sql = Sql & Replace(Space(ParentheseDF), " ", ")") & Replace(Space(ParentheseDO), " ", "(")

        Dim lInfoChamps As nsStructure.ModStructure.Struct_InfoChamps
        Dim lChampsBd As Object
        ' The enum value is turned into the database column name, and that name is looked up in
        ' the TBL_PK structure to find its SQL data type. The type then decides how the value is
        ' formatted.
        lChampsBd = ModFunction.TBL_PK.EnumToString(Champs)
        lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_PK", CStr(lChampsBd))


        ' The value goes through DateA for date columns and RPoint(Valeur, False) for numeric
        ' columns. String columns use it as it is. EnumSigneToString then joins the sign and the
        ' formatted value, and the result is appended directly after the column name.
        Select Case lInfoChamps.TypeDonnerSQL
            Case ModgenBD.EnumTypeDonnerSQL.Chaine_Cote
                Sql = Sql + (lChampsBd & ModgenBD.EnumSigneToString(Signe, "" & Valeur & ""))
            Case ModgenBD.EnumTypeDonnerSQL.Date_Diese
                Sql = Sql + (lChampsBd & ModgenBD.EnumSigneToString(Signe, "" & DateA(Valeur) & ""))
            Case ModgenBD.EnumTypeDonnerSQL.Numeric_Point, ModgenBD.EnumTypeDonnerSQL.Numeric_SansPoint
                Sql = Sql + (lChampsBd & ModgenBD.EnumSigneToString(Signe, "" & RPoint(Valeur, False) & ""))
            ' Any other data type adds neither column nor value, but the brackets and the
            ' connector are still written.
            Case Else

        End Select

        ' The trailing brackets are built in the same way as the leading ones: FF closing brackets
        ' first, then FO opening ones.
        Sql = Sql & Replace(Space(ParentheseFF), " ", ")") & Replace(Space(ParentheseFO), " ", "(")

        ' The connector is written only for And or Or. Any other value, such as the Aucun the
        ' collection sets on its last item, ends the fragment with no connector.
        If AndOr = EnumAndOr.And Then
            Sql = Sql & " And "
        ElseIf AndOr = EnumAndOr.Or Then
            Sql = Sql & " or "
        End If
    End Function
    Public Property Champs() As eTBL_PK
        Get
            Champs = mvarChamps
        End Get
        Set(ByVal Value As eTBL_PK)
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

    ' initialisation de la class a la creation
    Public Sub New()
        ' Assigning Nothing to these enum properties gives them the default value of each enum.
        Champs = Nothing
        Signe = Nothing
        AndOr = Nothing
    End Sub


End Class


''' <summary>
''' Holds the WHERE conditions in the order they were added. Sql joins them in that order, so each
''' item's AndOr links it to the next item.
''' </summary>
Public Class zzCol_TBL_PK_PWhere
    Implements System.Collections.IEnumerable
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
    ' Ajout Simplifie
    Public Function Add(ByVal Champs As eTBL_PK, ByVal Signe As EnumSigne, ByVal Valeur As Object, ByVal AndOr As EnumAndOr)
        Add(Champs, Signe, Valeur, AndOr, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Shortest form: the connector defaults to And and all bracket counts are 0.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_PK, ByVal Signe As EnumSigne, ByVal Valeur As Object)
        Add(Champs, Signe, Valeur, EnumAndOr.And, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Starts a new set of conditions by emptying the list and turning Activer on. Terminer also
    ''' empties the list but turns Activer off.
    ''' </summary>
    Public Function Nouveau()
        Clear()
        Activer = True
    End Function
    Public Function Terminer()
        Clear()
        Activer = False
    End Function
    ''' <summary>
    ''' Returns "" when there are no conditions and WhereSupp is empty; otherwise the result starts
    ''' with " Where ". When both parts are present, WhereSupp is joined with " and ". Example: the
    ''' items (A, And) and (B, Or) with WhereSupp "X" give " Where A And B and X".
    ''' </summary>
    Public Function Sql() As String

        Dim lAndOr As EnumAndOr
        If Count() > 0 Then
            ' The last item's connector is kept and set to Aucun so the joined text does not end
            ' with a dangling And or Or. It is put back after the loop, so the stored items are
            ' the same after the call.
            lAndOr = Me(Count()).AndOr
            Me(Count()).AndOr = EnumAndOr.Aucun
        End If

        Dim i As Int16
        Dim lSql As String
        For i = 1 To Count()
            lSql = lSql & Me(i).Sql
        Next
        If Count() > 0 Then Me(Count()).AndOr = lAndOr
        If lSql = "" And WhereSupp = "" Then
            Sql = ""
        ElseIf lSql = "" Then
            Sql = " Where " & WhereSupp
        ElseIf WhereSupp = "" Then
            Sql = " Where " & lSql
        ElseIf WhereSupp <> "" And lSql <> "" Then
            Sql = " Where " & lSql & " and " & WhereSupp
        Else
            Sql = ""
        End If
    End Function
    ' pour chaque element d'une collection
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' For Each walks the inner Collection, which yields the items in the order they were
        ' added.
        GetEnumerator = lCol.GetEnumerator
    End Function
    Dim mvarActiver As Boolean
    Dim mvarWhereSupp As String
    ''' <summary>
    ''' A Visual Basic Collection is 1-based, so every loop and Item call in this class counts from
    ''' 1 to Count().
    ''' </summary>
    Dim lCol As New Collection
    ''' <summary>
    ''' Full form: copies every argument into a new item, adds it at the end of the list and returns
    ''' it so the caller can change it afterward.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_PK, ByVal Signe As EnumSigne, ByVal Valeur As Object, ByVal AndOr As EnumAndOr, ByVal ParentheseDO As Long, ByVal ParentheseDF As Long, ByVal ParentheseFO As Long, ByVal ParentheseFF As Long) As zzCl_TBL_PK_PWhere
        Dim NewMember As zzCl_TBL_PK_PWhere
        NewMember = New zzCl_TBL_PK_PWhere
        NewMember.Champs = Champs
        NewMember.Signe = Signe
        NewMember.Valeur = Valeur
        NewMember.AndOr = AndOr
        NewMember.ParentheseDO = ParentheseDO
        NewMember.ParentheseDF = ParentheseDF
        NewMember.ParentheseFO = ParentheseFO
        NewMember.ParentheseFF = ParentheseFF
        lCol.Add(NewMember)
        Add = NewMember
        NewMember = Nothing
    End Function
    ''' <summary>
    ''' Rebuilds the ListView from scratch with one column per item property and one row per
    ''' condition. Every column gets the width pLargeurColonne.
    ''' </summary>
    Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Long = 100)
        pListView.Columns.Clear()
        pListView.Items.Clear()
        pListView.Columns.Add("Champs", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("Signe", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("Valeur", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("AndOr", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("ParentheseDO", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("ParentheseDF", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("ParentheseFO", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("ParentheseFF", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)

        Dim i As Int16
        For i = 1 To Count()
            ' Rows are counted from 0 in the ListView and items from 1 in the Collection, so row i
            ' - 1 is the one just added for item i. This holds only because Items was cleared
            ' before the loop.
            pListView.Items.Add(Me(i).Champs)
            pListView.Items(i - 1).SubItems.Add(Me(i).Signe)
            pListView.Items(i - 1).SubItems.Add(Me(i).Valeur)
            pListView.Items(i - 1).SubItems.Add(Me(i).AndOr)
            pListView.Items(i - 1).SubItems.Add(Me(i).ParentheseDO)
            pListView.Items(i - 1).SubItems.Add(Me(i).ParentheseDF)
            pListView.Items(i - 1).SubItems.Add(Me(i).ParentheseFO)
            pListView.Items(i - 1).SubItems.Add(Me(i).ParentheseFF)
        Next i

    End Function
    ''' <summary>
    ''' pIndex is passed straight to Collection.Item, which takes a 1-based position or a key. An
    ''' index outside the range raises an error from the Collection.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal pIndex) As zzCl_TBL_PK_PWhere
        Get
            Item = lCol.Item(pIndex)
        End Get
    End Property
    Public Function Remove(ByVal pIndex) As Object
        lCol.Remove(pIndex)
    End Function
    ''' <summary>
    ''' Removing position 1 again and again empties the list, because the remaining items move down
    ''' after each removal.
    ''' </summary>
    Public Function Clear() As Object
        While Count() > 0
            Remove(1)
        End While
    End Function
    Public Function Count() As Integer
        Count = lCol.Count
    End Function
    ''' <summary>
    ''' Returns Nothing when the list is empty instead of raising an error; Premier below works the
    ''' same way.
    ''' </summary>
    Public ReadOnly Property Dernier() As zzCl_TBL_PK_PWhere
        Get
            If Count() > 0 Then
                Dernier = Item(Count)
            Else
                Dernier = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property Premier() As zzCl_TBL_PK_PWhere
        Get
            If Count() > 0 Then
                Premier = Item(1)
            Else
                Premier = Nothing
            End If
        End Get
    End Property
End Class

''' <summary>
''' A single ORDER BY term. The field is written in square brackets and DESC is added only when the
''' order is DESC.
''' </summary>
Public Class zzCl_TBL_PK_POrderBy
    Dim mvarChamps As eTBL_PK
    Dim mvarOrder As Enum_Order

    Public Function Sql() As String
        If Order = Enum_Order.DESC Then
            ' Champs.ToString gives the enum member's name. The WHERE item gets its column name
            ' from EnumToString instead.
            Sql = "[" & Champs.ToString & "] DESC"
        Else
            ' Any order other than DESC writes no keyword, and SQL then sorts ascending by
            ' default.
            Sql = "[" & Champs.ToString & "]"
        End If
    End Function
    Public Property Champs() As eTBL_PK
        Get
            Champs = mvarChamps
        End Get
        Set(ByVal Value As eTBL_PK)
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

    ' initialisation de la class a la creation
    Public Sub New()
        Champs = Nothing
        Order = Nothing
    End Sub

End Class

''' <summary>
''' Holds the ORDER BY terms. Their order in the list is the sort priority.
''' </summary>
Public Class zzCol_TBL_PK_POrderBy
    Implements System.Collections.IEnumerable

    Dim mvarActiver As Boolean
    Public Property Activer() As Boolean
        Get
            Activer = mvarActiver
        End Get
        Set(ByVal Value As Boolean)
            mvarActiver = Value
        End Set
    End Property
    ''' <summary>
    ''' Terms are joined with commas and no spaces, for example "[A],[B] DESC". An empty list gives
    ''' "", so the clause can be appended without a check.
    ''' </summary>
    Public Function Sql() As String
        Dim lSql As String
        Dim i As Int16
        For i = 1 To Count()
            If i = 1 Then
                lSql = lSql & Item(i).Sql
            Else
                lSql = lSql & "," & Item(i).Sql
            End If
        Next

        If lSql = "" Then
            Sql = ""
        Else
            Sql = " Order By  " & lSql
        End If

    End Function
    ''' <summary>
    ''' Same effect as in the WHERE collection: the list is emptied and Activer is set. Here the
    ''' flag is set before the list is cleared.
    ''' </summary>
    Public Function Nouveau()
        Activer = True
        Clear()
    End Function
    Public Function Terminer()
        Activer = False
        Clear()
    End Function
    ''' <summary>
    ''' Adding a field with no order given sorts it ascending.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_PK) As zzCl_TBL_PK_POrderBy
        Add = Add(Champs, Enum_Order.ASC)
    End Function
    ' pour chaque element d'une collection
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = lCol.GetEnumerator
    End Function
    Dim lCol As New Collection

    Public Function Add(ByVal Champs As eTBL_PK, ByVal Order As Enum_Order) As zzCl_TBL_PK_POrderBy
        Dim NewMember As zzCl_TBL_PK_POrderBy
        NewMember = New zzCl_TBL_PK_POrderBy
        NewMember.Champs = Champs
        NewMember.Order = Order
        lCol.Add(NewMember)
        Add = NewMember
        NewMember = Nothing
    End Function
    Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Long = 100)
        pListView.Columns.Clear()
        pListView.Items.Clear()
        pListView.Columns.Add("Champs", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("Order", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        Dim i As Int16
        For i = 1 To Count()
            pListView.Items.Add(Me(i).Champs)
            pListView.Items(i - 1).SubItems.Add(Me(i).Order)
        Next i
    End Function
    Default Public ReadOnly Property Item(ByVal pIndex) As zzCl_TBL_PK_POrderBy
        Get
            Item = lCol.Item(pIndex)
        End Get
    End Property
    Public Function Remove(ByVal pIndex) As Object
        lCol.Remove(pIndex)
    End Function
    Public Function Clear() As Object
        While Count() > 0
            Remove(1)
        End While
    End Function
    Public Function Count() As Integer
        Count = lCol.Count
    End Function
    Public ReadOnly Property Dernier() As zzCl_TBL_PK_POrderBy
        Get
            If Count() > 0 Then
                Dernier = Item(Count)
            Else
                Dernier = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property Premier() As zzCl_TBL_PK_POrderBy
        Get
            If Count() > 0 Then
                Premier = Item(1)
            Else
                Premier = Nothing
            End If
        End Get
    End Property
End Class


''' <summary>
''' One column of the SELECT list. The field is written in square brackets, with an alias when
''' Libelle is not empty.
''' </summary>
Public Class zzCl_TBL_PK_PSelect
    Dim mvarChamps As eTBL_PK
    Dim mvarLibelle As String

    Public Function Sql() As String

        If Libelle = "" Then
            Sql = "[" & Champs.ToString & "]"
        Else
            ' The alias is appended as it is, with no brackets or quotes, so it must already be a
            ' valid SQL name.
            Sql = "[" & Champs.ToString & "] as " & Libelle
        End If

    End Function

    Public Property Champs() As eTBL_PK
        Get
            Champs = mvarChamps
        End Get
        Set(ByVal Value As eTBL_PK)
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

    ' initialisation de la class a la creation
    Public Sub New()
        Champs = Nothing
    End Sub

End Class

''' <summary>
''' Holds the columns to select. Sql joins them and adds the FROM part, which always names the
''' TBL_PK table.
''' </summary>
Public Class zzCol_TBL_PK_PSelect
    Implements System.Collections.IEnumerable
    Dim mvarActiver As Boolean
    Public Property Activer() As Boolean
        Get
            Activer = mvarActiver
        End Get
        Set(ByVal Value As Boolean)
            mvarActiver = Value
        End Set
    End Property
    ''' <summary>
    ''' When p1Champs is False, all columns are joined with commas. When it is True, only the first
    ''' column is written. In that case the list must hold at least one item, or Me(1) raises an
    ''' error from the Collection.
    ''' </summary>
    Public Function Sql(Optional ByVal p1Champs As Boolean = False) As String
        Dim i As Int16
        Sql = Sql & "Select "
        If p1Champs = False Then
            For i = 1 To Count()
                If i = 1 Then
                    Sql = Sql & Me(i).Sql
                Else
                    Sql = Sql & "," & Me(i).Sql
                End If
            Next
        Else
            Sql = Sql & Me(1).Sql
        End If
        ' The table name is fixed here, so this collection always selects from TBL_PK, whatever
        ' fields it holds.
        Sql = Sql & " From [TBL_PK]"
    End Function
    ''' <summary>
    ''' Adding a field without a label gives an empty Libelle, so no alias is written.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_PK)
        Add(Champs, "")
    End Function
    ' pour chaque element d'une collection
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = lCol.GetEnumerator
    End Function
    Dim lCol As New Collection
    ''' <summary>
    ''' Creates the item, adds it at the end of the list and returns it, so the SELECT order follows
    ''' the order of calls.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_PK, ByVal Libelle As String) As zzCl_TBL_PK_PSelect
        Dim NewMember As zzCl_TBL_PK_PSelect
        NewMember = New zzCl_TBL_PK_PSelect
        NewMember.Champs = Champs
        NewMember.Libelle = Libelle
        lCol.Add(NewMember)
        Add = NewMember
        NewMember = Nothing
    End Function
    ''' <summary>
    ''' Same ListView layout as the other collections, here with Champs and Libelle columns. The row
    ''' index is again i - 1 because the collection is 1-based.
    ''' </summary>
    Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Long = 100)
        pListView.Columns.Clear()
        pListView.Items.Clear()
        pListView.Columns.Add("Champs", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        pListView.Columns.Add("Libelle", CInt(pLargeurColonne), Windows.Forms.HorizontalAlignment.Left)
        Dim i As Int16
        For i = 1 To Count()
            pListView.Items.Add(Me(i).Champs)
            pListView.Items(i - 1).SubItems.Add(Me(i).Libelle)
        Next i
    End Function
    Default Public ReadOnly Property Item(ByVal pIndex) As zzCl_TBL_PK_PSelect
        Get
            Item = lCol.Item(pIndex)
        End Get
    End Property
    Public Function Remove(ByVal pIndex) As Object
        lCol.Remove(pIndex)
    End Function
    Public Function Clear() As Object
        While Count() > 0
            Remove(1)
        End While
    End Function
    Public Function Count() As Integer
        Count = lCol.Count
    End Function
    Public ReadOnly Property Dernier() As zzCl_TBL_PK_PSelect
        Get
            If Count() > 0 Then
                Dernier = Item(Count)
            Else
                Dernier = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property Premier() As zzCl_TBL_PK_PSelect
        Get
            If Count() > 0 Then
                Premier = Item(1)
            Else
                Premier = Nothing
            End If
        End Get
    End Property
End Class

#End Region

End Namespace
