' Wraps OleDb database access for the application. Struct_BD_DataTable and Struct_BD_DataSet load
' a query's rows into an in-memory table or set. They let an OleDbCommandBuilder generate the
' write commands, so a later Update sends edits back. ClassBaseDonne owns one OleDbConnection that
' its methods share and open on demand when it is Closed. It runs statements, reads single values
' and maxima, and fills ComboBox, ListBox and ListView controls from the readers its
' Enregistrement returns. Its Connect methods build a provider-specific connection string, open it
' and record it so ConnectRetry can reopen the same database.
Imports System.Data.OleDb
Imports System.Windows.Forms

Namespace nsFunction

#Region " Structure "

''' <summary>
''' Keeps the connection, adapter and table alive between Enregistrement and Update, because Update
''' needs the same adapter that filled the table.
''' </summary>
Public Structure Struct_BD_DataTable
Dim lBaseDonne As OleDbConnection
Dim lAdapter As OleDbDataAdapter
Dim lDataTable As DataTable

    ''' <summary>
    ''' Uses ModgenBD.clBaseDonne.BaseDonne as the connection; the flags mean the same as in the
    ''' full overload.
    ''' </summary>
    Public Function Enregistrement(ByVal pSQL As String, Optional ByVal pNoUpdate As Boolean = False, Optional ByVal pNoDelete As Boolean = False, Optional ByVal pNoInsert As Boolean = False)
        Enregistrement(ModgenBD.clBaseDonne.BaseDonne, pSQL, pNoUpdate, pNoDelete, pNoInsert)
    End Function

    Public Function Enregistrement(ByVal pConnection As OleDbConnection, ByVal pSQL As String, Optional ByVal pNoUpdate As Boolean = False, Optional ByVal pNoDelete As Boolean = False, Optional ByVal pNoInsert As Boolean = False)
    Dim lCMD As OleDbCommand
    Dim lCMDBuilder As OleDbCommandBuilder

        ' Disposes any adapter and table from an earlier load, so calling Enregistrement again on
        ' the same variable replaces the previous result.
        Destruct()
        lAdapter = New OleDbDataAdapter()
        lDataTable = New DataTable
        lBaseDonne = pConnection

        lCMD = New OleDbCommand(pSQL, lBaseDonne)
        lAdapter = New OleDbDataAdapter(lCMD)
        ' Opening here leaves the connection open after Fill, since a data adapter only closes
        ' connections that it opened itself.
        If lBaseDonne.State = ConnectionState.Closed Then lBaseDonne.Open()
        ' FillSchema with SchemaType.Source brings in column types and the primary key. The
        ' command builder needs the key to build the WHERE clause of UPDATE and DELETE. Without
        ' one, those Get calls throw and only a message box appears.
        lAdapter.FillSchema(lDataTable, SchemaType.Source)
        lAdapter.Fill(lDataTable)
        lCMDBuilder = New OleDbCommandBuilder(lAdapter)
        ' Brackets wrap table and column names in the generated SQL, so names with spaces or
        ' reserved words still work.
        lCMDBuilder.QuotePrefix = "["
        lCMDBuilder.QuoteSuffix = "]"

        ' Each command is generated in its own Try, so one failure only leaves that command unset
        ' and the others are still built. A True flag also leaves its command unset. In either
        ' case, Update raises an error if a row needs the missing command.
        Try
            If Not pNoUpdate Then lAdapter.UpdateCommand = lCMDBuilder.GetUpdateCommand()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            If Not pNoDelete Then lAdapter.DeleteCommand = lCMDBuilder.GetDeleteCommand()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            If Not pNoInsert Then lAdapter.InsertCommand = lCMDBuilder.GetInsertCommand()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Sends every added, changed and deleted row of lDataTable through the adapter's commands;
    ''' Enregistrement must have run first or lAdapter is Nothing.
    ''' </summary>
    Public Function Update()
        lAdapter.Update(lDataTable)
    End Function

    ''' <summary>
    ''' Releases only the adapter and table; the connection was passed in and stays open. A second
    ''' call finds both Nothing and does nothing.
    ''' </summary>
    Public Function Destruct()
        If Not lAdapter Is Nothing Then lAdapter.Dispose() : lAdapter = Nothing
        If Not lDataTable Is Nothing Then lDataTable.Dispose() : lDataTable = Nothing
    End Function

End Structure

''' <summary>
''' Same workflow as Struct_BD_DataTable, but Fill puts the rows into a table named "Table" inside
''' lDataSet.
''' </summary>
Public Structure Struct_BD_DataSet
Dim lBaseDonne As OleDbConnection
Dim lAdapter As OleDbDataAdapter
Dim lDataSet As DataSet

    Public Function Enregistrement(ByVal pSQL As String, Optional ByVal pNoUpdate As Boolean = False, Optional ByVal pNoDelete As Boolean = False, Optional ByVal pNoInsert As Boolean = False)
        Enregistrement(ModgenBD.clBaseDonne.BaseDonne, pSQL, pNoUpdate, pNoDelete, pNoInsert)
    End Function

    ''' <summary>
    ''' Steps and failure handling match the DataTable version: clear, fill schema and rows, then
    ''' build each write command in its own Try.
    ''' </summary>
    Public Function Enregistrement(ByVal pConnection As OleDbConnection, ByVal pSQL As String, Optional ByVal pNoUpdate As Boolean = False, Optional ByVal pNoDelete As Boolean = False, Optional ByVal pNoInsert As Boolean = False)
    Dim lCMD As OleDbCommand
    Dim lCMDBuilder As OleDbCommandBuilder

        Destruct()
        lAdapter = New OleDbDataAdapter()
        lDataSet = New DataSet
        lBaseDonne = pConnection

        lCMD = New OleDbCommand(pSQL, lBaseDonne)
        lAdapter = New OleDbDataAdapter(lCMD)
        If lBaseDonne.State = ConnectionState.Closed Then lBaseDonne.Open()
        lAdapter.FillSchema(lDataSet, SchemaType.Source)
        lAdapter.Fill(lDataSet)
        lCMDBuilder = New OleDbCommandBuilder(lAdapter)
        lCMDBuilder.QuotePrefix = "["
        lCMDBuilder.QuoteSuffix = "]"

        Try
            If Not pNoUpdate Then lAdapter.UpdateCommand = lCMDBuilder.GetUpdateCommand()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            If Not pNoDelete Then lAdapter.DeleteCommand = lCMDBuilder.GetDeleteCommand()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            If Not pNoInsert Then lAdapter.InsertCommand = lCMDBuilder.GetInsertCommand()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes the changes of the set's filled table back through the generated commands.
    ''' </summary>
    Public Function Update()
        lAdapter.Update(lDataSet)
    End Function

    Public Function Destruct()
        If Not lAdapter Is Nothing Then lAdapter.Dispose() : lAdapter = Nothing
        If Not lDataSet Is Nothing Then lDataSet.Dispose() : lDataSet = Nothing
    End Function

End Structure

#End Region

''' <summary>
''' Central connection object: every query method checks BaseDonne.State and opens it only when
''' Closed, so calls can come in any order after a Connect method has set a connection string.
''' </summary>
Public Class ClassBaseDonne

    Public BaseDonne As New OleDbConnection
    Private gSchematChamps As OleDbDataReader
    Private ColErreur As New Collection

    Private hideDateInitialisation As String
    ''' <summary>
    ''' Path of the Access file, set by ConnectACCESS and left unchanged by the other Connect
    ''' methods.
    ''' </summary>
    Private mvarCheminUtiliser As String
    Private mvarTypeBase As String

    Public Property TypeBase() As String
        ' <summary>
        ' Retourne le type de base de donnée connecter
        ' < access, sql2000, diver >
        ' </summary>
        Get
            TypeBase = mvarTypeBase
        End Get
        Set(ByVal value As String)
            mvarTypeBase = value
        End Set
    End Property

    Public Property CheminUtiliser() As String
        Get
            CheminUtiliser = mvarCheminUtiliser
        End Get
        Set(ByVal Value As String)
            mvarCheminUtiliser = Value
        End Set
    End Property

    Public Sub ExecSQL(ByVal pFichierSQL As String)
    Dim lCmd As OleDbCommand

        ' Other states are not reopened here.
        If BaseDonne.State = ConnectionState.Closed Then BaseDonne.Open()

        lCmd = New System.Data.OleDb.OleDbCommand()
        lCmd.Connection = BaseDonne
        lCmd.CommandType = CommandType.Text
        ' The timeout is in seconds, so statements may run up to 2000 seconds instead of the
        ' default 30.
        lCmd.CommandTimeout = 2000
        lCmd.CommandText = pFichierSQL
        lCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Lets the database compute an expression. "2*3" becomes "SELECT 2*3 FROM TProprieter" and
    ''' yields 6.0. TProprieter must hold at least one row, otherwise Read finds nothing and Item(0)
    ''' fails. Line breaks are removed before the expression is embedded.
    ''' </summary>
    Public Function MathCalcul(ByVal pExpression As String) As Double
    Dim lRS As OleDbDataReader
        If BaseDonne.State = ConnectionState.Closed Then BaseDonne.Open()
        lRS = Enregistrement("SELECT " & Replace(pExpression, vbCrLf, "") & " FROM TProprieter")
        lRS.Read()
        MathCalcul = CDbl(lRS.Item(0))
        lRS.Close()
        lRS = Nothing
    End Function

    ''' <summary>
    ''' Closes the connection while ignoring any error, then marks the object as disconnected.
    ''' </summary>
    Public Function ConnectClose() As Object
        On Error Resume Next
        BaseDonne.Close()
        mvarEtat = False
    End Function

    ''' <summary>
    ''' Reopens with the string saved by the last successful Connect method. The connection must be
    ''' closed here, because OleDbConnection refuses a new ConnectionString while open.
    ''' </summary>
    Public Function ConnectRetry() As Object
        BaseDonne.ConnectionString = ChaineConnexionUtiliser
        BaseDonne.Open()
    End Function

    ''' <summary>
    ''' Runs a statement that returns no rows. Any failure is raised again as a new exception whose
    ''' text is a French prefix followed by the original message.
    ''' </summary>
    Public Function Execute(ByVal pCommandTexte As String) As Object
    Dim LcmdTemp As OleDbCommand
        Try
            If BaseDonne.State = ConnectionState.Closed Then BaseDonne.Open()
            LcmdTemp = New OleDbCommand(pCommandTexte, BaseDonne)
            LcmdTemp.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception("Une erreur est survenu lors de l'execution de la requette." & vbCrLf & vbCrLf & ex.Message)
        Finally
            LcmdTemp = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, Nothing when no row comes back, or DBNull when
    ''' that value is NULL.
    ''' </summary>
    Public Function ExecuteScalar(ByVal pSQL As String) As Object
    Dim lCmdTmp As OleDbCommand

        If BaseDonne.State = ConnectionState.Closed Then BaseDonne.Open()
        lCmdTmp = New OleDbCommand(pSQL, BaseDonne)
        ExecuteScalar = lCmdTmp.ExecuteScalar()
        lCmdTmp.Dispose()
        lCmdTmp = Nothing
    End Function

    ''' <summary>
    ''' Next free number for a key column: a maximum of 41 gives 42, and an empty table gives 1.
    ''' </summary>
    Public Function ChercheMaxPlus1(ByVal table As String, ByVal champ As String) As Integer

        If BaseDonne.State = ConnectionState.Closed Then BaseDonne.Open()
        ChercheMaxPlus1 = ChercheMax(table, champ) + 1
    End Function

    ''' <summary>
    ''' MAX always returns one row, holding NULL when the table is empty or the column holds only
    ''' NULLs; the IsDBNull test turns that into 0. Table and column names are pasted unquoted into
    ''' the SQL, so the caller must bracket names that need it.
    ''' </summary>
    Public Function ChercheMax(ByVal table As String, ByVal champ As String) As Integer
    Dim req As String
    Dim RsMax As OleDbDataReader
    Dim Cmd As OleDbCommand

        If BaseDonne.State = ConnectionState.Closed Then BaseDonne.Open()

        req = "Select max(" & champ & ") from " & table
        Cmd = New OleDbCommand(req, BaseDonne)
        RsMax = Cmd.ExecuteReader

        If Not RsMax.Read Then
            ChercheMax = 0
        Else
            If IsDBNull(RsMax.GetValue(0)) Then
                ChercheMax = 0
            Else
                ' The value is converted to Integer on assignment, so a non-integer maximum loses
                ' its fraction.
                ChercheMax = RsMax.GetValue(0)
            End If
        End If
        RsMax.Close()
        RsMax = Nothing
    End Function

    ''' <summary>
    ''' Accepts a complete connection string. On any error it returns False without a message and
    ''' leaves the saved string, type and state unchanged.
    ''' </summary>
    Public Function ConnectDSN(ByVal pConnect As String) As Boolean
        On Error GoTo L0
    Dim lChaine As String
        lChaine = pConnect
        BaseDonne.ConnectionString = lChaine
        BaseDonne.Open()

        ' Recorded only after Open succeeds, so ConnectRetry always reuses a string that worked.
        ChaineConnexionUtiliser = lChaine
        TypeBase = "diver"

        ConnectDSN = True
        mvarEtat = True

        Exit Function
L0:
        ConnectDSN = False
    End Function

    ''' <summary>
    ''' Builds a Jet 4.0 string. A file base.mdb without login gives
    ''' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=base.mdb;". Errors from Open are not caught
    ''' here and reach the caller.
    ''' </summary>
    Public Function ConnectACCESS(ByVal CheminBaseDonne As String, Optional ByRef pLogin As String = "", Optional ByRef pPassword As String = "", Optional ByVal pSkipCreateTP As Boolean = False) As Object
    Dim lChaine As String
        lChaine = "Provider=Microsoft.Jet.OLEDB.4.0;"

        ' Credentials are added only when a login is given. The password goes between single
        ' quotes so that semicolons inside it do not split the string.
        If pLogin <> "" Then
            lChaine = lChaine & "User ID=" & pLogin & ";"
            lChaine = lChaine & "Password='" & pPassword & "';"
        End If

        lChaine = lChaine & "Data Source=" & CheminBaseDonne & ";"
        BaseDonne.ConnectionString = lChaine
        BaseDonne.Open()

        ChaineConnexionUtiliser = lChaine
        CheminUtiliser = CheminBaseDonne

        TypeBase = "access"
        mvarEtat = True

    End Function

    ''' <summary>
    ''' Connects through the MSDASQL ODBC bridge. Every ODBC key is packed into one single-quoted
    ''' Extended Properties value that is closed after Trusted_Connection. On failure it shows the
    ''' error and returns without recording type, string or state.
    ''' </summary>
    Public Function ConnectSQLServeur2000(ByVal pNomBase As String, ByVal pDsn As String, Optional ByVal pUtilisateur As String = "", Optional ByVal pPassword As String = "", Optional ByVal pDescription As String = "", Optional ByVal pNomMachine As String = "") As Object
    Dim lChaine As String
        On Error GoTo L0

        'Chaine de connexion à une base SQL Server 2000 par DSN
        lChaine = lChaine & "Provider=MSDASQL.1;"
        lChaine = lChaine & "Extended Properties='" & "DSN=" & pDsn & ";"
        lChaine = lChaine & "Description=" & pDescription & ";"
        If pUtilisateur <> "" Then lChaine = lChaine & "UID=" & pUtilisateur & ";"
        If pPassword <> "" Then
            lChaine = lChaine & "PWD=" & pPassword & ";"
        End If
        lChaine = lChaine & "APP=Visual Basic;"
        lChaine = lChaine & "WSID=" & pNomMachine & ";"
        ' DATABASE is added only when a name is given, otherwise the DSN's default database
        ' applies.
        If pNomBase <> "" Then lChaine = lChaine & "DATABASE=" & pNomBase & ";"
        lChaine = lChaine & "Trusted_Connection=Yes'"

        BaseDonne.ConnectionString = lChaine
        BaseDonne.Open()

        ChaineConnexionUtiliser = lChaine

        TypeBase = "sql2000"
        mvarEtat = True

        Exit Function

L0:
        ' Execution jumps here only on error; the success path leaves through Exit Function above.
        MsgBox(Err.Description)

    End Function

    ''' <summary>
    ''' Returns one value from the first row: column 0 by default, or the column named by
    ''' pNomChamps. It returns "" when there is no row. When the result has more than one column,
    ''' pValeur2 receives column 1, even when pNomChamps already names that column.
    ''' </summary>
    Public Function Valeur(ByVal pSQL As String, Optional ByVal pNomChamps As Object = Nothing, Optional ByRef pValeur2 As String = "", Optional ByVal pErreurReturnVide As Boolean = True) As Object
    Dim lrs As OleDbDataReader

        On Error GoTo L0

        If Me.BaseDonne.State = ConnectionState.Closed Then Me.BaseDonne.Open()
        lrs = Me.Enregistrement(pSQL)

        If lrs.Read = False Then
            Valeur = ""
        ElseIf IsNothing(pNomChamps) Then
            Valeur = Nz(lrs.GetValue(0))
            If lrs.FieldCount > 1 Then pValeur2 = Nz(lrs.GetValue(1))
        Else
            Valeur = Nz(lrs.GetValue(lrs.GetOrdinal(pNomChamps)))
            If lrs.FieldCount > 1 Then pValeur2 = Nz(lrs.GetValue(1))
        End If

        lrs.Close()
        lrs = Nothing

        Exit Function

' With pErreurReturnVide True (the default), the reader is closed and "" is returned silently.
' Otherwise a message shows the SQL and Resume Next continues with the statement after the one
' that failed.
L0:
        If pErreurReturnVide = True And Not lrs Is Nothing Then lrs.Close()
        If pErreurReturnVide = True Then Valeur = "" : Exit Function

        MsgBox("Erreur n°" & Err.Number & " : " & Err.Description & _
        vbCrLf & vbCrLf & "SQL : " & vbCrLf & _
        pSQL, MsgBoxStyle.Critical)
        Resume Next
    End Function

    ''' <summary>
    ''' Gathers column 0 of every row into a 1-based VB Collection; an empty result gives an empty
    ''' collection. Clearing lColonne afterwards does not affect the reference already returned.
    ''' </summary>
    Public Function Collection_(ByVal pSql As String) As Collection
    Dim lRS As OleDbDataReader
    Dim lColonne As Collection

        lColonne = New Collection

        If Me.BaseDonne.State = ConnectionState.Closed Then Me.BaseDonne.Open()
        lRS = Me.Enregistrement(pSql)

        Do While lRS.Read
            lColonne.Add(lRS.Item(0))
        Loop

        Collection_ = lColonne

        lRS.Close()
        lColonne = Nothing
        lRS = Nothing

    End Function

    ''' <summary>
    ''' Returns an open reader that the caller must close. On error it shows the error number, text
    ''' and SQL, then returns Nothing.
    ''' </summary>
    Public Function Enregistrement(ByVal SQL As String) As OleDbDataReader
        On Error GoTo L0
        If Me.BaseDonne.State = ConnectionState.Closed Then Me.BaseDonne.Open()
        Return New OleDbCommand(SQL, Me.BaseDonne).ExecuteReader()

L0:
        MsgBox("Erreur n°" & Err.Number & " : " & Err.Description & _
        vbCrLf & vbCrLf & "SQL : " & vbCrLf & _
        SQL, MsgBoxStyle.Critical)
        Exit Function
    End Function

    ''' <summary>
    ''' Same as the three-argument overload, with no item preselected.
    ''' </summary>
    Public Function Affiche(ByVal pSql As String, ByRef pCombo As ComboBox) As Hashtable
        Return Affiche(pSql, pCombo, Nothing)
    End Function

    ''' <summary>
    ''' Appends column 0 of each row as combo text and maps text to column 1 in the returned
    ''' Hashtable. Duplicate text makes Hashtable.Add throw, and the empty Catch swallows it, so the
    ''' first id is kept while the text is still added again. Rows with fewer than two columns are
    ''' caught the same way.
    ''' </summary>
    Public Function Affiche(ByVal pSql As String, ByRef pCombo As ComboBox, ByVal pIdSelect As Object) As Hashtable
    Dim lRS As OleDbDataReader
    Dim lhash As New Hashtable
    Dim lCleSelect As String

        If Me.BaseDonne.State = ConnectionState.Closed Then Me.BaseDonne.Open()
        lRS = Enregistrement(pSql)

        Do While lRS.Read
            pCombo.Items.Add(Nz(lRS.GetValue(0)))
            Try
                lhash.Add(lRS.GetValue(0), lRS.GetValue(1))
                ' Selects the text whose column 1 equals pIdSelect; if several rows match, the
                ' last one wins.
                If Not pIdSelect Is Nothing Then
                    If lRS.GetValue(1) = pIdSelect Then lCleSelect = lRS.GetValue(0)
                End If
            Catch ex As Exception

            End Try
        Loop

        lRS.Close()
        lRS = Nothing

        If lCleSelect <> "" Then
            Try
                pCombo.SelectedItem = lCleSelect
            Catch ex As Exception

            End Try
        End If

        Return lhash
    End Function

    ''' <summary>
    ''' Appends column 0 of every row to the list without clearing the items already there.
    ''' </summary>
    Public Function Affiche(ByVal pSql As String, ByRef pListe As ListBox)
    Dim lRS As System.Data.OleDb.OleDbDataReader

        If Me.BaseDonne.State = ConnectionState.Closed Then Me.BaseDonne.Open()
        lRS = Me.Enregistrement(pSql)

        Do While lRS.Read
            pListe.Items.Add(Nz(lRS.GetValue(0)))
        Loop

        lRS.Close()
        lRS = Nothing

    End Function

    Public Function Affiche(Optional ByVal pSQL As String = "", Optional ByRef pListeVieew As ListView = Nothing, Optional ByVal pDernierChampsToTag As Boolean = False, Optional ByVal pNomColonne As String = "")
    ' Remplit une ListView selon une requette SQL
    '
    ' PARAMETRES
    '       pSQL        : Clause SQL permettant de cible quel enregistrements affiché
    '                     EX: "SELECT codepays, nompays FROM pays"
    '                     Dans cette exemple la première colonne = clée et la deuxieme = valeur !
    '
    '                     Important: vous pouvez n'affiché aucun des champs si vous voulais stocker la clé dans une autre part !
    '                     EX: "SELECT c_pays, nompays FROM pays" tres bien !
    '
    '                     Resumé: 1 = clée / 2...20 valeurs
    '
    '       pListeVieew : ListView cible !, pour le moment seul la premiere a une clé. AUCUNES sous clé !
    '
    '       pDernierChampsToTag : Vous voylez stocker la dernière colonne dans le Tag de chaque Item (clé) ?
    '                             si oui ----> pDernierChampsToTag = True
    '                             non -------> pDernierChampsToTag = False (defaut)
    '
    '       pNomColonne : vous souhaitez donner des nom d'en tête pour chaque colonne, utiliser le séparateur | (pipe)
    '                     Exemple: "code|clien|pays..."
    '                     si pNomColonne = "" alors on utilise le nom des champs

    Dim lRS As System.Data.OleDb.OleDbDataReader
    Dim lListe As System.Windows.Forms.ListBox
    Dim lCombi As System.Windows.Forms.ComboBox
    Dim lCpt As Integer, lHeader As String, lColonne As Integer
    Dim lLargeurColonne As Double
    Dim lValeur_cle As String, lValeur_cle_column2 As String, lIsTag As Long
    Dim lColonneStockerEn As Object
    Dim lArrHeader As Object
    Dim lArrLargeurColonne As Object
    Dim lNomColonneAffiche As String
    Dim lIsArret As Boolean
    Dim lListeVieew_Visible As Boolean
    Dim lAjoutNoLigne As Boolean
    Dim lNumeroIteme As Boolean
    Dim lRequetteColonne As String
    Dim lChampsColonne2 As String
    Dim lStopCount As Integer
    Dim lArea As String
    Dim lOLEDB As System.Data.OleDb.OleDbDataReader

        ' These locals are fixed here, which switches off row numbering, the row limit, custom
        ' widths and the alternate second column. As a result every column gets width 101.
        lListe = Nothing : lCombi = Nothing : lNumeroIteme = False       'RAP
        lArea = ""  'RAP
        lStopCount = 0  'RAP
        lRequetteColonne = ""   'RAP
        lChampsColonne2 = ""   'RAP
        lAjoutNoLigne = False  'RAP
        lOLEDB = Nothing    'RAP
        lIsTag = 0
        ' With the tag option, lIsTag removes the last field from headers and subitems. With 3
        ' fields, headers cover fields 0 and 1, and field 2 goes only into each item's Tag.
        If pDernierChampsToTag Then lIsTag = 1


        If lRequetteColonne <> "" Then lArrHeader = Split(lRequetteColonne, "|")    'Pourquoi se prendre le chou se soir ???   'RAP
        lColonneStockerEn = Split(pNomColonne, "|")
        lArrLargeurColonne = Split(lArea, "|")

        If Me.BaseDonne.State = ConnectionState.Closed Then Me.BaseDonne.Open()
        If lOLEDB Is Nothing Then lRS = Me.Enregistrement(pSQL) Else lRS = lOLEDB

        ' TypeOf is False for Nothing, so no headers are built when no ListView is passed.
        If TypeOf (pListeVieew) Is ListView Then
            lListeVieew_Visible = pListeVieew.Visible
            pListeVieew.Items.Clear()
            pListeVieew.Columns.Clear()
            For lColonne = 0 To (lRS.FieldCount - 1) - lIsTag
                If pNomColonne = "" Then
                    lNomColonneAffiche = lRS.GetName(lColonne)
                Else
                    ' Header names come from pNomColonne split on "|". When it has fewer parts
                    ' than fields, the field names fill in: "Code|Nom" over 3 fields names the
                    ' third column after its field.
                    If (lColonne < LBound(lColonneStockerEn)) Or (lColonne > UBound(lColonneStockerEn)) Then lNomColonneAffiche = lRS.GetName(lColonne) Else lNomColonneAffiche = CStr(lColonneStockerEn(lColonne))
                End If
                If lArea = "" Then
                    lLargeurColonne = 101
                Else
                    If (lColonne < LBound(lArrLargeurColonne)) Or (lColonne > UBound(lArrLargeurColonne)) Then lLargeurColonne = 102 Else lLargeurColonne = Val(lArrLargeurColonne(lColonne))
                End If
                ' Negative widths are clamped to 0, because ListView columns take a non-negative
                ' width.
                If lLargeurColonne < 0 Then lLargeurColonne = 0
                pListeVieew.Columns.Add(lNomColonneAffiche, CInt(lLargeurColonne), HorizontalAlignment.Left)
            Next
        End If

        lIsArret = False
        If lRS Is Nothing Then Exit Function
        ' And, not AndAlso, so Read is still called on the pass where lIsArret has become True.
        Do While lRS.Read And (lIsArret = False)
            lCpt = lCpt + 1
            If lStopCount > 0 Then
                If lCpt + 1 > lStopCount Then
                    lIsArret = True
                End If
            End If

            ' Si il y a qu'une seul colonnes dans la requette , prise en compte automatique !!!
            ' => pratique pour l'utilisation de procedure stocker n'affichant alors qu'une colonne !
            If lRS.FieldCount > 1 Then
                If lChampsColonne2 <> "" Then lValeur_cle_column2 = Nz(lRS(lChampsColonne2).Value) Else lValeur_cle_column2 = Nz(lRS.GetValue(1))
            End If
            ' Version 1.0.1
            If lNumeroIteme = True Then
                lValeur_cle = CStr(lCpt) & " : " & Nz(lRS.GetValue(0))
            Else
                lValeur_cle = Nz(lRS.GetValue(0))
            End If
            ' /Version 1.0.1
            If Not lListe Is Nothing Then lListe.Items.Add(lValeur_cle)
            If Not lCombi Is Nothing Then lCombi.Items.Add(lValeur_cle)
            If Not pListeVieew Is Nothing Then
                lHeader = "l:" & CStr(lCpt)
                pListeVieew.Items.Add(lValeur_cle)
                ' Subitems start at field 1 because field 0 is already the item text.
                For lColonne = 1 To (lRS.FieldCount - 1) - lIsTag
                    pListeVieew.Items(pListeVieew.Items.Count - 1).SubItems.Add(Nz(lRS.GetValue(lColonne)))
                Next
                If pDernierChampsToTag = True Then
                    ' The Tag always receives the last field, whatever lIsTag excluded from the
                    ' columns.
                    pListeVieew.Items(pListeVieew.Items.Count - 1).Tag = Nz(lRS.GetValue(lRS.FieldCount - 1))
                End If
            End If
        Loop
        lRS.Close()
        lRS = Nothing
    End Function

    ''' <summary>
    ''' True after a successful Connect method and False after ConnectClose.
    ''' </summary>
    Private mvarEtat As Boolean

    ''' <summary>
    ''' Last connection string that opened successfully. It includes the password when one was
    ''' given.
    ''' </summary>
    Public ChaineConnexionUtiliser As String

End Class

End Namespace
