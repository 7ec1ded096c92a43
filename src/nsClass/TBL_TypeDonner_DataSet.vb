' Wraps an in-memory copy of the TBL_TypeDonner table, read and written through OleDb on the
' shared connection ModgenBD.clBaseDonne.BaseDonne. Load must run first, because it creates the
' adapter and fills lDataSet.Tables(0), and every other member reads that table. Rows are then
' added with Add, marked deleted with Remove, or edited through the row accessor, and Update sends
' the changes back and refills the table. Row access goes through one shared
' zCl_TBL_TypeDonner_DataSet object: Item(pLigne) stores the index in lLigne, and the accessor's
' properties read or write that row.
Option Explicit On 
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports pStructure.nsBDStructure.Tables.ModFunction
Imports pStructure.nsBDStructure.nsFunction
Imports Microsoft.VisualBasic

Namespace nsClass
    Public Class TBL_TypeDonner_DataSet

        ''' <summary>
        ''' The single accessor returned by every Item(pLigne) call. It has no row of its own, so if
        ''' a caller keeps a reference and then calls Item with another index, the kept reference
        ''' reads the new row.
        ''' </summary>
        Private lClassLigne As New zCl_TBL_TypeDonner_DataSet
        ''' <summary>
        ''' The row the accessor works on. It is public because the accessor reads it, and it is
        ''' never range-checked.
        ''' </summary>
        Public lLigne As Integer

        ''' <summary>
        ''' Load fills this under the name "TBL_TypeDonner", and all members use Tables(0). A later
        ''' Load fills into the same table instead of replacing it.
        ''' </summary>
        Public lDataSet As New DataSet
        ''' <summary>
        ''' Assigned only by Load, so Update and Close need Load to have run first.
        ''' </summary>
        Public lAdapter As OleDbDataAdapter
        ''' <summary>
        ''' Delimiters given to OleDbCommandBuilder so the column names in generated commands are
        ''' quoted. The defaults come from ModgenBD unless the second constructor overrides them.
        ''' </summary>
        Private lQuotePrefix, lQuoteSuffix As String


        'retourne ligne donner si trouvée
        'pTrim permet d'ingorer les espace en début ou en fin de la donner dans le champs
        'pNoCase permet d'ingorer la casse (maju ou minu)

        Public Function Existe(ByVal pFind As Object, ByVal pChamps As eTBL_TypeDonner, ByVal pTrim As Boolean, ByVal pNoCase As Boolean) As Integer
            ' Returns the index of the first row whose field matches, or -1 when none does or the
            ' table is empty. Rows marked deleted by Remove are skipped.
            Dim lIndex As Integer, lValue, lValueFind

            For lIndex = 0 To Count() - 1
                If lDataSet.Tables(0).Rows(lIndex).RowState = DataRowState.Deleted Then Continue For
                ' Goes through the field indexer, so null text fields compare as "" and null
                ' numeric fields compare as 0.
                lValue = Me(lIndex, pChamps)
                lValueFind = pFind

                ' CStr turns non-text fields into strings before trimming. For example, a date
                ' becomes its formatted text, and the search value is converted the same way.
                If pTrim Then
                    lValue = CStr(lValue).Trim
                    lValueFind = CStr(lValueFind).Trim
                End If
                If pNoCase Then
                    lValue = CStr(lValue).ToLower
                    lValueFind = CStr(lValueFind).ToLower
                End If


                ' Both operands are Object, so the comparison is late-bound and case-sensitive
                ' unless pNoCase lowered both. For example, with pTrim and pNoCase both True, "
                ' Dupont" and "dupont" both become "dupont" and match; with only pTrim, they
                ' differ.
                If lValue = lValueFind Then Return lIndex
            Next
            Return -1

        End Function

        ''' <summary>
        ''' Exact comparison, with no trimming and no case folding.
        ''' </summary>
        Public Function Existe(ByVal pFind As Object, ByVal pChamps As eTBL_TypeDonner) As Integer
            Return Existe(pFind, pChamps, False, False)
        End Function

        ''' <summary>
        ''' Maps a field enum to the matching accessor property, which moves lLigne to pLigne. Aucun
        ''' returns "", and an enum value not listed here returns Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal pLigne As Integer, ByVal pEnum As eTBL_TypeDonner) As Object
            Get
                Dim lRet As Object

                Select Case pEnum
                    Case eTBL_TypeDonner.Aucun
                        lRet = ""
                    Case eTBL_TypeDonner.ID
                        lRet = Me(pLigne).ID
                    Case eTBL_TypeDonner.Nom
                        lRet = Me(pLigne).Nom
                    Case eTBL_TypeDonner.Prenom
                        lRet = Me(pLigne).Prenom
                    Case eTBL_TypeDonner.Ages
                        lRet = Me(pLigne).Ages
                    Case eTBL_TypeDonner.DateNaissance
                        lRet = Me(pLigne).DateNaissance
                    Case eTBL_TypeDonner.ChampsLongeur50
                        lRet = Me(pLigne).ChampsLongeur50
                    Case eTBL_TypeDonner.ChampsReelDouble
                        lRet = Me(pLigne).ChampsReelDouble
                    Case eTBL_TypeDonner.ChampsMemo
                        lRet = Me(pLigne).ChampsMemo
                    Case eTBL_TypeDonner.ChampsOctet
                        lRet = Me(pLigne).ChampsOctet
                End Select

                Return lRet
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds pListView from scratch, with one column per chosen field and one item per row.
        ''' Aucun choices are dropped and the gaps close up: for example, Nom, Aucun, Prenom gives
        ''' two columns, Nom then Prenom, each 100 pixels wide.
        ''' </summary>
        Public Function Affiche(ByRef pListView As ListView, ByVal pChoix1 As eTBL_TypeDonner, Optional ByVal pChoix2 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix3 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix4 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix5 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix6 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix7 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix8 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix9 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun, Optional ByVal pChoix10 As eTBL_TypeDonner = eTBL_TypeDonner.Aucun)
            Dim lIndex, lIndexCol As Integer


            Dim lColumns As New Collection
            If Not pChoix1 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix1)
            If Not pChoix2 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix2)
            If Not pChoix3 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix3)
            If Not pChoix4 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix4)
            If Not pChoix5 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix5)
            If Not pChoix6 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix6)
            If Not pChoix7 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix7)
            If Not pChoix8 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix8)
            If Not pChoix9 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix9)
            If Not pChoix10 = eTBL_TypeDonner.Aucun Then lColumns.Add(pChoix10)

            pListView.Columns.Clear()
            pListView.Items.Clear()

            If lColumns.Count > 0 Then
                ' Collection is 1-based, so the chosen fields are read from index 1 up to Count.
                For lIndex = 1 To lColumns.Count
                    pListView.Columns.Add(Tables.ModFunction.TBL_TypeDonner.EnumToString(lColumns.Item(lIndex)), 100, HorizontalAlignment.Left)
                Next
            End If

            For lIndex = 0 To Count() - 1
                ' A row marked deleted by Remove is not shown, so the row's item is the last one
                ' added. With no columns chosen, no items are added.
                If lDataSet.Tables(0).Rows(lIndex).RowState = DataRowState.Deleted Then Continue For
                ' The first chosen field becomes the item text, and each further field becomes a
                ' sub-item in the same order as the column headers.
                If lColumns.Count() > 0 Then pListView.Items.Add(Me(lIndex, lColumns.Item(1)))
                If lColumns.Count() > 1 Then
                    For lIndexCol = 2 To lColumns.Count
                        pListView.Items(pListView.Items.Count - 1).SubItems.Add(Me(lIndex, lColumns.Item(lIndexCol)))
                    Next
                End If
            Next
        End Function

        Public Function Substitut()

            For lIndex As Integer = 0 To Count() - 1
                Select Case lDataSet.Tables(0).Rows(0).RowState
                    Case DataRowState.Added
                    Case DataRowState.Deleted
                    Case DataRowState.Detached
                    Case DataRowState.Modified
                    Case DataRowState.Unchanged
                End Select

            Next

        End Function
        Public Function Close()
            ' Needs Load to have run, since lAdapter is only assigned there.
            lDataSet.Dispose()
            lAdapter.Dispose()
        End Function

        ''' <summary>
        ''' Builds a new row from the arguments. Any argument equal to its type's default is stored
        ''' as DBNull: "" or Nothing for strings, 0 for Ages, ChampsReelDouble and ChampsOctet, and
        ''' the default Date. So a real zero passed here is saved as null.
        ''' </summary>
        Public Function Add(ByVal ID As String, ByVal Nom As String, ByVal Prenom As String, ByVal Ages As Long, ByVal DateNaissance As Date, ByVal ChampsLongeur50 As String, ByVal ChampsReelDouble As Double, ByVal ChampsMemo As String, ByVal ChampsOctet As Byte)
            Dim lrow As DataRow

            lrow = lDataSet.Tables(0).NewRow

            If ID = Nothing Then lrow.Item("ID") = DBNull.Value Else lrow.Item("ID") = ID
            If Nom = Nothing Then lrow.Item("Nom") = DBNull.Value Else lrow.Item("Nom") = Nom
            If Prenom = Nothing Then lrow.Item("Prenom") = DBNull.Value Else lrow.Item("Prenom") = Prenom
            If Ages = Nothing Then lrow.Item("Ages") = DBNull.Value Else lrow.Item("Ages") = Ages
            If DateNaissance = Nothing Then lrow.Item("DateNaissance") = DBNull.Value Else lrow.Item("DateNaissance") = DateNaissance
            If ChampsLongeur50 = Nothing Then lrow.Item("ChampsLongeur50") = DBNull.Value Else lrow.Item("ChampsLongeur50") = ChampsLongeur50
            If ChampsReelDouble = Nothing Then lrow.Item("ChampsReelDouble") = DBNull.Value Else lrow.Item("ChampsReelDouble") = ChampsReelDouble
            If ChampsMemo = Nothing Then lrow.Item("ChampsMemo") = DBNull.Value Else lrow.Item("ChampsMemo") = ChampsMemo
            If ChampsOctet = Nothing Then lrow.Item("ChampsOctet") = DBNull.Value Else lrow.Item("ChampsOctet") = ChampsOctet
            Try
                ' Rows.Add checks the constraints FillSchema put on the table, such as a duplicate
                ' key or a null in a required column. On failure it shows a message box, does not
                ' add the row, and the caller gets no error back.
                lDataSet.Tables(0).Rows.Add(lrow)
            Catch ee As System.Exception
                MsgBox("Message :" + vbCrLf + ee.Message + vbCrLf + vbCrLf + vbCrLf + vbCrLf + "Source :" + vbCrLf + ee.Source)
            End Try
            lrow = Nothing
        End Function


        ''' <summary>
        ''' Cette methode execute la command OleDbDataAdapter.Update(lDataSet, "TBL_TypeDonner")
        ''' </summary>
        ''' <param name="pUpdateCmd">Si True ajoute la propriete UpdateCommand à lAdapter si elle n'y est acorder.</param>
        ''' <param name="pInsertCmd">Si True ajoute la propriete InsertCommand à lAdapter si elle n'y est acorder.</param>
        ''' <param name="pDeleteCmd">Si True ajoute la propriete DeleteCommand à lAdapter si elle n'y est aà corder.</param>
        Public Function Update(Optional ByVal pUpdateCmd As Boolean = True, _
        Optional ByVal pInsertCmd As Boolean = True, Optional ByVal pDeleteCmd As Boolean = True, _
        Optional ByVal pUpdateCmdOptimise As Boolean = False)

            ' The connection is opened only when not already open, and the Finally block closes it
            ' whatever happens.
            If ModgenBD.clBaseDonne.BaseDonne.State <> ConnectionState.Open Then ModgenBD.clBaseDonne.BaseDonne.Open()

            ' The builder derives its commands from the adapter's select, so the columns that
            ' select returns, including any key it needs for update and delete, decide which
            ' commands can be built.
            Dim lBld As New OleDbCommandBuilder(lAdapter)
            lBld.QuotePrefix = lQuotePrefix
            lBld.QuoteSuffix = lQuoteSuffix

            If pUpdateCmd Then
                lAdapter.UpdateCommand = lBld.GetUpdateCommand
                If pUpdateCmdOptimise Then
                    ' Only CommandText is replaced, with text generated from lDataSet and
                    ' ModgenBD.TypeBase, so the builder's parameters stay attached to the command.
                    lAdapter.UpdateCommand.CommandText = GENCODE_CommandSQL_UpdateCommande(Me.lDataSet, ModgenBD.TypeBase)
                End If
            End If

            ' When a flag is False, the adapter keeps whatever command it already had. If a
            ' pending change of that kind has no command, Update raises an error, and the Catch
            ' block shows it in a message box.
            If pInsertCmd Then lAdapter.InsertCommand = lBld.GetInsertCommand
            If pDeleteCmd Then lAdapter.DeleteCommand = lBld.GetDeleteCommand

            Try
                ' Sends every Added, Modified and Deleted row of the table to the database.
                lAdapter.Update(lDataSet, "TBL_TypeDonner")
                ' This runs only when Update succeeded; when it fails, pending changes are kept
                ' for a retry.
                lDataSet.AcceptChanges()

                lDataSet.Dispose()
                ' Reruns the adapter's select into the same table name, so values the database
                ' assigned become visible. Whether rows merge or are added again depends on the
                ' primary key FillSchema set.
                lAdapter.Fill(lDataSet, "TBL_TypeDonner")

            Catch Exc As Exception
                ' Errors are shown, not rethrown, so a caller cannot tell whether the save
                ' happened.
                MsgBox(Exc.Message)
            Finally
                lBld.Dispose()
                lBld = Nothing
                ModgenBD.clBaseDonne.BaseDonne.Close()
            End Try

        End Function

        ''' <summary>
        ''' Creates the adapter on the shared connection. FillSchema with SchemaType.Source copies
        ''' the columns together with their key, null and length rules, which Add and the setters
        ''' then enforce. Fill then brings in the rows, and the connection is closed afterwards.
        ''' </summary>
        Public Function Load(ByVal pSql As String)
            Dim lcmd As New OleDbCommand(pSql, ModgenBD.clBaseDonne.BaseDonne)

            lAdapter = New OleDbDataAdapter(lcmd)
            ' The connection is opened only when it is exactly Closed; any other state is used as
            ' it is.
            If ModgenBD.clBaseDonne.BaseDonne.State = ConnectionState.Closed Then ModgenBD.clBaseDonne.BaseDonne.Open()

            lAdapter.FillSchema(lDataSet, SchemaType.Source, "TBL_TypeDonner")
            lAdapter.Fill(lDataSet, "TBL_TypeDonner")

            ModgenBD.clBaseDonne.BaseDonne.Close()

        End Function

        Public Function Load(Optional ByVal pAll As Boolean = False)
            If pAll Then
                Load("Select * From [TBL_TypeDonner]")
            Else
                ' "Where (False)" returns no rows, but FillSchema still builds the columns. This
                ' lets a caller Add rows to an empty table and then Update.
                Load("Select * From [TBL_TypeDonner] Where (False)")
            End If
        End Function

        Public Function Load(ByVal pChamps As String, ByVal pWhere As String)
            ' Both pChamps and pWhere go into the SQL text as they are. For example, Load("Nom,
            ' Prenom", "Ages > 30") gives "Select Nom, Prenom From [TBL_TypeDonner] Where Ages >
            ' 30". Any field left out of pChamps makes its accessor getter throw.
            Dim lStr As String = "Select " & pChamps & " From [TBL_TypeDonner]"

            ' A blank or space-only pWhere drops the Where clause, so all rows are loaded.
            If Trim(pWhere) <> "" Then lStr = lStr & " Where " & pWhere
            Load(lStr)
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                ' Rows that Remove marked deleted are still counted until AcceptChanges runs,
                ' which is why Existe and Affiche check RowState.
                Return lDataSet.Tables(0).Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal pLigne As Integer) As zCl_TBL_TypeDonner_DataSet
            Get
                ' Only stores the index. A bad index fails later, when a field is read, and that
                ' getter's Catch turns the error into the "not selected" message.
                lLigne = pLigne
                Return lClassLigne
            End Get
        End Property

        Public Sub Remove(ByVal pIndex As Integer)
            ' A row loaded from the database stays in Rows, marked Deleted, until Update. A row
            ' added since the last AcceptChanges is removed at once, which moves every later index
            ' down by one.
            lDataSet.Tables(0).Rows(pIndex).Delete()
        End Sub

        Public Sub New()
            ' Links the shared accessor back to this object so its properties can reach lDataSet
            ' and lLigne.
            lClassLigne.zParent = Me
            lQuotePrefix = ModgenBD.QuotePrefix
            lQuoteSuffix = ModgenBD.QuoteSuffix
        End Sub

        Public Sub New(ByVal pQuotePrefix As String, ByVal pQuoteSuffix As String)
            ' Runs the default constructor first so the accessor link is set, then replaces the
            ' default quote strings.
            Me.New()
            lQuotePrefix = pQuotePrefix
            lQuoteSuffix = pQuoteSuffix
        End Sub
    End Class

    ''' <summary>
    ''' Reads and writes fields of row zParent.lLigne in zParent's first table. Getters turn DBNull
    ''' into "" for text and into the type's default for numbers and dates. Any getter error is
    ''' replaced by a message saying the field may not be in the SQL select.
    ''' </summary>
    Public Class zCl_TBL_TypeDonner_DataSet

        ''' <summary>
        ''' Reads or writes any column by name. The value is converted to String, so a 42 in Ages
        ''' comes back as "42", and writing "" stores an empty string, not DBNull.
        ''' </summary>
        Default Public Property zProperty(ByVal pChamps As String) As String
            Get
                Try
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item(pChamps)) Then Return ""

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item(pChamps)
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [" & pChamps & "], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As String)
                ' Setters have no Try block, so writing to a row marked deleted or to a missing
                ' column raises the DataTable's own exception.
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item(pChamps) = Value
            End Set
        End Property

        Private mvarzParent As TBL_TypeDonner_DataSet
        ''' <summary>
        ''' Must be set before any field is used. The parent's constructor does this.
        ''' </summary>
        Public Property zParent() As TBL_TypeDonner_DataSet
            Get
                Return mvarzParent
            End Get
            Set(ByVal vData As TBL_TypeDonner_DataSet)
                mvarzParent = vData
            End Set
        End Property

        Public Property ID() As String
            Get
                Try
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ID")) Then Return ""

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ID")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [ID], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As String)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ID") = Value
            End Set
        End Property

        Public Property Nom() As String
            Get
                Try
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Nom")) Then Return ""

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Nom")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [Nom], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As String)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Nom") = Value
            End Set
        End Property

        Public Property Prenom() As String
            Get
                Try
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Prenom")) Then Return ""

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Prenom")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [Prenom], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As String)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Prenom") = Value
            End Set
        End Property

        Public Property Ages() As Long
            Get
                Try
                    ' Nothing in a Long function gives 0, so a null Ages and a stored 0 read the
                    ' same. Together with Add, 0 is saved and read back as null.
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Ages")) Then Return Nothing

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Ages")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [Ages], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As Long)
                ' The DataColumn converts the Long to the column's type, and the change marks the
                ' row Modified, unless it is still Added.
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("Ages") = Value
            End Set
        End Property

        Public Property DateNaissance() As Date
            Get
                Try
                    ' A null date reads back as the default Date value, the same value that Add
                    ' stores as null.
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("DateNaissance")) Then Return Nothing

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("DateNaissance")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [DateNaissance], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As Date)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("DateNaissance") = Value
            End Set
        End Property

        Public Property ChampsLongeur50() As String
            Get
                Try
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsLongeur50")) Then Return ""

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsLongeur50")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [ChampsLongeur50], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As String)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsLongeur50") = Value
            End Set
        End Property

        Public Property ChampsReelDouble() As Double
            Get
                Try
                    ' A null reads back as 0.0, the same value that Add turns into null.
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsReelDouble")) Then Return Nothing

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsReelDouble")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [ChampsReelDouble], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As Double)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsReelDouble") = Value
            End Set
        End Property

        Public Property ChampsMemo() As String
            Get
                Try
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsMemo")) Then Return ""

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsMemo")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [ChampsMemo], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As String)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsMemo") = Value
            End Set
        End Property

        Public Property ChampsOctet() As Byte
            Get
                Try
                    ' A null reads back as 0, the same value that Add turns into null.
                    If IsDBNull(Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsOctet")) Then Return Nothing

                    Return Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsOctet")
                Catch ex As System.Exception
                    Throw New System.Exception("Impossible d'obtenir la valeur du " & _
                    "champs [ChampsOctet], Il n'a peut être pas été " & _
                    "séléctionné dans la requette SQL.")
                End Try
            End Get
            Set(ByVal Value As Byte)
                Me.zParent.lDataSet.Tables(0).Rows(Me.zParent.lLigne).Item("ChampsOctet") = Value
            End Set
        End Property


    End Class
End Namespace
