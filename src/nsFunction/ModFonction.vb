' Gathers shared helpers for building SQL text and for showing data in WinForms grids. The name
' helpers add or strip the delimiters of the database kind, brackets for Access and SQL Server and
' backquotes for MySQL, and the UPDATE builders use them to quote table and column names. The
' Nz-style helpers turn Nothing or DBNull into a fixed default. The numeric helpers rewrite a
' decimal comma as a point before calling Val, which reads only a point.
Imports ModgenBD

Namespace nsFunction
    Public Module ModFonction

        ''' <summary>
        ''' Module fields are shared by the whole application, so every caller reads and writes this
        ''' one logged-in user record.
        ''' </summary>
        Public gUtilisateurLoger As TypeUtilisateur

        ''' <summary>
        ''' Strips one delimiter from each end only when the text is longer than two characters and
        ''' both ends carry the delimiter of pTypeBase. For example "[Nom]" for Access gives "Nom"
        ''' and "`Nom`" for MySQL gives "Nom", while "[Nom" and "[]" come back unchanged. With no As
        ''' clause the result is typed Object.
        ''' </summary>
        Public Function RObjectDBEntoureNO(ByVal pChaine As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne)
            Dim pIniCrochet As String
            Dim pFinCrochet As String
            Select Case pTypeBase
                Case EnumTypeBaseDonne.Const_TypeBaseDonne_Access
                    pIniCrochet = "["
                    pFinCrochet = "]"
                Case EnumTypeBaseDonne.Const_TypeBaseDonne_MySql
                    pIniCrochet = "`"
                    pFinCrochet = "`"
                Case EnumTypeBaseDonne.Const_TypeBaseDonne_SQLServeur
                    pIniCrochet = "["
                    pFinCrochet = "]"
            End Select
            If pChaine.Length > 2 AndAlso Left(pChaine, 1) = pIniCrochet And Right(pChaine, 1) = pFinCrochet Then
                Return Mid(pChaine, 2, pChaine.Length - 2)
            Else
                Return pChaine
            End If
        End Function

        ''' <summary>
        ''' Permet de retourner le champs entouré de crochets
        ''' </summary>
        ''' <param name="pChaine">Information/Champs sur lequel on va mettre les crochets</param>
        ''' <param name="pTypeBase">Type de la base de données</param>
        ''' <returns>une String</returns>
        Public Function RObjectDBEntoure(ByVal pChaine As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
            ' Adds each missing delimiter on its own side, so "Nom" gives "[Nom]" and "[Nom" gives
            ' "[Nom]". An already wrapped name is returned as is, and an empty string gives "[]"
            ' for Access or SQL Server.
            Dim pChaineAcc, pIniCrochet, pFinCrochet As String
            Select Case pTypeBase
                Case EnumTypeBaseDonne.Const_TypeBaseDonne_Access
                    pIniCrochet = "["
                    pFinCrochet = "]"
                Case EnumTypeBaseDonne.Const_TypeBaseDonne_MySql
                    pIniCrochet = "`"
                    pFinCrochet = "`"
                Case EnumTypeBaseDonne.Const_TypeBaseDonne_SQLServeur
                    pIniCrochet = "["
                    pFinCrochet = "]"
            End Select
            pChaineAcc = pChaine
            If Left(pChaine, 1) <> pIniCrochet Then
                pChaineAcc = pIniCrochet & pChaineAcc
            End If
            If Right(pChaine, 1) <> pFinCrochet Then
                pChaineAcc = pChaineAcc & pFinCrochet
            End If
            Return pChaineAcc
        End Function
        Public Enum EnumDataGridStyle
            Text
            DateTimePicker
            Combo
            CheckBox
            LinkLabel
        End Enum
        Public Structure TypeUtilisateur
            Dim password As String
            Dim login As String
            Dim PassOK As Boolean
            Dim Annuler As Boolean
            Dim ID As Long
            Dim Couleur As Long
        End Structure
        ''' <summary>
        ''' Nothing, DBNull and anything IsDate rejects all map to the same default. The literal has
        ''' 01 as both day and month, so it converts to the first of January 1900 whichever order
        ''' the culture reads.
        ''' </summary>
        Public Function NzDate(ByVal pValue As Object) As Date
            If pValue Is Nothing Or IsDate(pValue) = False Or IsDBNull(pValue) Then
                Return "01/01/1900"
            Else
                Return pValue
            End If
        End Function
        ''' <summary>
        ''' Nothing and DBNull give False; any other value goes through VB's implicit Boolean
        ''' conversion, where 0 is False and other numbers are True.
        ''' </summary>
        Public Function NzOuiNon(ByVal pValue As Object) As Boolean
            If pValue Is Nothing Or IsDBNull(pValue) Then
                Return False
            Else
                Return pValue
            End If
        End Function
        ''' <summary>
        ''' Non-null values pass through RPointDbl, so a value written "3,5" comes back as 3.5
        ''' rather than stopping at the comma.
        ''' </summary>
        Public Function NzNumeric(ByVal pValue As Object) As Double
            If pValue Is Nothing Or IsDBNull(pValue) Then
                Return 0
            Else
                Return RPointDbl(pValue)
            End If
        End Function
        Public Function RCrochetNo(ByVal pChamps As String) As String
            If pChamps.Length > 2 AndAlso Left(pChamps, 1) = "[" And Right(pChamps, 1) = "]" Then
                Return Mid(pChamps, 2, pChamps.Length - 2)
            Else
                Return pChamps
            End If
        End Function
        Public Function RCrochet(ByVal pChaine As String) As String
            Return STR_SqlCrochet(pChaine)
        End Function
        Public Function CBoolToLng(ByVal pValue As Boolean) As Long
            If pValue Then
                Return 1
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Only exactly 1 maps to True, so CLngToBool(CBoolToLng(x)) returns x, but 2 or -1 give
        ''' False.
        ''' </summary>
        Public Function CLngToBool(ByVal pValue As Long) As Boolean
            Return pValue = 1
        End Function
        ''' <summary>
        ''' Always wraps the text in backquotes, even when it already has them, unlike
        ''' RObjectDBEntoure, which only adds missing ones.
        ''' </summary>
        Public Function RTild(ByVal pChaine As String) As Object
            Return "`" & pChaine & "`"
        End Function
        Public Function DATE_ActuelleDateToString() As String

            ' "hh" is the 12-hour clock with no AM/PM marker, so 14:05:09 is written 02:05:09; Now
            ' is read twice, once for each part.
            Return Format(Now.Date, "dd/MM/yy") & " " & Format(Now, "hh:mm:ss")

        End Function
        ''' <summary>
        ''' Permet de retourner la version de l'exécutable d'une application écrite en Visual Basic.
        ''' </summary>
        Public Function APP_Version() As String
            Return System.Windows.Forms.Application.ProductVersion
        End Function

        ''' <summary>
        ''' Gives a month-first date; the time part is added only when it is not exactly midnight,
        ''' and it uses HH, the 24-hour clock.
        ''' </summary>
        Public Function DateA(ByVal pDate As Date) As String
            If Format(pDate, "HH:mm:ss") = "00:00:00" Then
                Return Format(pDate, "MM/dd/yyyy")
            Else
                Return Format(pDate, "MM/dd/yyyy") & " " & Format(pDate, "HH:mm:ss")
            End If
        End Function

        Public Function Nz(ByVal pVariant As Object) As String
            'Teste si la variable pVariant est nulle.
            ' S'il s'agit d'une valeur nulle, retourne une chaîne de caractères
            ' vide ("").
            On Error GoTo zLbLzNz
            If pVariant Is Nothing Or IsDBNull(pVariant) Then
                Return ""
            Else
                Return pVariant
            End If
zLbLzNz:
            Return ""
        End Function

        Public Function STR_AllCommentaire(ByVal pChaine As String) As String
            ' Prefixes the first line and every line after a CRLF with an apostrophe, so "a" &
            ' vbCrLf & "b" becomes "'a" & vbCrLf & "'b"; a lone LF or CR is not treated as a
            ' break.
            Return "'" & Replace(pChaine, vbCrLf, vbCrLf & "'")
        End Function
        Public Function RCote(ByVal pChaine As String) As String
            Return STR_RCote(pChaine)
        End Function
        Public Function RPointDbl(ByVal pChaine As String) As Double
            Return STR_RPointDbl(pChaine)
        End Function
        Public Function STR_RCote(ByVal pChaine As String) As String
            ' Doubles each single quote so the text can sit inside a quoted SQL literal: l'eau
            ' becomes l''eau.
            Return Replace(pChaine, "'", "''")
        End Function
        Public Function VrDbl(ByVal pValeur As String) As Double
            ' Val reads only a point as the decimal mark and stops at the first character it
            ' cannot read, so "1,5" gives 1.5 and "abc" gives 0.
            Return Val(Replace(pValeur, ",", "."))
        End Function
        Public Function CODE_CaractereInterdit(ByVal pChaine As String) As String
            Return pChaine.Replace(" ", "_").Replace("~", "_")
        End Function
        Public Function RPoint(ByVal pChaine As String, Optional ByVal pZero As Boolean = False) As String
            Return STR_RPoint(pChaine, pZero)
        End Function
        Public Function STR_RPointDbl(ByVal pChaine As String) As Double
            Return Val(STR_RPoint(pChaine))
        End Function
        Public Function STR_RPoint(ByVal pChaine As String, Optional ByVal pZero As Boolean = False) As String
            Dim pChaineSTR As String
            pChaineSTR = Val(Replace(pChaine, ",", "."))
            ' Writing the Double from Val back as a String uses the current culture, which may
            ' produce a comma again. This second Replace restores the point, so "3,25" ends as
            ' "3.25" under any culture.
            pChaineSTR = Replace(pChaineSTR, ",", ".")
            If pZero AndAlso pChaineSTR = "" Then pChaineSTR = "0"
            Return pChaineSTR
        End Function

        ''' <summary>
        ''' The result is built in the function name, and each bracket is added only if missing, so
        ''' "Nom" gives "[Nom]" and an empty string gives "[]".
        ''' </summary>
        Public Function STR_SqlCrochet(ByVal pChaine As String) As String
            STR_SqlCrochet = pChaine
            If Left(pChaine, 1) <> "[" Then
                STR_SqlCrochet = "[" & STR_SqlCrochet
            End If
            If Right(pChaine, 1) <> "]" Then
                STR_SqlCrochet = STR_SqlCrochet & "]"
            End If
        End Function

        ''' <summary>
        ''' Holds the display options of one grid column. The nsDivers alias structures keep one of
        ''' these per column and set its Format, and Style picks one of the EnumDataGridStyle kinds.
        ''' </summary>
        Public Structure Struc_OptionColumn
            Dim [ReadOnly] As Boolean
            Dim Format As String
            Dim HeaderText As String
            Dim Width As Long
            Dim NullText As String
            Dim Alignment As System.Windows.Forms.HorizontalAlignment
            Dim Style As EnumDataGridStyle
            Dim Valeurs As Collection
        End Structure

        ''' <summary>
        ''' Sets the delete, edit and add permissions on the view behind the grid. bm.List is
        ''' converted to DataView, so a data source that is not bound through a DataView makes this
        ''' conversion fail. Returns nothing.
        ''' </summary>
        Public Function DataGrid_Access(ByRef pDataGrid As Windows.Forms.DataGrid, ByVal pAllowDelete As Boolean, ByVal pAllowEdit As Boolean, ByVal pAllowNew As Boolean)
            Dim bm As Windows.Forms.CurrencyManager
            Dim dv As DataView
            Dim bc As Windows.Forms.BindingContext = If(pDataGrid.BindingContext, New Windows.Forms.BindingContext)

            ' The grid's own BindingContext (a new one while the grid has none) gives the
            ' CurrencyManager whose List is the grid's DataView (a DataTable binds through its
            ' default view). The Allow flags are set on that view, so the grid sees them.
            bm = bc.Item(pDataGrid.DataSource, pDataGrid.DataMember)
            dv = bm.List
            dv.AllowDelete = pAllowDelete
            dv.AllowEdit = pAllowEdit
            dv.AllowNew = pAllowNew

            dv = Nothing
            bm = Nothing
        End Function
        ''' <summary>
        ''' Retourne la commande SQL UPDATE d'une table
        ''' </summary>
        ''' <param name="pDataTable">La table</param>
        ''' <returns>String</returns>
        Public Function GENCODE_CommandSQL_UpdateCommande(ByVal pDataTable As DataTable, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
            Dim pChampsNom As New Collection
            Dim pPrimaryKey As New Collection
            Dim pSQL As String
            Dim pNomColonne As String

            For Each pColonne As DataColumn In pDataTable.PrimaryKey()
                pPrimaryKey.Add(pColonne.ColumnName)
            Next
            For pCpt As Integer = 0 To pDataTable.Columns.Count - 1
                pNomColonne = pDataTable.Columns(pCpt).ColumnName
                Dim pNoAdd As Boolean
                Dim pNomClef As String
                ' A local declared inside a VB loop keeps its value between iterations, so this
                ' flag must be reset for each column.
                pNoAdd = False
                For Each pNomClef In pPrimaryKey
                    If pNomClef.Trim.ToUpper = pNomColonne.Trim.ToUpper Then
                        pNoAdd = True
                        Exit For
                    End If
                Next
                If pNoAdd = False Then
                    pChampsNom.Add(pNomColonne)
                End If
            Next
            pSQL = GENCODE_CommandSQL_UpdateCommande(pChampsNom, pPrimaryKey, pDataTable.TableName, pTypeBase)
            pChampsNom = Nothing
            pPrimaryKey = Nothing

            Return pSQL
        End Function

        ''' <summary>
        ''' Retourne la commande SQL UPDATE d'un dataset
        ''' </summary>
        ''' <param name="pDataSet">Le dataset</param>
        ''' <returns>String</returns>
        ''' <remarks>Seulement la première table</remarks>
        Public Function GENCODE_CommandSQL_UpdateCommande(ByVal pDataSet As DataSet, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
            ' Uses only the first table, and a DataSet with no tables makes Tables(0) throw.
            Return GENCODE_CommandSQL_UpdateCommande(pDataSet.Tables(0), pTypeBase)
        End Function
        ''' <summary>
        ''' Retourne la commande SQL UPDATE d'une table d'un dataset
        ''' </summary>
        ''' <param name="pDataSet">Le dataset</param>
        ''' <param name="pIndex">Le numéro de la table qu'on veut retourner</param>
        ''' <returns>String</returns>
        Public Function GENCODE_CommandSQL_UpdateCommande(ByVal pDataSet As DataSet, ByVal pIndex As Integer, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
            Return GENCODE_CommandSQL_UpdateCommande(pDataSet.Tables(pIndex), pTypeBase)
        End Function

        ''' <summary>
        ''' Builds positional "= ?" placeholders, so parameters must be bound in SET column order
        ''' first, then in key order. Both collections are only read, even though they are passed
        ''' ByRef.
        ''' </summary>
        Function GENCODE_CommandSQL_UpdateCommande(ByRef pChamps As Collection, ByRef pPrimaryKey As Collection, ByVal pTable As String, ByVal pTypeBase As ModgenBD.EnumTypeBaseDonne) As String
            Dim pFirst As Boolean = True
            Dim pNomPrimaryKey As String
            Dim pNomChamps, pNomChampsPrimaryKey, pSQLCmd As String
            Dim pChamp As String

            pFirst = True

            For Each pChamp In pChamps
                If pFirst = False Then pNomChamps &= ","
                pNomChamps &= RObjectDBEntoure(pChamp, pTypeBase) & " = ? "
                pFirst = False
            Next

            pFirst = True
            ' With no key the WHERE text stays empty, and the test below then returns an empty
            ' string instead of an UPDATE statement.
            If pPrimaryKey Is Nothing OrElse pPrimaryKey.Count = 0 Then
                'Erreur
            Else
                For Each pNomPrimaryKey In pPrimaryKey
                    If pFirst = False Then pNomChampsPrimaryKey &= " AND "
                    pNomChampsPrimaryKey &= RObjectDBEntoure(pNomPrimaryKey, pTypeBase) & " = ? "
                    pFirst = False
                Next
            End If

            If pPrimaryKey Is Nothing OrElse pPrimaryKey.Count = 0 Then
                pSQLCmd = ""
            Else
                pSQLCmd = "UPDATE " & RObjectDBEntoure(pTable, pTypeBase) & " SET " & pNomChamps & " WHERE (" & pNomChampsPrimaryKey & ")"
            End If
            Return pSQLCmd
        End Function
    End Module
End Namespace
