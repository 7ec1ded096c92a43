' Keeps an in-memory copy of TBL_FK in a DataSet filled through an OleDbDataAdapter. Callers read,
' add, change and mark rows deleted, and the changes are written back with commands built by
' OleDbCommandBuilder. Load must run first, because it sets the adapter and the table schema that
' Add, Update and every row access rely on. Rows are reached through one shared zCl_TBL_FK_DataSet
' cursor: Item(pLigne) stores the index in lLigne and returns that same object, whose properties
' then work on that row. The connection is opened only around loading and saving.
Imports System.Data.OleDb
Imports pStructure.nsBDStructure.Tables
Imports pStructure.nsBDStructure.nsFunction
Namespace nsClass
Public Class TBL_FK_DataSet
    ''' <summary>
    ''' The single row cursor handed out by Item(pLigne). Because it is shared, a reference kept
    ''' from Item(0) points at row 1 once Item(1) is called.
    ''' </summary>
    Private lClassLigne As zCl_TBL_FK_DataSet
    Public lLigne As Integer
    Public lDataSet As New System.Data.DataSet
    Public lAdapter As OleDbDataAdapter
    Private lQuotePrefix As String
    Private lQuoteSuffix As String

    ''' <summary>
    ''' Returns the index of the first non-deleted row whose field pChamps equals pFind, or -1. The
    ''' index counts deleted rows too, so it can go straight to Item or Remove. With pTrim and
    ''' pNoCase both True, a field holding " Abc " matches pFind "abc", since both sides become
    ''' "abc" before the comparison.
    ''' </summary>
    Public Function Existe(ByVal pFind As Object, ByVal pChamps As eTBL_FK, ByVal pTrim As Boolean, ByVal pNoCase As Boolean) As Integer
        Dim i As Integer
        Dim lValue As Object
        Dim lValueFind As Object

        For i = 0 To Me.Count - 1
            If lDataSet.Tables(0).Rows(i).RowState = DataRowState.Deleted Then Continue For
            lValue = Me.Item(i, pChamps)
            lValueFind = pFind
            If pTrim = True Then
                lValue = CStr(lValue).Trim
                lValueFind = CStr(lValueFind).Trim
            End If
            If pNoCase = True Then
                lValue = CStr(lValue).ToLower
                lValueFind = CStr(lValueFind).ToLower
            End If
            If lValue = lValueFind Then
                Return i
            End If
        Next

        Return -1 'Pas trouvé
    End Function

    Public Function Existe(ByVal pFind As Object, ByVal pChamps As eTBL_FK) As Integer
        Return Existe(pFind, pChamps, False, False)
    End Function

    ''' <summary>
    ''' Picks a field by its enumeration member, which lets Existe and Affiche choose fields at run
    ''' time; Aucun yields an empty string. It also moves the shared cursor to pLigne.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal pLigne As Integer, ByVal pEnum As eTBL_FK) As Object
        Get
            Select Case pEnum
                Case eTBL_FK.Aucun
                    Return ""
                    '--
                Case eTBL_FK.ID
                    Return Me.Item(pLigne).ID
                    '--
                Case eTBL_FK.ID_PK
                    Return Me.Item(pLigne).ID_PK
                    '--
                Case eTBL_FK.Libelle
                    Return Me.Item(pLigne).Libelle
                    '--
                Case eTBL_FK.Description
                    Return Me.Item(pLigne).Description
                    '--
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds pListView from scratch: one column per chosen field and one item per non-deleted
    ''' row. Choices equal to Aucun are skipped and the rest keep their order. Affiche(lv, Libelle,
    ''' eTBL_FK.Aucun, ID) gives a Libelle column, then an ID column, with the ID shown as the
    ''' item's first sub-item.
    ''' </summary>
    Public Function Affiche(ByRef pListView As ListView, _
                                  ByVal pChoix1 As eTBL_FK, _
                         Optional ByVal pChoix2 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix3 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix4 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix5 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix6 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix7 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix8 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix9 As eTBL_FK = eTBL_FK.Aucun, _
                         Optional ByVal pChoix10 As eTBL_FK = eTBL_FK.Aucun)

        Dim lRow As Integer
        Dim lField As Long
        Dim lColumn As Long
        ' A VB Collection is 1-based, which is why the loops below start at 1.
        Dim lColumns As New Collection
        If pChoix1 <> eTBL_FK.Aucun Then lColumns.Add(pChoix1)
        If pChoix2 <> eTBL_FK.Aucun Then lColumns.Add(pChoix2)
        If pChoix3 <> eTBL_FK.Aucun Then lColumns.Add(pChoix3)
        If pChoix4 <> eTBL_FK.Aucun Then lColumns.Add(pChoix4)
        If pChoix5 <> eTBL_FK.Aucun Then lColumns.Add(pChoix5)
        If pChoix6 <> eTBL_FK.Aucun Then lColumns.Add(pChoix6)
        If pChoix7 <> eTBL_FK.Aucun Then lColumns.Add(pChoix7)
        If pChoix8 <> eTBL_FK.Aucun Then lColumns.Add(pChoix8)
        If pChoix9 <> eTBL_FK.Aucun Then lColumns.Add(pChoix9)
        If pChoix10 <> eTBL_FK.Aucun Then lColumns.Add(pChoix10)

        pListView.Columns.Clear()
        pListView.Items.Clear()
        If lColumns.Count > 0 Then
            For lColumn = 1 To lColumns.Count
                pListView.Columns.Add(ModFunction.TBL_FK.EnumToString(lColumns(lColumn)), 100, HorizontalAlignment.Left)
            Next lColumn
        End If
        For lRow = 0 To Me.Count - 1
            ' A row marked deleted by Remove is not shown.
            If lDataSet.Tables(0).Rows(lRow).RowState = DataRowState.Deleted Then Continue For
            If lColumns.Count > 0 Then
                pListView.Items.Add(Me.Item(lRow, lColumns(1)))
            End If
            If lColumns.Count > 1 Then
                For lField = 2 To lColumns.Count
                    ' The row's item is the last one added, since the list was cleared and one
                    ' item is added per row shown.
                    pListView.Items.Item(pListView.Items.Count - 1).SubItems.Add(Me.Item(lRow, lColumns(lField)))
                Next lField
            End If
        Next lRow
    End Function
    Public Function Substitut()
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Select Case lDataSet.Tables(0).Rows(0).RowState
                Case DataRowState.Detached
                Case DataRowState.Added
                Case DataRowState.Deleted
                Case DataRowState.Modified
                Case DataRowState.Unchanged
            End Select

        Next i
    End Function

    Public Function Close()
        Me.lDataSet.Dispose()
        Me.lAdapter.Dispose()
    End Function
    ''' <summary>
    ''' Appends a row with state Added; nothing reaches the database until Update. Zero IDs and
    ''' empty strings are stored as DBNull, because in VB a String equal to "" also compares equal
    ''' to Nothing. So Add(0, 3, "", "x") leaves ID and Libelle null, and the cursor reads them back
    ''' as 0 and "".
    ''' </summary>
    Public Function Add(ByVal ID As Long, ByVal ID_PK As Long, ByVal Libelle As String, ByVal Description As String)
        Dim lMyNewDataRow As DataRow = lDataSet.Tables(0).NewRow

        If ID = 0 Then
            lMyNewDataRow("ID") = System.Convert.DBNull
        Else
            lMyNewDataRow("ID") = ID
        End If

        If ID_PK = 0 Then
            lMyNewDataRow("ID_PK") = System.Convert.DBNull
        Else
            lMyNewDataRow("ID_PK") = ID_PK
        End If

        If Libelle = Nothing Then
            lMyNewDataRow("Libelle") = System.Convert.DBNull
        Else
            lMyNewDataRow("Libelle") = Libelle
        End If

        If Description = Nothing Then
            lMyNewDataRow("Description") = System.Convert.DBNull
        Else
            lMyNewDataRow("Description") = Description
        End If

        ' A row the table rejects, such as one with a duplicate key, is only reported in a message
        ' box and is not added.
        Try
            Me.lDataSet.Tables(0).Rows.Add(lMyNewDataRow)
        Catch ex As Exception
            MsgBox("Message :" & vbCrLf & ex.Message & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "Source :" & vbCrLf & ex.Source)
        End Try


        lMyNewDataRow = Nothing
    End Function

    ''' <summary>
    ''' Saves pending Added, Modified and Deleted rows through lAdapter. Each flag decides whether
    ''' the builder supplies that command. pUpdateCmdOptimise swaps the generated update text for
    ''' the one from ModFonction.GENCODE_CommandSQL_UpdateCommande. A prior Load is needed, since
    ''' the builder derives its commands from the adapter's select command.
    ''' </summary>
    Public Function Update(Optional ByVal pUpdateCmd As Boolean = True, Optional ByVal pInsertCmd As Boolean = True, Optional ByVal pDeleteCmd As Boolean = True, Optional ByVal pUpdateCmdOptimise As Boolean = False)
        Dim lMyCmdBuilder As OleDbCommandBuilder
        If ModgenBD.clBaseDonne.BaseDonne.State <> ConnectionState.Open Then
            ModgenBD.clBaseDonne.BaseDonne.Open()
        End If

        lMyCmdBuilder = New OleDbCommandBuilder(Me.lAdapter)
        ' These characters wrap table and column names in the generated SQL; they come from the
        ' constructor.
        lMyCmdBuilder.QuotePrefix = lQuotePrefix
        lMyCmdBuilder.QuoteSuffix = lQuoteSuffix


        If pUpdateCmd = True Then
            Me.lAdapter.UpdateCommand = lMyCmdBuilder.GetUpdateCommand
            If pUpdateCmdOptimise = True Then
                Me.lAdapter.UpdateCommand.CommandText = ModFonction.GENCODE_CommandSQL_UpdateCommande(Me.lDataSet, ModgenBD.TypeBase)
            End If
        End If

        If pInsertCmd = True Then
            Me.lAdapter.InsertCommand = lMyCmdBuilder.GetInsertCommand
        End If

        If pDeleteCmd = True Then
            Me.lAdapter.DeleteCommand = lMyCmdBuilder.GetDeleteCommand
        End If

        ' Pending changes are accepted and the table refilled only once saving succeeded. When it
        ' fails, the changes that did not reach the database stay pending for a later Update.
        Try
            Me.lAdapter.Update(lDataSet, "TBL_FK")
            Me.lDataSet.AcceptChanges()
            Me.lDataSet.Dispose()
            Me.lAdapter.Fill(lDataSet, "TBL_FK")
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

            lMyCmdBuilder.Dispose()
            lMyCmdBuilder = Nothing


            ' The connection is closed on success and failure alike, even when it was already open
            ' before the call.
            ModgenBD.clBaseDonne.BaseDonne.Close()
        End Try
    End Function
    ''' <summary>
    ''' Creates a new adapter for pSql, then FillSchema builds the TBL_FK table with its columns and
    ''' key before Fill brings in the rows. A later Load works on the same lDataSet, which is not
    ''' cleared first.
    ''' </summary>
    Public Function Load(ByVal pSql As String)
        Dim lMyCmd As New OleDbCommand(pSql, ModgenBD.clBaseDonne.BaseDonne)
        lAdapter = New OleDbDataAdapter(lMyCmd)
        If ModgenBD.clBaseDonne.BaseDonne.State = ConnectionState.Closed Then ModgenBD.clBaseDonne.BaseDonne.Open()

        Me.lAdapter.FillSchema(lDataSet, SchemaType.Source, "TBL_FK")
        Me.lAdapter.Fill(lDataSet, "TBL_FK")

        ModgenBD.clBaseDonne.BaseDonne.Close()

    End Function
    Public Function Load(Optional ByVal pAll As Boolean = False)
        If pAll = True Then
            Load("Select * From [TBL_FK]")
        Else
            ' Where (False) returns no rows but still yields the schema, so rows can be added to
            ' an empty table and saved.
            Load("Select * From [TBL_FK] Where (False)")
        End If
    End Function
    ''' <summary>
    ''' pChamps "ID, Libelle" with pWhere "ID_PK = 3" gives "Select ID, Libelle From [TBL_FK] Where
    ''' ID_PK = 3", and a blank pWhere drops the Where clause. Fields left out of pChamps make their
    ''' cursor properties throw.
    ''' </summary>
    Public Function Load(ByVal pChamps As String, ByVal pWhere As String)
        Dim lMySql As String
        lMySql = "Select " & pChamps & " From [TBL_FK]"
        If Trim(pWhere) <> "" Then lMySql = lMySql & " Where " & pWhere
        Load(lMySql)
    End Function


    ''' <summary>
    ''' Includes rows marked deleted until Update accepts the changes, which is why Existe and
    ''' Affiche skip them.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return Me.lDataSet.Tables(0).Rows.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal pLigne As Integer) As zCl_TBL_FK_DataSet
        Get

            Me.lLigne = pLigne
            Return Me.lClassLigne

        End Get
    End Property

    ''' <summary>
    ''' A loaded row is only marked Deleted and stays in place, so indexes do not shift. A row added
    ''' by Add and not yet saved is removed at once, moving the rows after it down by one.
    ''' </summary>
    Public Sub Remove(ByVal pIndex As Integer)
        Me.lDataSet.Tables(0).Rows(pIndex).Delete()

    End Sub

    Sub New()
        lClassLigne = New zCl_TBL_FK_DataSet()
        lClassLigne.zParent = Me
        lQuotePrefix = ModgenBD.QuotePrefix
        lQuoteSuffix = ModgenBD.QuoteSuffix
    End Sub

    Sub New(ByVal pQuotePrefix As String, ByVal pQuoteSuffix As String) 'alternative new routine
        Me.New()
        lQuotePrefix = pQuotePrefix
        lQuoteSuffix = pQuoteSuffix
    End Sub
End Class
''' <summary>
''' Every property reads or writes row zParent.lLigne of the parent's table, so it only has meaning
''' after Item(pLigne) has set that index.
''' </summary>
Public Class zCl_TBL_FK_DataSet
    'Gestion des valeurs de chaque ligne

    Default Public Property zProperty(ByVal pChamps As String) As String
        'Cette procedure permet d'obtenir la valeur d'un champs, sans en connaiatre le numero
        Get
            Try
                ' Any failure, including a row index out of range, ends in the field-not-selected
                ' message.
                If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item(pChamps)) Then
                    Return ""
                Else
                    Return CStr(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item(pChamps))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [" & pChamps & "], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
        Set(ByVal Value As String)
            zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item(pChamps) = Value
        End Set
    End Property

    'Objet parent pour acceder a la classe d'accès vers la table
    Private mvarzParent As TBL_FK_DataSet
    Public Property zParent() As TBL_FK_DataSet
        Get
            zParent = mvarzParent
        End Get
        Set(ByVal Value As TBL_FK_DataSet)
            mvarzParent = Value
        End Set
    End Property

    Public Property ID() As Long
        Get
            Try
                If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID")) Then
                    Return 0
                Else
                    Return CLng(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [ID], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
        Set(ByVal Value As Long)
            ' Stores the value as given, so 0 is written as 0, whereas Add turns 0 into DBNull.
            zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID") = Value
        End Set
    End Property
    Public Property ID_PK() As Long
        Get
            Try
                If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID_PK")) Then
                    Return 0
                Else
                    Return CLng(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID_PK"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [ID_PK], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
        Set(ByVal Value As Long)
            zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID_PK") = Value
        End Set
    End Property
    Dim mvarID_PK_Surcharge As TBL_PK_Ligne
    ''' <summary>
    ''' Loads the TBL_PK row whose ID equals this row's ID_PK, querying on every call. The same
    ''' TBL_PK_Ligne object is reused, so an earlier reference shows the latest load.
    ''' </summary>
    Public ReadOnly Property ID_PK(ByVal pRecharge As Byte) As TBL_PK_Ligne
        Get
            If mvarID_PK_Surcharge Is Nothing Then mvarID_PK_Surcharge = New TBL_PK_Ligne
            Call mvarID_PK_Surcharge.zLoad(Me.ID_PK)
            Return mvarID_PK_Surcharge
        End Get
    End Property

    Public Property Libelle() As String
        Get
            Try
                If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Libelle")) Then
                    Return ""
                Else
                    Return CStr(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Libelle"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [Libelle], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
        Set(ByVal Value As String)
            zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Libelle") = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Try
                If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Description")) Then
                    Return ""
                Else
                    Return CStr(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Description"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [Description], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
        Set(ByVal Value As String)
            zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Description") = Value
        End Set
    End Property

End Class
End Namespace
