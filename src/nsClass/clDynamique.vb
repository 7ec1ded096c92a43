' Builds pieces of an SQL query on the TBL_TypeDonner table from lists of objects. There is one
' class each for a field in a SELECT list, a WHERE condition and an ORDER BY term, each with its
' own Sql method, plus a matching collection class that holds them in a 1-based VB Collection.
' Each collection's Sql joins its entries' fragments in insertion order. The select list yields
' "Select … From [TBL_TypeDonner]", while the where and order-by lists yield an empty string or
' one that starts with a space (" Where …", " Order By  …"). The where and order-by lists have
' Nouveau and Terminer, which empty the list and switch an Activer flag that nothing in this file
' reads, and every collection can copy itself into a WinForms ListView through Affiche.
Option Strict Off
Option Explicit On
Imports ModgenBD
Namespace nsClass

''' <summary>
''' One WHERE condition: a field, a comparison, a value, the joiner to the next condition and four
''' counts of parentheses written around it.
''' </summary>
Public Class zzCl_TBL_TypeDonner_PWhere
    Private mvarChamps As eTBL_TypeDonner
    Private mvarSigne As EnumSigne
    Private mvarValeur As Object
    Private mvarAndOr As EnumAndOr

    ''' <summary>
    ''' Each count is how many parentheses Sql writes: DF closing then DO opening before the
    ''' condition, FF closing then FO opening after it.
    ''' </summary>
    Private mvarParentheseDO As Long
    Private mvarParentheseDF As Long
    Private mvarParentheseFO As Long
    Private mvarParentheseFF As Long

    ''' <summary>
    ''' The result starts out Nothing and &amp; treats it as empty, so concatenation works from the
    ''' first line. Example: ParentheseDO = 2, ParentheseFF = 1 and AndOr = And give "((" then the
    ''' field and comparison, then ")" and " And ".
    ''' </summary>
    Public Function Sql() As String
        Dim mType As ModgenBD.EnumTypeDonnerSQL
        Dim mPChamps As Object

        ' Space(n) makes n blanks and Replace turns each into a parenthesis; n = 0 gives nothing.
        Sql = Sql & Replace(Space(ParentheseDF), " ", ")")
        Sql = Sql & Replace(Space(ParentheseDO), " ", "(")

        ' The string form of the enum is both written into the SQL and used to look up the field's
        ' SQL type, which picks how Valeur is delimited.
        mPChamps = Tables.ModFunction.TBL_TypeDonner.EnumToString(Champs)
        mType = nsStructure.InfoChamps("TBL_TypeDonner", mPChamps).TypeDonnerSQL
        ' If the type matches none of the cases, only the parentheses and the joiner are written,
        ' with no field or value.
        Select Case mType
        Case EnumTypeDonnerSQL.Chaine_Cote
            ' The "" & ... & "" wrapping makes Valeur a String before it is handed to
            ' EnumSigneToString, which doubles its quotes.
            Sql += mPChamps & EnumSigneToString(Signe, "" & Valeur & "")
        Case EnumTypeDonnerSQL.Date_Diese
            ' Dates go through nsFunction.DateA and are enclosed in # signs.
            Sql += mPChamps & EnumSigneToString(Signe, "#" & nsFunction.DateA(Valeur) & "#")
        Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
            ' Both numeric kinds go through nsFunction.RPoint with False and are written with no
            ' delimiters.
            Sql += mPChamps & EnumSigneToString(Signe, "" & nsFunction.RPoint(Valeur, False) & "")
        End Select


        Sql = Sql & Replace(Space(ParentheseFF), " ", ")")
        Sql = Sql & Replace(Space(ParentheseFO), " ", "(")

        ' Any other AndOr value, such as Aucun or the zero set by New, adds no joiner; the
        ' collection relies on this for its last entry.
        If AndOr = EnumAndOr.And Then
            Sql = Sql + " And "
        ElseIf AndOr = EnumAndOr.Or Then
            Sql = Sql + " or "
        End If

    End Function

    Public Property Champs() As eTBL_TypeDonner
        Get
            Champs = mvarChamps
        End Get
        Set(ByVal Value As eTBL_TypeDonner)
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

    ''' <summary>
    ''' Assigning Nothing to an enum property stores its zero value; Valeur stays Nothing and all
    ''' parenthesis counts stay 0.
    ''' </summary>
    Public Sub New()
        Me.Champs = Nothing
        Me.Signe = Nothing
        Me.AndOr = Nothing
    End Sub
End Class

''' <summary>
''' Ordered list of WHERE conditions; WhereSupp is extra SQL text appended after the conditions with
''' and.
''' </summary>
Public Class zzCol_TBL_TypeDonner_PWhere
        Implements System.Collections.IEnumerable

    Private mvarActiver As Boolean
    Private mvarWhereSupp As String
    Private lCol As Collection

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

    ''' <summary>
    ''' Shorthand that adds a condition with no parentheses.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_TypeDonner, ByVal Signe As EnumSigne, ByVal Valeur As Object, ByVal AndOr As EnumAndOr) As Object
        Add(Champs, Signe, Valeur, AndOr, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Like the four-argument form, with And as the joiner.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_TypeDonner, ByVal Signe As EnumSigne, ByVal Valeur As Object) As Object
        Add(Champs, Signe, Valeur, EnumAndOr.And, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Clear runs before Activer is set, so a new condition list always starts empty.
    ''' </summary>
    Public Function Nouveau() As Object
        Call Clear()
        Activer = True
    End Function
    Public Function Terminer() As Object
        Call Clear()
        Activer = False
    End Function
    Public Function Sql() As String
        Dim mSql As String
        Dim mI As Short
        Dim mAndOr As EnumAndOr

        ' The last entry's joiner is set to Aucun while the clause is built, so it never ends on a
        ' dangling " And " or " or ", and is put back afterwards for a condition added later.
        If Count() > 0 Then mAndOr = Item(Count).AndOr : Item(Count).AndOr = EnumAndOr.Aucun

        ' Entries are joined with no separator of their own; each entry's trailing joiner supplies
        ' it.
        For mI = 1 To Count()
            mSql = mSql & Item(mI).Sql
        Next
        If Count() > 0 Then Item(Count).AndOr = mAndOr
        ' A WhereSupp of Nothing compares equal to "" here, so an unset WhereSupp counts as empty.
        ' Example: conditions "A" and WhereSupp "B" give " Where A and B"; both empty give "".
        If mSql = "" And WhereSupp = "" Then
            Sql = ""
        ElseIf mSql = "" Then
            Sql = " Where " & WhereSupp
        ElseIf WhereSupp = "" Then
            Sql = " Where " & mSql
        ElseIf WhereSupp <> "" And mSql <> "" Then
            Sql = " Where " & mSql & " and " & WhereSupp
        Else
            Sql = ""
        End If

    End Function

    ''' <summary>
    ''' Enumerates the underlying Collection, so For Each yields the condition objects in insertion
    ''' order.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = lCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Entries are added without a key, so they are reached only by their 1-based position; the new
    ''' condition goes last and is returned for further setting.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_TypeDonner, ByVal Signe As EnumSigne, ByVal Valeur As Object, ByVal AndOr As EnumAndOr, ByVal ParentheseDO As Long, ByVal ParentheseDF As Long, ByVal ParentheseFO As Long, ByVal ParentheseFF As Long) As zzCl_TBL_TypeDonner_PWhere

        Dim mPTBL_TypeDonner_PWhere As New zzCl_TBL_TypeDonner_PWhere
        mPTBL_TypeDonner_PWhere.Champs = Champs
        mPTBL_TypeDonner_PWhere.Signe = Signe
        mPTBL_TypeDonner_PWhere.Valeur = Valeur
        mPTBL_TypeDonner_PWhere.AndOr = AndOr
        mPTBL_TypeDonner_PWhere.ParentheseDO = ParentheseDO
        mPTBL_TypeDonner_PWhere.ParentheseDF = ParentheseDF
        mPTBL_TypeDonner_PWhere.ParentheseFO = ParentheseFO
        mPTBL_TypeDonner_PWhere.ParentheseFF = ParentheseFF
        lCol.Add(mPTBL_TypeDonner_PWhere)
        Add = mPTBL_TypeDonner_PWhere
        mPTBL_TypeDonner_PWhere = Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the ListView from scratch: one column per property, all of width pLargeurColonne,
    ''' and one row per condition. CStr on an enum gives its number, not its name.
    ''' </summary>
    Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Integer = 100) As Object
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


        Dim mI As Short
        For mI = 1 To Count()
            pListView.Items.Add(CStr(Me.Item(mI).Champs))
            ' Collection positions start at 1 while ListView rows start at 0, hence mI - 1 to
            ' reach the row just added.
            pListView.Items(mI - 1).SubItems.Add(CStr(Me.Item(mI).Signe))
            pListView.Items(mI - 1).SubItems.Add(Me.Item(mI).Valeur)
            pListView.Items(mI - 1).SubItems.Add(CStr(Me.Item(mI).AndOr))

            pListView.Items(mI - 1).SubItems.Add(CStr(Me.Item(mI).ParentheseDO))
            pListView.Items(mI - 1).SubItems.Add(CStr(Me.Item(mI).ParentheseDF))
            pListView.Items(mI - 1).SubItems.Add(CStr(Me.Item(mI).ParentheseFO))
            pListView.Items(mI - 1).SubItems.Add(CStr(Me.Item(mI).ParentheseFF))
        Next


    End Function

    ''' <summary>
    ''' pIndex goes straight to Collection.Item, which raises an error for a position outside 1 to
    ''' Count.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal pIndex As Object) As zzCl_TBL_TypeDonner_PWhere
        Get
            Item = lCol.Item(pIndex)
        End Get
    End Property

    Public Function Remove(ByVal pIndex As Object) As Object
        lCol.Remove(pIndex)
    End Function

    ''' <summary>
    ''' Removing position 1 repeatedly works because the Collection shifts the remaining entries
    ''' down after each removal.
    ''' </summary>
    Public Function Clear() As Object
        Do While Me.Count > 0
            Call Remove(1)
        Loop
    End Function

    Public Function Count() As Integer
        Count = lCol.Count
    End Function


    ''' <summary>
    ''' Last condition, or Nothing rather than an error when the list is empty.
    ''' </summary>
    Public ReadOnly Property Dernier() As zzCl_TBL_TypeDonner_PWhere
        Get
            If Me.Count > 0 Then
                Dernier = Me.Item(Me.Count)
            Else
                Dernier = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Premier() As zzCl_TBL_TypeDonner_PWhere
        Get
            If Me.Count > 0 Then
                Premier = Me.Item(1)
            Else
                Premier = Nothing
            End If
        End Get
    End Property

    Public Sub New()
        lCol = New Collection
    End Sub
End Class


''' <summary>
''' One ORDER BY term; unlike the WHERE condition, it writes the enum's own name in square brackets
''' instead of calling EnumToString.
''' </summary>
Public Class zzCl_TBL_TypeDonner_POrderBy
    Private mvarChamps As eTBL_TypeDonner
    Private mvarOrder As Enum_Order
    Public Function Sql() As String
        ' Only DESC adds a keyword; ASC and any other value give the bare field, which SQL sorts
        ' ascending.
        If Order = Enum_Order.DESC Then
            Sql = "[" & Champs.ToString & "] DESC"
        Else
            Sql = "[" & Champs.ToString & "]"
        End If
    End Function

    Public Property Champs() As eTBL_TypeDonner
        Get
            Champs = mvarChamps
        End Get
        Set(ByVal Value As eTBL_TypeDonner)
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

    ''' <summary>
    ''' Order gets the zero value of Enum_Order; Sql treats anything but DESC as ascending.
    ''' </summary>
    Public Sub New()
        Me.Champs = Nothing
        Me.Order = Nothing
    End Sub
End Class

Public Class zzCol_TBL_TypeDonner_POrderBy
        Implements System.Collections.IEnumerable

    Private mvarActiver As Boolean
    Private lCol As Collection

    Public Property Activer() As Boolean
        Get
            Activer = mvarActiver
        End Get
        Set(ByVal Value As Boolean)
            mvarActiver = Value
        End Set
    End Property

    Public Function Sql() As String
        Dim mSql As String
        Dim mI As Short

        ' Example: terms A ascending and B descending give " Order By  [A],[B] DESC". mSql starts
        ' Nothing, and += treats it as empty for the first term.
        For mI = 1 To Count()
            If mI = 1 Then
                mSql += Item(mI).Sql
            Else
                mSql = mSql & "," & Item(mI).Sql
            End If
        Next
        If mSql = "" Then
            Sql = ""
        Else
            Sql = " Order By  " & mSql
        End If

    End Function
    ''' <summary>
    ''' Sets Activer before clearing, the opposite order to the WHERE list; the end state is the
    ''' same.
    ''' </summary>
    Public Function Nouveau() As Object
        Activer = True
        Call Clear()
    End Function
    Public Function Terminer() As Object
        Activer = False
        Call Clear()
    End Function

    ''' <summary>
    ''' Defaults to ascending order.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_TypeDonner) As zzCl_TBL_TypeDonner_POrderBy
        Add = Add(Champs, Enum_Order.ASC)
    End Function
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = lCol.GetEnumerator()
    End Function

    Public Function Add(ByVal Champs As eTBL_TypeDonner, ByVal Order As Enum_Order) As zzCl_TBL_TypeDonner_POrderBy

        Dim mPTBL_TypeDonner_POrderBy As New zzCl_TBL_TypeDonner_POrderBy
        mPTBL_TypeDonner_POrderBy.Champs = Champs
        mPTBL_TypeDonner_POrderBy.Order = Order
        lCol.Add(mPTBL_TypeDonner_POrderBy)
        Add = mPTBL_TypeDonner_POrderBy
        mPTBL_TypeDonner_POrderBy = Nothing
    End Function

    ''' <summary>
    ''' Same display as the WHERE list, with only field and order columns.
    ''' </summary>
    Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Integer = 100) As Object
        pListView.Columns.Clear()
        pListView.Items.Clear()

        pListView.Columns.Add("Champs", pLargeurColonne, HorizontalAlignment.Left)
        pListView.Columns.Add("Order", pLargeurColonne, HorizontalAlignment.Left)


        Dim mI As Short
        For mI = 1 To Count()
            pListView.Items.Add(CStr(Me.Item(mI).Champs))
            pListView.Items(mI - 1).SubItems.Add(CStr(Me.Item(mI).Order))
        Next


    End Function

    Default Public ReadOnly Property Item(ByVal pIndex As Object) As zzCl_TBL_TypeDonner_POrderBy
        Get
            Item = lCol.Item(pIndex)
        End Get
    End Property

    Public Function Remove(ByVal pIndex As Object) As Object
        lCol.Remove(pIndex)
    End Function

    Public Function Clear() As Object
        Do While Me.Count > 0
            Call Remove(1)
        Loop
    End Function

    Public Function Count() As Integer
        Count = lCol.Count
    End Function


    ''' <summary>
    ''' Last term, or Nothing on an empty list.
    ''' </summary>
    Public ReadOnly Property Dernier() As zzCl_TBL_TypeDonner_POrderBy
        Get
            If Me.Count > 0 Then
                Dernier = Me.Item(Me.Count)
            Else
                Dernier = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Premier() As zzCl_TBL_TypeDonner_POrderBy
        Get
            If Me.Count > 0 Then
                Premier = Me.Item(1)
            Else
                Premier = Nothing
            End If
        End Get
    End Property

    Public Sub New()
        lCol = New Collection
    End Sub
End Class


''' <summary>
''' One SELECT field with an optional alias.
''' </summary>
Public Class zzCl_TBL_TypeDonner_PSelect
    Private mvarChamps As eTBL_TypeDonner
    Private mvarLibelle As String
    Public Function Sql() As String
        ' New never sets Libelle, and a Nothing string compares equal to "", so an unset alias
        ' gives just the bracketed field; a set alias is written after " as " without brackets.
        If Libelle = "" Then
            Sql = "[" & Champs.ToString & "]"
        Else
            Sql = "[" & Champs.ToString & "]" & " as " & Libelle
        End If
    End Function

    Public Property Champs() As eTBL_TypeDonner
        Get
            Champs = mvarChamps
        End Get
        Set(ByVal Value As eTBL_TypeDonner)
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

    Public Sub New()
        Me.Champs = Nothing
    End Sub
End Class

Public Class zzCol_TBL_TypeDonner_PSelect
        Implements System.Collections.IEnumerable

    Private mvarActiver As Boolean
    Private lCol As Collection

    Public Property Activer() As Boolean
        Get
            Activer = mvarActiver
        End Get
        Set(ByVal Value As Boolean)
            mvarActiver = Value
        End Set
    End Property

    ''' <summary>
    ''' The FROM clause is always added, so the result is a whole SELECT statement. With p1Champs
    ''' True only the first field is written, and the list must not be empty because Item(1) then
    ''' raises an error. With p1Champs False and no fields, the result is "Select  From
    ''' [TBL_TypeDonner]".
    ''' </summary>
    Public Function Sql(Optional ByVal p1Champs As Boolean = False) As String
        Dim mSql As String
        Dim mI As Short
        mSql = mSql & "Select "
        If p1Champs = False Then
            For mI = 1 To Count()
                If mI = 1 Then
                    mSql = mSql & Item(mI).Sql
                Else
                    mSql = mSql & "," & Item(mI).Sql
                End If
            Next
        Else
            mSql = mSql & Item(1).Sql
        End If
        mSql = mSql & " From [TBL_TypeDonner]"
        Sql = mSql

    End Function

    ''' <summary>
    ''' Adds a field with no alias.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_TypeDonner) As Object
        Add(Champs, "")
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = lCol.GetEnumerator()
    End Function

    ''' <summary>
    ''' Adds the field at the end of the list and returns it.
    ''' </summary>
    Public Function Add(ByVal Champs As eTBL_TypeDonner, ByVal Libelle As String) As zzCl_TBL_TypeDonner_PSelect

        Dim mPTBL_TypeDonner_PSelect As New zzCl_TBL_TypeDonner_PSelect
        mPTBL_TypeDonner_PSelect.Champs = Champs
        mPTBL_TypeDonner_PSelect.Libelle = Libelle
        lCol.Add(mPTBL_TypeDonner_PSelect)
        Add = mPTBL_TypeDonner_PSelect
        mPTBL_TypeDonner_PSelect = Nothing
    End Function

    Public Function Affiche(ByRef pListView As System.Windows.Forms.ListView, Optional ByVal pLargeurColonne As Integer = 100) As Object
        pListView.Columns.Clear()
        pListView.Items.Clear()

        pListView.Columns.Add("Champs", pLargeurColonne, HorizontalAlignment.Left)
        pListView.Columns.Add("Libelle", pLargeurColonne, HorizontalAlignment.Left)


        Dim mI As Short
        ' Row mI - 1 is the ListView row matching collection position mI.
        For mI = 1 To Count()
            pListView.Items.Add(CStr(Me.Item(mI).Champs))
            pListView.Items(mI - 1).SubItems.Add(Me.Item(mI).Libelle)
        Next


    End Function

    Default Public ReadOnly Property Item(ByVal pIndex As Object) As zzCl_TBL_TypeDonner_PSelect
        Get
            Item = lCol.Item(pIndex)
        End Get
    End Property

    Public Function Remove(ByVal pIndex As Object) As Object
        lCol.Remove(pIndex)
    End Function

    ''' <summary>
    ''' Empties the list by removing position 1 until Count is 0.
    ''' </summary>
    Public Function Clear() As Object
        Do While Me.Count > 0
            Call Remove(1)
        Loop
    End Function

    Public Function Count() As Integer
        Count = lCol.Count
    End Function


    Public ReadOnly Property Dernier() As zzCl_TBL_TypeDonner_PSelect
        Get
            If Me.Count > 0 Then
                Dernier = Me.Item(Me.Count)
            Else
                Dernier = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' First field, or Nothing on an empty list.
    ''' </summary>
    Public ReadOnly Property Premier() As zzCl_TBL_TypeDonner_PSelect
        Get
            If Me.Count > 0 Then
                Premier = Me.Item(1)
            Else
                Premier = Nothing
            End If
        End Get
    End Property
    Public Sub New()
        lCol = New Collection
    End Sub
End Class
End Namespace
