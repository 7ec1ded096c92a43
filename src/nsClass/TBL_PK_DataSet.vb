Imports System
Imports Microsoft.VisualBasic

Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports System.Windows.Forms


Namespace nsClass

 
    ''' <summary>
    ''' Keeps the rows of table TBL_PK in lDataSet. Load fills it through an OleDbDataAdapter on the
    ''' shared connection. Rows are read and edited through the single cursor that Item returns, Add
    ''' and Remove stage changes, and Update writes them back and reloads. Every member uses
    ''' lDataSet.Tables(0), which does not exist until Load fills it, so Load must run first.
    ''' </summary>
    Public Class TBL_PK_DataSet
    'Nom de la classe: TBL_PK_DataSet
    'Utilisation d'un DataSet pour le stockage et l'alimentation
    '********************************************************************************************************************************

        Private lClassLigne As zCl_TBL_PK_DataSet
        ''' <summary>
        ''' Row that the cursor reads and writes; it is set on every call of Item(pLigne).
        ''' </summary>
        Public lLigne As Integer
        Public lDataSet As New DataSet
        ''' <summary>
        ''' Created anew by each Load with that call's SQL, then reused by Update to write and
        ''' refill.
        ''' </summary>
        Public lAdapter As OleDbDataAdapter

        ''' <summary>
        ''' Quote characters handed to the command builder in Update; they come from ModgenBD unless
        ''' the second constructor supplies them.
        ''' </summary>
        Dim lQuotePrefix As String
        Dim lQuoteSuffix As String

        ''' <summary>
        ''' Returns the index of the first row not marked Deleted whose field pChamps equals pFind,
        ''' or -1. Values are read through Item(row, field), so a null Libelle compares as "" and a
        ''' null ID as 0. Example: pFind " abc " with pTrim and pNoCase True matches a Libelle
        ''' "ABC", since both sides become "abc".
        ''' </summary>
        Public Overloads Function Existe(ByVal pFind As Object, ByVal pChamps As eTBL_PK, ByVal pTrim As Boolean, ByVal pNoCase As Boolean) As Integer
            Dim mIndexRecherche As Integer
            Dim mFind As Object
            Dim mIn As Object

            For mIndexRecherche = 0 To Count - 1
                ' Count still includes rows deleted by Remove until the changes are accepted, and
                ' reading a field of such a row raises an error.
                If lDataSet.Tables(0).Rows(mIndexRecherche).RowState = DataRowState.Deleted Then Continue For
                ' This moves the shared cursor, which stays on the last row examined.
                mIn = Me(mIndexRecherche, pChamps)
                mFind = pFind

                If pTrim Then
                    ' Both sides are converted to String here, so an ID is then compared as text.
                    mIn = CStr(mIn).Trim
                    mFind = CStr(mFind).Trim
                End If

                If pNoCase Then
                    mIn = CStr(mIn).ToLower()
                    mFind = CStr(mFind).ToLower()
                End If

                If mIn = mFind Then
                    Return mIndexRecherche
                End If
            Next

            Return -1
        End Function

        Public Overloads Function Existe(ByVal pFind As Object, ByVal pChamps As eTBL_PK) As Integer
            Return Existe(pFind, pChamps, False, False)
        End Function

        ''' <summary>
        ''' Aucun gives an empty string. Every other field goes through Item(pLigne) and so moves
        ''' the shared cursor to pLigne.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal pLigne As Integer, ByVal pEnum As eTBL_PK)
            Get
                Select Case pEnum
                    Case eTBL_PK.Aucun
                        Return ""
                    Case eTBL_PK.ID
                        Return Me(pLigne).ID
                    Case eTBL_PK.Libelle
                        Return Me(pLigne).Libelle
                    Case eTBL_PK.Description
                        Return Me(pLigne).Description
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds pListView with one column per chosen field, in argument order. It adds one item
        ''' per row not marked Deleted: the item text is the first field and the sub-items are the
        ''' others. Aucun choices are dropped, so (ID, Aucun, Libelle) gives two columns, ID then
        ''' Libelle.
        ''' </summary>
        Public Function Affiche(ByRef pListView As ListView, ByVal pChoix1 As eTBL_PK, Optional ByVal pChoix2 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix3 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix4 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix5 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix6 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix7 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix8 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix9 As eTBL_PK = eTBL_PK.Aucun, _
                                                          Optional ByVal pChoix10 As eTBL_PK = eTBL_PK.Aucun)

            Dim mIndex As Integer
            Dim mIndexCol As Long

            ' The Collection is 1-based, so the loops below start at 1 for headers and at 2 for
            ' sub-items.
            Dim mCol As New Collection

            If pChoix1 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix1)
            End If
            If pChoix2 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix2)
            End If
            If pChoix3 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix3)
            End If
            If pChoix4 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix4)
            End If
            If pChoix5 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix5)
            End If
            If pChoix6 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix6)
            End If
            If pChoix7 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix7)
            End If
            If pChoix8 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix8)
            End If
            If pChoix9 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix9)
            End If
            If pChoix10 <> eTBL_PK.Aucun Then
                mCol.Add(pChoix10)
            End If

            ' Both are cleared even when no field is chosen, so such a call leaves the list empty.
            pListView.Columns.Clear()
            pListView.Items.Clear()

            If mCol.Count > 0 Then
                'Affiche les Col
                For mIndex = 1 To mCol.Count
                    pListView.Columns.Add(nsBDStructure.Tables.ModFunction.TBL_PK.EnumToString(CType(mCol.Item(mIndex), eTBL_PK)), 100, HorizontalAlignment.Left)
                Next mIndex
            End If

            For mIndex = 0 To Count - 1
                If lDataSet.Tables(0).Rows(mIndex).RowState = DataRowState.Deleted Then Continue For
                ' With no chosen field no item is created, and the sub-item step needs at least
                ' two fields.
                If mCol.Count > 0 Then
                    'Cree une Ligne
                    pListView.Items.Add(Item(mIndex, CType(mCol.Item(1), eTBL_PK)))
                End If
                'Ajoute des col
                If mCol.Count > 1 Then
                    For mIndexCol = 2 To mCol.Count
                        ' The item just added is the last one, so its sub-items go on Items(Count
                        ' - 1).
                        pListView.Items.Item(pListView.Items.Count - 1).SubItems.Add(Item(mIndex, CType(mCol.Item(mIndexCol), eTBL_PK)))
                    Next
                End If
            Next mIndex
        End Function

        Public Function Substitut()
            Dim mIndex As Integer

            For mIndex = 0 To Count - 1
                Select Case lDataSet.Tables(0).Rows(0).RowState
                    Case DataRowState.Added
                    Case DataRowState.Deleted
                    Case DataRowState.Detached
                    Case DataRowState.Modified
                    Case DataRowState.Unchanged
                End Select
            Next
        End Function

        ''' <summary>
        ''' lAdapter is only assigned by Load, which must have run first.
        ''' </summary>
        Public Function Close()
            lDataSet.Dispose()
            lAdapter.Dispose()
        End Function

        ''' <summary>
        ''' Appends a row staged as Added until Update saves it. An ID of 0 is stored as DBNull.
        ''' Because VB compares Nothing as equal to "" for strings, an empty Libelle or Description
        ''' is stored as DBNull too.
        ''' </summary>
        Public Function Add(ByVal ID As Long, ByVal Libelle As String, ByVal Description As String)

            Dim lDataRow As DataRow

            lDataRow = lDataSet.Tables(0).NewRow()

            If ID = 0 Then
                lDataRow.Item("ID") = DBNull.Value
            Else
                lDataRow.Item("ID") = ID
            End If

            If Libelle = Nothing Then
                lDataRow.Item("Libelle") = DBNull.Value
            Else
                lDataRow.Item("Libelle") = Libelle
            End If

            If Description = Nothing Then
                lDataRow.Item("Description") = DBNull.Value
            Else
                lDataRow.Item("Description") = Description
            End If

            Try
                ' A row the table rejects, such as one breaking a key or null constraint read with
                ' the schema, is shown in a message box and not added; the caller gets no error.
                lDataSet.Tables(0).Rows.Add(lDataRow)
            Catch exp As Exception
                MsgBox("Message :" & vbCrLf & exp.Message & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "Source :" & vbCrLf & exp.Source)
            End Try
            lDataRow = Nothing
        End Function

        ''' <summary>
        ''' Writes every staged insert, change and delete through lAdapter, then reloads the table.
        ''' The flags choose which commands the builder derives from Load's select.
        ''' pUpdateCmdOptimise swaps the UPDATE text for one that GENCODE_CommandSQL_UpdateCommande
        ''' builds from the DataSet.
        ''' </summary>
        Public Function Update(Optional ByVal pUpdateCmd As Boolean = True, Optional ByVal pInsertCmd As Boolean = True, Optional ByVal pDeleteCmd As Boolean = True, Optional ByVal pUpdateCmdOptimise As Boolean = False)

            Dim mCmdBuilder As OleDbCommandBuilder

            ' Opened here if needed and closed in Finally, whatever its state was before the call.
            If ModgenBD.clBaseDonne.BaseDonne.State <> ConnectionState.Open Then
                ModgenBD.clBaseDonne.BaseDonne.Open()
            End If

            mCmdBuilder = New OleDbCommandBuilder(lAdapter)

            mCmdBuilder.QuotePrefix = lQuotePrefix
            mCmdBuilder.QuoteSuffix = lQuoteSuffix

            If pUpdateCmd Then
                ' The builder needs key column information from the select for UPDATE and DELETE.
                ' Without it, this call throws before the Try, so the error reaches the caller,
                ' not a message box.
                lAdapter.UpdateCommand = mCmdBuilder.GetUpdateCommand
                If pUpdateCmdOptimise Then
                    lAdapter.UpdateCommand.CommandText = nsBDStructure.nsFunction.ModFonction.GENCODE_CommandSQL_UpdateCommande(lDataSet, ModgenBD.TypeBase)
                End If
            End If
            If pInsertCmd Then lAdapter.InsertCommand = mCmdBuilder.GetInsertCommand
            If pDeleteCmd Then lAdapter.DeleteCommand = mCmdBuilder.GetDeleteCommand

            Try
                lAdapter.Update(lDataSet, "TBL_PK")
                ' Written rows become Unchanged and Deleted ones leave the table, so Count no
                ' longer includes them.
                lDataSet.AcceptChanges()
                lDataSet.Dispose()
                ' Re-runs Load's select. Where FillSchema set a primary key, existing rows are
                ' refreshed by key instead of being appended again.
                lAdapter.Fill(lDataSet, "TBL_PK")
            Catch exp As Exception
                ' Failures are only shown; rows not yet written keep their pending state.
                MsgBox(exp.Message)
            Finally
                mCmdBuilder.Dispose() : mCmdBuilder = Nothing
                ModgenBD.clBaseDonne.BaseDonne.Close()
            End Try

        End Function

        ''' <summary>
        ''' FillSchema first reads the columns, types and, where the provider gives them, keys into
        ''' the table TBL_PK; Fill then adds the rows. A later call replaces lAdapter but fills the
        ''' same table.
        ''' </summary>
        Public Overloads Function Load(ByVal pSql As String)
            Dim mCmd As OleDbCommand

            mCmd = New OleDbCommand(pSql, ModgenBD.clBaseDonne.BaseDonne)

            lAdapter = New OleDbDataAdapter(mCmd)

            ' Opened only when Closed, but closed after the fill whatever its earlier state.
            If ModgenBD.clBaseDonne.BaseDonne.State = ConnectionState.Closed Then
                ModgenBD.clBaseDonne.BaseDonne.Open()
            End If
            lAdapter.FillSchema(lDataSet, SchemaType.Source, "TBL_PK")
            lAdapter.Fill(lDataSet, "TBL_PK")
            ModgenBD.clBaseDonne.BaseDonne.Close()
        End Function

        ''' <summary>
        ''' With pAll False the condition is always false, so only the schema is read, and rows can
        ''' be added and saved without loading any.
        ''' </summary>
        Overloads Function Load(Optional ByVal pAll As Boolean = False)
            If pAll Then
                Load("Select * From [TBL_PK]")
            Else
                Load("Select * From [TBL_PK] Where (False)")
            End If
        End Function

        ''' <summary>
        ''' Adds the Where clause unless pWhere is blank. Example: ("ID, Libelle", "ID &gt; 5")
        ''' gives Select ID, Libelle From [TBL_PK] Where ID &gt; 5. Fields left out are absent from
        ''' the table, and their properties then raise the not-selected error.
        ''' </summary>
        Overloads Function Load(ByVal pChamps As String, ByVal pWhere As String)
            Dim SQL As String

            SQL = "Select " & pChamps & " From [TBL_PK]"

            If Trim(pWhere) <> "" Then
                SQL = SQL & " Where " & pWhere
            End If

            Load(SQL)
        End Function

        ''' <summary>
        ''' Points the one cursor at pLigne and returns it. Every call returns the same object, so
        ''' after a = Me(1) and b = Me(2), a reads row 2 too.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal pLigne As Integer) As zCl_TBL_PK_DataSet
            Get
                lLigne = pLigne
                Item = lClassLigne
            End Get
        End Property

        ''' <summary>
        ''' Includes rows marked Deleted but not yet saved, which is why the loops skip them.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Count = lDataSet.Tables(0).Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' A row loaded from the database is only marked Deleted, so indices stay the same until
        ''' Update. A row added since then is removed at once, which shifts later indices down by
        ''' one.
        ''' </summary>
        Public Sub Remove(ByVal pIndex As Integer)
            lDataSet.Tables(0).Rows(pIndex).Delete()
            Return
        End Sub

        'Constructeur
        Sub New()
            MyBase.New()
            ' The cursor holds a reference back to this object to reach lDataSet and lLigne.
            lClassLigne = New zCl_TBL_PK_DataSet
            lClassLigne.zParent = Me
            lQuotePrefix = ModgenBD.QuotePrefix
            lQuoteSuffix = ModgenBD.QuoteSuffix
        End Sub

        Sub New(ByVal pQuotePrefix As String, ByVal pQuoteSuffix As String)
            Me.New()
            lQuotePrefix = pQuotePrefix
            lQuoteSuffix = pQuoteSuffix
        End Sub

    End Class

    ''' <summary>
    ''' Cursor over its parent's table: each property reads or writes the row at zParent.lLigne.
    ''' zParent must be set, as the parent's constructor does, and Item(pLigne) must have chosen the
    ''' row.
    ''' </summary>
    Public Class zCl_TBL_PK_DataSet


        Private mvarzParent As TBL_PK_DataSet '--- copie locale

        ''' <summary>
        ''' Reads any column by name, with DBNull read as "". The setter stores Data as it is, so ""
        ''' stays an empty string rather than becoming DBNull as it does in Add.
        ''' </summary>
        Default Public Property zProperty(ByVal pChamps As String) As String
            Get
                Try
                    If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item(pChamps)) Then
                        zProperty = ""
                    Else
                        zProperty = zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item(pChamps)
                    End If
                Catch exp As Exception
                    ' Any failure, such as an unknown column, a row out of range or a deleted row,
                    ' becomes this message, and the original exception is dropped.
                    Throw (New Exception("Impossible d'obtenir la valeur du champs [" & pChamps & "], Il n'a peut être pas été séléctionné dans la requette SQL."))
                End Try
            End Get
            Set(ByVal Data As String)
                zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item(pChamps) = Data
            End Set
        End Property

        Public Property zParent() As TBL_PK_DataSet
            Get
                zParent = mvarzParent
            End Get
            Set(ByVal Value As TBL_PK_DataSet)
                mvarzParent = Value
            End Set
        End Property

        ''' <summary>
        ''' DBNull reads as 0. Setting 0 stores the number 0, whereas Add stores an ID of 0 as
        ''' DBNull.
        ''' </summary>
        Public Property ID() As Long
            Get
                Try
                    If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID")) Then
                        ID = 0
                    Else
                        ID = zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID")
                    End If
                Catch exp As Exception
                    Throw (New Exception("Impossible d'obtenir la valeur du champs [ID], Il n'a peut être pas été séléctionné dans la requette SQL."))
                End Try
            End Get
            Set(ByVal Value As Long)
                zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("ID") = Value
            End Set
        End Property

        Public Property Libelle() As String
            Get
                Try
                    If IsDBNull(zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Libelle")) Then
                        Libelle = ""
                    Else
                        Libelle = zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Libelle")
                    End If
                Catch exp As Exception
                    Throw (New Exception("Impossible d'obtenir la valeur du champs [Libelle], Il n'a peut être pas été séléctionné dans la requette SQL."))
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
                        Description = ""
                    Else
                        Description = zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Description")
                    End If
                Catch exp As Exception
                    Throw (New Exception("Impossible d'obtenir la valeur du champs [Description], Il n'a peut être pas été séléctionné dans la requette SQL."))
                End Try
            End Get
            Set(ByVal Value As String)
                zParent.lDataSet.Tables(0).Rows(zParent.lLigne).Item("Description") = Value
            End Set
        End Property


    End Class


    ''' <summary>
    ''' Forward-only reading: zLoad keeps in zEnr the reader that
    ''' ModgenBD.clBaseDonne.Enregistrement returns. The caller advances it with zEnr.Read, and the
    ''' properties read the current record, turning DBNull into 0 or "".
    ''' </summary>
    Public Class TBL_PK_DataReader
        Public zEnr As OleDbDataReader

        Function zClose()
            ' Does nothing when no reader exists or it is already closed, so zLoad can call it
            ' every time.
            If (Not zEnr Is Nothing) AndAlso (Not zEnr.IsClosed) Then
                zEnr.Close()
            End If
        End Function

        Function zLoad(ByVal pSql As String)
            zClose()
            zEnr = ModgenBD.clBaseDonne.Enregistrement(pSql)
        End Function

        Public ReadOnly Property ID() As Long
            Get
                Try
                    ' Until zEnr.Read has returned True there is no current record, and that error
                    ' too is reported as an unselected field.
                    If IsDBNull(zEnr.Item("ID")) Then
                        ID = 0
                    Else
                        ID = zEnr.Item("ID")
                    End If
                Catch exp As Exception
                    Throw (New Exception("Impossible d'obtenir la valeur du champs [ID], Il n'a peut être pas été séléctionné dans la requette SQL."))
                End Try
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                Try
                    If IsDBNull(zEnr.Item("Libelle")) Then
                        Libelle = ""
                    Else
                        Libelle = zEnr.Item("Libelle")
                    End If
                Catch exp As Exception
                    Throw (New Exception("Impossible d'obtenir la valeur du champs [Libelle], Il n'a peut être pas été séléctionné dans la requette SQL."))
                End Try
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Try
                    If IsDBNull(zEnr.Item("Description")) Then
                        Description = ""
                    Else
                        Description = zEnr.Item("Description")
                    End If
                Catch exp As Exception
                    Throw (New Exception("Impossible d'obtenir la valeur du champs [Description], Il n'a peut être pas été séléctionné dans la requette SQL."))
                End Try
            End Get
        End Property

    End Class

End Namespace
