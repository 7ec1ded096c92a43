' Provides the data-access and display layer for the [TBL_PK] table and its columns ID, Libelle
' and Description. It turns eTBL_PK values into bracketed column names, display headers and SQL
' value kinds, then concatenates INSERT, UPDATE, DELETE and SELECT text that runs through
' clBaseDonne. Writes go through Ajouter, Modifier, Update and Supprimer, and the clOptions object
' drives their optional length checks and last-row reloads. Every Affiche and AfficheID overload
' appends the instance's clWhere and clOrderBy Sql() only when Activer is True and the collection
' has entries, so filters set before a call shape every later query. The nested clDataGridOption
' class keeps Shared grid settings and the Shared table that Affiche(DataGrid) fills, so
' AppliqueStyle and its Update must follow a DataGrid load.
Imports pStructure.nsBDStructure.nsStructure
Imports pStructure.nsBDStructure.nsFunction
Imports pStructure.nsBDStructure.Tables
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace nsClass

''' <summary>
''' Each instance carries its own options, filter, column-list and sort objects plus the last added
''' and modified rows. The New initialisers on the fields mean none of them is Nothing until a
''' property setter replaces it.
''' </summary>
Public Class zClass_TBL_PK


    ''' <summary>
    ''' Ajouter reloads this row through zLoad with the inserted ID when
    ''' clOptions.MAJ_DernierAjouter is on; otherwise it keeps whatever row it last held.
    ''' </summary>
    Private mvarDernierAjouter As New TBL_PK_Ligne 'variable locale pour conserver la valeur
    ''' <summary>
    ''' Modifier reloads this row through zLoad with the modified ID, but only when
    ''' clOptions.MAJ_DernierModifier is on.
    ''' </summary>
    Private mvarDernierModifier As New TBL_PK_Ligne 'variable locale pour conserver la valeur
    ''' <summary>
    ''' Ajouter and Modifier read VerifieTailleChamps and the two MAJ_ flags from this object on
    ''' every call.
    ''' </summary>
    Private mvarclOptions As New zClassOptionDeClass 'variable locale pour conserver la valeur
    ''' <summary>
    ''' Filter collection whose Sql() text every display overload appends after the FROM clause, as
    ''' long as Activer is True and Count() is above zero.
    ''' </summary>
    Private mvarclWhere As New zzCol_TBL_PK_PWhere 'variable locale pour conserver la valeur
    ''' <summary>
    ''' Column list used by the Affiche overloads that take no field arguments; its Sql result opens
    ''' the query, and the filter and sort are appended straight after it.
    ''' </summary>
    Private mvarclSelect As New zzCol_TBL_PK_PSelect 'variable locale pour conserver la valeur
    ''' <summary>
    ''' Sort collection, appended last after two spaces, under the same Activer and Count() test as
    ''' the filter.
    ''' </summary>
    Private mvarclOrderBy As New zzCol_TBL_PK_POrderBy 'variable locale pour conserver la valeur


    ''' <summary>
    ''' EnumToNomAffiche and AppliqueStyle read header, width and style settings from
    ''' TBL_PK.Colonnes in the Tables module, not from this field, and this class never assigns it.
    ''' </summary>
    Public Colonnes As nsDivers.zzStrAlias_TBL_PK


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Maps a field to its bracketed column name for SQL text. A value outside the three listed
    ''' cases, such as Aucun, matches no Case and the function returns Nothing.
    ''' </summary>
    Public Function EnumToString(ByVal pEnum As eTBL_PK) As String
        Select Case pEnum
            Case eTBL_PK.ID : EnumToString = "[ID]"
            Case eTBL_PK.Libelle : EnumToString = "[Libelle]"
            Case eTBL_PK.Description : EnumToString = "[Description]"
        End Select
    End Function

    ''' <summary>
    ''' Gives the column header for list views and grids: the HeaderText set on TBL_PK.Colonnes when
    ''' it is not empty, else the bare column name without brackets. For example, Libelle with
    ''' HeaderText "Nom" yields "Nom", and with an empty or Nothing HeaderText yields "Libelle",
    ''' since VB compares Nothing equal to "".
    ''' </summary>
    Public Function EnumToNomAffiche(ByVal pEnum As eTBL_PK) As String
        Select Case pEnum
            Case eTBL_PK.ID : If TBL_PK.Colonnes.ID.HeaderText = "" Then EnumToNomAffiche = "ID" Else EnumToNomAffiche = TBL_PK.Colonnes.ID.HeaderText
            Case eTBL_PK.Libelle : If TBL_PK.Colonnes.Libelle.HeaderText = "" Then EnumToNomAffiche = "Libelle" Else EnumToNomAffiche = TBL_PK.Colonnes.Libelle.HeaderText
            Case eTBL_PK.Description : If TBL_PK.Colonnes.Description.HeaderText = "" Then EnumToNomAffiche = "Description" Else EnumToNomAffiche = TBL_PK.Colonnes.Description.HeaderText
        End Select
    End Function

    ''' <summary>
    ''' Tells Update how to format a value: ID is written as a bare number, and Libelle and
    ''' Description as quoted strings. Any other field returns the zero value of EnumTypeDonnerSQL.
    ''' </summary>
    Public Function EnumToTypeDonne(ByVal pEnum As eTBL_PK) As EnumTypeDonnerSQL
        Select Case pEnum
            Case eTBL_PK.ID : EnumToTypeDonne = EnumTypeDonnerSQL.Numeric_SansPoint
            Case eTBL_PK.Libelle : EnumToTypeDonne = EnumTypeDonnerSQL.Chaine_Cote
            Case eTBL_PK.Description : EnumToTypeDonne = EnumTypeDonnerSQL.Chaine_Cote

        End Select
    End Function

    ''' <summary>
    ''' The shorter overloads pad the unused pairs with eTBL_PK.Aucun and Nothing. The three-pair
    ''' version skips those pairs entirely, so their values are never converted.
    ''' </summary>
    Public Overloads Function Update(ByVal pChamps1 As eTBL_PK, ByVal pValeur1 As Object, ByVal pWhere As String) As String
        Update = Update(pChamps1, pValeur1, eTBL_PK.Aucun, Nothing, eTBL_PK.Aucun, Nothing, pWhere)
    End Function
    Public Overloads Function Update(ByVal pChamps1 As eTBL_PK, ByVal pValeur1 As Object, ByVal pChamps2 As eTBL_PK, ByVal pValeur2 As Object, ByVal pWhere As String) As String
        Update = Update(pChamps1, pValeur1, pChamps2, pValeur2, eTBL_PK.Aucun, Nothing, pWhere)
    End Function

    ''' <summary>
    ''' Builds and runs an UPDATE of up to three columns of [TBL_PK] and returns its text. Example:
    ''' Update(Libelle, "A", ID, 7, "[Description] = 'x'") gives Update [TBL_PK] set [Libelle] = 'a'
    ''' ,[ID] = n  Where [Description] = 'x', with a the RCote of "A" and n the RPoint of "7". The
    ''' double space before Where comes from the trailing space of the last fragment.
    ''' </summary>
    Public Overloads Function Update(ByVal pChamps1 As eTBL_PK, ByVal pValeur1 As Object, ByVal pChamps2 As eTBL_PK, ByVal pValeur2 As Object, ByVal pChamps3 As eTBL_PK, ByVal pValeur3 As Object, ByVal pWhere As String) As String
        Dim vContrucChampValeur1, vContrucChampValeur2, vContrucChampValeur3 As String
        Dim PremierElement As Boolean = True

        ' Each present pair is formatted by the kind EnumToTypeDonne reports. Strings go through
        ' RCote inside single quotes, dates through DateA between # signs, and numbers through
        ' RPoint with no quotes; every fragment ends with a space.
        If pChamps1 <> eTBL_PK.Aucun Then
            Select Case EnumToTypeDonne(pChamps1)
                Case EnumTypeDonnerSQL.Chaine_Cote
                    vContrucChampValeur1 = EnumToString(pChamps1) & " = '" & RCote(CStr(pValeur1)) & "' "
                Case EnumTypeDonnerSQL.Date_Diese
                    vContrucChampValeur1 = EnumToString(pChamps1) & " = #" & DateA(CDate(pValeur1)) & "# "
                Case EnumTypeDonnerSQL.Numeric_Point
                    vContrucChampValeur1 = EnumToString(pChamps1) & " = " & RPoint(CStr(pValeur1)) & " "
                Case EnumTypeDonnerSQL.Numeric_SansPoint
                    vContrucChampValeur1 = EnumToString(pChamps1) & " = " & RPoint(CStr(pValeur1)) & " "
            End Select
        End If

        If pChamps2 <> eTBL_PK.Aucun Then
            Select Case EnumToTypeDonne(pChamps2)
                Case EnumTypeDonnerSQL.Chaine_Cote
                    vContrucChampValeur2 = EnumToString(pChamps2) & " = '" & RCote(CStr(pValeur2)) & "' "
                Case EnumTypeDonnerSQL.Date_Diese
                    vContrucChampValeur2 = EnumToString(pChamps2) & " = #" & DateA(CDate(pValeur2)) & "# "
                Case EnumTypeDonnerSQL.Numeric_Point
                    vContrucChampValeur2 = EnumToString(pChamps2) & " = " & RPoint(CStr(pValeur2)) & " "
                Case EnumTypeDonnerSQL.Numeric_SansPoint
                    vContrucChampValeur2 = EnumToString(pChamps2) & " = " & RPoint(CStr(pValeur2)) & " "
            End Select
        End If

        If pChamps3 <> eTBL_PK.Aucun Then
            Select Case EnumToTypeDonne(pChamps3)
                Case EnumTypeDonnerSQL.Chaine_Cote
                    vContrucChampValeur3 = EnumToString(pChamps3) & " = '" & RCote(CStr(pValeur3)) & "' "
                Case EnumTypeDonnerSQL.Date_Diese
                    vContrucChampValeur3 = EnumToString(pChamps3) & " = #" & DateA(CDate(pValeur3)) & "# "
                Case EnumTypeDonnerSQL.Numeric_Point
                    vContrucChampValeur3 = EnumToString(pChamps3) & " = " & RPoint(CStr(pValeur3)) & " "
                Case EnumTypeDonnerSQL.Numeric_SansPoint
                    vContrucChampValeur3 = EnumToString(pChamps3) & " = " & RPoint(CStr(pValeur3)) & " "
            End Select
        End If

        ' Fragments are appended in pair order. PremierElement puts a comma only before
        ' assignments after the first one present, so Update(Aucun, x, Description, y, w) starts
        ' directly with [Description] and has no leading comma.
        Dim vSQL As String = "Update [TBL_PK] set "

        If pChamps1 <> eTBL_PK.Aucun Then
            If PremierElement Then
                vSQL = vSQL & vContrucChampValeur1
                PremierElement = False
            Else
                vSQL = vSQL & "," & vContrucChampValeur1
            End If
        End If

        If pChamps2 <> eTBL_PK.Aucun Then
            If PremierElement Then
                vSQL = vSQL & vContrucChampValeur2
                PremierElement = False
            Else
                vSQL = vSQL & "," & vContrucChampValeur2
            End If
        End If

        If pChamps3 <> eTBL_PK.Aucun Then
            If PremierElement Then
                vSQL = vSQL & vContrucChampValeur3
                PremierElement = False
            Else
                vSQL = vSQL & "," & vContrucChampValeur3
            End If
        End If

        ' pWhere is appended verbatim after the Where keyword, so callers pass only the condition,
        ' for example "[ID] = 3". When all three fields are Aucun, no assignment is appended and
        ' the text goes straight from set to Where.
        vSQL = vSQL & " Where " & pWhere

        ' The statement is executed first, and the same text is then handed back as the result.
        clBaseDonne.Execute(vSQL)

        Update = vSQL
    End Function


    ''' <summary>
    ''' Inserts one full row with a caller-chosen ID. AjouterID obtains a key from IDSuivant and
    ''' then calls this method.
    ''' </summary>
    Public Function Ajouter(ByVal pID As Long, ByVal pLibelle As String, ByVal pDescription As String) As String
        If clOptions.VerifieTailleChamps Then
            ' With VerifieTailleChamps on, a value over 50 characters shows an OK/Cancel prompt.
            ' OK cuts it to the first 50 characters, Cancel keeps the full text, and the insert
            ' runs either way. For example, a 62-character Libelle becomes its first 50 characters
            ' after OK.
            If Len(pLibelle) > 50 Then If MsgBox("Depasement Capasiter [Libelle] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pLibelle) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pLibelle, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pLibelle = Left(pLibelle, 50)
            If Len(pDescription) > 50 Then If MsgBox("Depasement Capasiter [Description] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pDescription) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pDescription, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pDescription = Left(pDescription, 50)
        End If


        ' The column order in the Insert matches the Values order: ID formatted by RPoint after
        ' CStr, then both strings wrapped by RCote inside single quotes.
        Dim sSQL As String = "Insert Into [TBL_PK]([ID],[Libelle],[Description])" & " Values (" & RPoint(CStr(pID)) & ",'" & RCote(pLibelle) & "','" & RCote(pDescription) & "')"

        clBaseDonne.Execute(sSQL)

        ' The reload runs only after Execute returns, and zLoad receives the same pID that was
        ' just inserted.
        If clOptions.MAJ_DernierAjouter Then
            DernierAjouter.zLoad(pID)
        End If
    End Function

    ''' <summary>
    ''' Rewrites Libelle and Description of the row whose [ID] equals pID, after the same
    ''' 50-character prompts as Ajouter. When no row has that ID, the UPDATE matches nothing.
    ''' </summary>
    Public Function Modifier(ByVal pID As Long, ByVal pLibelle As String, ByVal pDescription As String) As String
        If clOptions.VerifieTailleChamps Then
            If Len(pLibelle) > 50 Then If MsgBox("Depasement Capasiter [Libelle] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pLibelle) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pLibelle, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pLibelle = Left(pLibelle, 50)
            If Len(pDescription) > 50 Then If MsgBox("Depasement Capasiter [Description] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pDescription) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pDescription, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pDescription = Left(pDescription, 50)
        End If
        ' Only Libelle and Description are set. [ID] only locates the row and is never changed
        ' here, so changing a key needs Update or a delete and re-insert.
        clBaseDonne.Execute("Update [TBL_PK] set " & " [Libelle] = '" & RCote(pLibelle) & "',[Description] = '" & RCote(pDescription) & "' Where " & "[ID] = " & RPoint(CStr(pID)) & "")

        ' The reload runs after the UPDATE and uses the same pID that located the row.
        If clOptions.MAJ_DernierModifier Then
            DernierModifier.zLoad(pID)
        End If
    End Function

    ''' <summary>
    ''' Deletes the rows matching every argument supplied, joined with and; an argument left as
    ''' Nothing adds no condition. Example: Supprimer(pID:=5, pDescription:="old") builds [ID] = r
    ''' and [Description] = 'd', with r the RPoint of "5" and d the RCote of "old", then runs DELETE
    ''' FROM [TBL_PK] WHERE (...).
    ''' </summary>
    Public Function Supprimer(Optional ByVal pID As Object = Nothing, Optional ByVal pLibelle As Object = Nothing, Optional ByVal pDescription As Object = Nothing) As String
        Dim vWhere As String
        Dim vPremier As Boolean = True
        ' CLng runs on pID before any SQL is executed, so a value that cannot convert to Long
        ' throws and nothing is deleted.
        If pID IsNot Nothing Then
            If vPremier Then
                vWhere = "[ID] = " & RPoint(CStr(CLng(pID))) & ""
            Else
                vWhere = vWhere & " and [ID] = " & RPoint(CStr(CLng(pID))) & ""
            End If
            vPremier = False
        End If
        If pLibelle IsNot Nothing Then
            If vPremier Then
                vWhere = "[Libelle] = '" & RCote(CStr(pLibelle)) & "'"
            Else
                vWhere = vWhere & " and [Libelle] = '" & RCote(CStr(pLibelle)) & "'"
            End If
            vPremier = False
        End If
        If pDescription IsNot Nothing Then
            If vPremier Then
                vWhere = "[Description] = '" & RCote(CStr(pDescription)) & "'"
            Else
                vWhere = vWhere & " and [Description] = '" & RCote(CStr(pDescription)) & "'"
            End If
            vPremier = False
        End If

        ' With no argument given, vWhere is still Nothing, which VB string comparison treats as
        ' equal to "". The unfiltered statement then runs and removes every row of [TBL_PK].
        If vWhere = "" Then
            clBaseDonne.Execute("DELETE FROM [TBL_PK]")
        Else
            clBaseDonne.Execute("DELETE FROM [TBL_PK] WHERE (" & vWhere & ")")
        End If

    End Function

    ''' <summary>
    ''' Returns the text that clBaseDonne.ChercheMaxPlus1 gives for column [ID] of table [TBL_PK].
    ''' </summary>
    Public Function IDSuivant() As String

        IDSuivant = clBaseDonne.ChercheMaxPlus1("[TBL_PK]", "[ID]")


    End Function
    ''' <summary>
    ''' Converts the IDSuivant text with CLng for Ajouter and returns that same text, so the caller
    ''' gets the key of the row just inserted. A non-numeric IDSuivant result makes CLng throw
    ''' before the insert.
    ''' </summary>
    Public Function AjouterID(ByVal pLibelle As String, ByVal pDescription As String) As String
        Dim MajPk As String = IDSuivant()
        Ajouter(CLng(MajPk), pLibelle, pDescription)
        AjouterID = MajPk

    End Function

    'Affiche Combo
    Public Overloads Function Affiche(ByRef pCombo As ComboBox)
        Dim vSQL As String

        ' Nothing is queried or loaded unless clSelect holds at least one entry. Its Sql(True)
        ' text opens the query, and the filter and sort follow.
        If clSelect.Count() > 0 Then
            vSQL = clSelect.Sql(True)

            If clWhere.Activer = True And clWhere.Count() > 0 Then vSQL = vSQL & " " & clWhere.Sql()
            If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then vSQL = vSQL & "  " & clOrderBy.Sql()

            clBaseDonne.Affiche(vSQL, pCombo)
        End If
    End Function
    ''' <summary>
    ''' Loads one column of [TBL_PK] into the combo, with the name wrapped by RObjectDBEntoure for
    ''' TypeBase. A pChamps of zero or below skips the query, and the combo is not passed to
    ''' clBaseDonne.
    ''' </summary>
    Public Overloads Function Affiche(ByRef pCombo As ComboBox, ByVal pChamps As eTBL_PK)

        Dim vSQL As String

        If pChamps > 0 Then
            vSQL = vSQL & "Select " & RObjectDBEntoure(EnumToString(pChamps), TypeBase) & " From [TBL_PK]"

            If clWhere.Activer = True And clWhere.Count() > 0 Then vSQL = vSQL & " " & clWhere.Sql()
            If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then vSQL = vSQL & "  " & clOrderBy.Sql()

            clBaseDonne.Affiche(vSQL, pCombo)
        Else

        End If
    End Function
    ''' <summary>
    ''' Adds pClef as a second selected column when it is above zero, and hands back the Hashtable
    ''' that clBaseDonne.Affiche returns. When pChamps is zero or below, no query runs and the
    ''' result is Nothing.
    ''' </summary>
    Public Overloads Function Affiche(ByRef pCombo As ComboBox, ByVal pChamps As eTBL_PK, ByVal pClef As eTBL_PK) As System.Collections.Hashtable

        Dim vSQL As String

        If pChamps > 0 Then
            vSQL = vSQL & "Select " & RObjectDBEntoure(EnumToString(pChamps), TypeBase) & ""
            If pClef > 0 Then vSQL = vSQL & "," & RObjectDBEntoure(EnumToString(pClef), TypeBase)
            vSQL = vSQL & " From [TBL_PK]"

            If clWhere.Activer = True And clWhere.Count() > 0 Then vSQL = vSQL & " " & clWhere.Sql()
            If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then vSQL = vSQL & "  " & clOrderBy.Sql()

            Affiche = clBaseDonne.Affiche(vSQL, pCombo)
        Else

        End If
    End Function

    'Affiche ListBox
    Public Overloads Function Affiche(ByRef pList As ListBox)
        Dim vSQL As String

        ' Same flow as the first combo overload: clSelect must hold entries, and Sql(True) opens
        ' the query.
        If clSelect.Count() > 0 Then
            vSQL = clSelect.Sql(True)

            If clWhere.Activer = True And clWhere.Count() > 0 Then vSQL = vSQL & " " & clWhere.Sql()
            If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then vSQL = vSQL & "  " & clOrderBy.Sql()

            clBaseDonne.Affiche(vSQL, pList)
        End If
    End Function

    'Affiche ListView
    Public Overloads Function Affiche(ByRef pListeView As ListView, ByVal Colonne1 As eTBL_PK, ByVal Colonne2 As eTBL_PK, ByVal Colonne3 As eTBL_PK) As String
        ' vColumn collects the header texts joined with "|", in the same order as the selected
        ' columns; vPremier keeps the separator off the first entry. Example: Libelle, Aucun,
        ' Description with no header text set give "Libelle|Description".
        Dim vColumn As String
        Dim vPremier As Boolean = True

        Dim vSQL As String
        ' The SQL column list follows the same vPremier rule as the header list, with commas
        ' instead of "|", so query columns and header texts stay in matching positions.
        vSQL = vSQL & "Select "
        If Colonne1 > 0 Then
            If vPremier Then
                vPremier = False
                vSQL = vSQL & RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                vColumn = vColumn & EnumToNomAffiche(Colonne1) & ""
            Else
                vSQL = vSQL & "," & RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                vColumn = vColumn & "|" & EnumToNomAffiche(Colonne1)
            End If
        End If

        If Colonne2 > 0 Then
            If vPremier Then
                vPremier = False
                vSQL = vSQL & RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                vColumn = vColumn & EnumToNomAffiche(Colonne2) & ""
            Else
                vSQL = vSQL & "," & RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                vColumn = vColumn & "|" & EnumToNomAffiche(Colonne2)
            End If
        End If

        If Colonne3 > 0 Then
            If vPremier Then
                vPremier = False
                vSQL = vSQL & RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                vColumn = vColumn & EnumToNomAffiche(Colonne3) & ""
            Else
                vSQL = vSQL & "," & RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                vColumn = vColumn & "|" & EnumToNomAffiche(Colonne3)
            End If
        End If
        vSQL = vSQL & " From [TBL_PK]"

        If clWhere.Activer = True And clWhere.Count() > 0 Then vSQL = vSQL & "  " & clWhere.Sql()

        If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then vSQL = vSQL & "  " & clOrderBy.Sql()

        ' The header list is passed with True here, whereas the clSelect-based overload passes
        ' False and an empty header string. The SQL that filled the view is returned.
        clBaseDonne.Affiche(vSQL, pListeView, True, vColumn)

        Affiche = vSQL

    End Function
    ''' <summary>
    ''' The one- and two-column forms fill the remaining slots with eTBL_PK.Aucun and return the SQL
    ''' the three-column version built.
    ''' </summary>
    Public Overloads Function Affiche(ByRef pListeView As ListView, ByVal Colonne1 As eTBL_PK) As String
        Return Affiche(pListeView, Colonne1, eTBL_PK.Aucun, eTBL_PK.Aucun)
    End Function
    Public Overloads Function Affiche(ByRef pListeView As ListView, ByVal Colonne1 As eTBL_PK, ByVal Colonne2 As eTBL_PK) As String
        Return Affiche(pListeView, Colonne1, Colonne2, eTBL_PK.Aucun)
    End Function

    ''' <summary>
    ''' The SQL is built from clSelect.Sql(False) before the Count() check, but the view is only
    ''' filled when clSelect has entries.
    ''' </summary>
    Public Overloads Function Affiche(ByRef pListeView As ListView) As Object
        Dim vSQL As String

        vSQL = clSelect.Sql(False)

        If clWhere.Activer = True And clWhere.Count() > 0 Then vSQL = vSQL & " " & clWhere.Sql()
        If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then vSQL = vSQL & "  " & clOrderBy.Sql()

        If clSelect.Count() > 0 Then clBaseDonne.Affiche(vSQL, pListeView, False, "")
    End Function

    ''' <summary>
    ''' Loads up to three chosen columns into the DataGrid through the shared clDataGridOption table
    ''' and returns the SQL. The grid's header texts are set by AppliqueStyle through
    ''' EnumToNomAffiche when styling runs.
    ''' </summary>
    Public Overloads Function Affiche(ByRef pDataGrid As DataGrid, ByVal Colonne1 As eTBL_PK, ByVal Colonne2 As eTBL_PK, ByVal Colonne3 As eTBL_PK) As String

        Dim vColumn As String
        Dim vPremier As Boolean = True

        Dim vSQL As String
        vSQL = vSQL & "Select "
        ' With AutoAddPKey, [ID] is selected first and vPremier is cleared. Every chosen column
        ' then gets a leading comma, and the key stays at index 0 for the hiding step.
        If clDataGridOption.AutoAddPKey = True Then
            vPremier = False
            vSQL = vSQL & "[ID]"
        End If
        If Colonne1 > 0 Then
            If vPremier Then
                vPremier = False
                vSQL = vSQL & RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                vColumn = vColumn & EnumToNomAffiche(Colonne1) & ""
            Else
                vSQL = vSQL & "," & RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                vColumn = vColumn & "|" & EnumToNomAffiche(Colonne1)
            End If
        End If

        If Colonne2 > 0 Then
            If vPremier Then
                vPremier = False
                vSQL = vSQL & RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                vColumn = vColumn & EnumToNomAffiche(Colonne2) & ""
            Else
                vSQL = vSQL & "," & RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                vColumn = vColumn & "|" & EnumToNomAffiche(Colonne2)
            End If
        End If

        If Colonne3 > 0 Then
            If vPremier Then
                vPremier = False
                vSQL = vSQL & RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                vColumn = vColumn & EnumToNomAffiche(Colonne3) & ""
            Else
                vSQL = vSQL & "," & RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                vColumn = vColumn & "|" & EnumToNomAffiche(Colonne3)
            End If
        End If
        vSQL = vSQL & " From [TBL_PK]"

        If clWhere.Activer = True And clWhere.Count() > 0 Then vSQL = vSQL & "  " & clWhere.Sql()

        If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then vSQL = vSQL & "  " & clOrderBy.Sql()

        ' Results go into the Shared lDataTable_DataGrid, replacing whatever an earlier call on
        ' any instance left there. AppliqueStyle and clDataGridOption.Update both read this table.
        clDataGridOption.lDataTable_DataGrid.Enregistrement(clBaseDonne.BaseDonne, vSQL, False, False, False)

        ' Hiding column 0 relies on [ID] having been selected first above. The key stays in the
        ' DataTable, but the grid does not display it.
        If clDataGridOption.AutoAddPKey = True Then
            clDataGridOption.lDataTable_DataGrid.lDataTable.Columns(0).ColumnMapping = System.Data.MappingType.Hidden
        End If

        ' The grid is bound to the shared table before DataGrid_Access receives the Shared
        ' AllowDelete, AllowEdit and AllowNew flags, which all default to False.
        pDataGrid.DataSource = clDataGridOption.lDataTable_DataGrid.lDataTable
        DataGrid_Access(pDataGrid, clDataGridOption.AllowDelete, clDataGridOption.AllowEdit, clDataGridOption.AllowNew)

        ' Styling is opt-in through AppliqueStyleInAffiche and runs last, once the table is
        ' loaded, because AppliqueStyle walks that table's columns.
        If clDataGridOption.AppliqueStyleInAffiche Then clDataGridOption.AppliqueStyle(pDataGrid)

        Return vSQL
    End Function
    Public Overloads Function Affiche(ByRef pDataGrid As DataGrid, ByVal Colonne1 As eTBL_PK) As String
        Return Affiche(pDataGrid, Colonne1, eTBL_PK.Aucun, eTBL_PK.Aucun)
    End Function
    Public Overloads Function Affiche(ByRef pDataGrid As DataGrid, ByVal Colonne1 As eTBL_PK, ByVal Colonne2 As eTBL_PK) As String
        Return Affiche(pDataGrid, Colonne1, Colonne2, eTBL_PK.Aucun)
    End Function

    'Affiche DATASET
    Public Overloads Function AfficheID(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As eTBL_PK) As System.Data.DataTable
        ' Uses ID as the value column when no key field is given.
        AfficheID = AfficheID(pCombo, pChamps, eTBL_PK.ID)
    End Function

    ''' <summary>
    ''' Fills the combo from a query that selects the key first and the display column second.
    ''' DisplayMember and ValueMember are set from RObjectDBEntoureNO applied to the wrapped names.
    ''' </summary>
    Public Overloads Function AfficheID(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As eTBL_PK, ByVal pPKEY As eTBL_PK) As System.Data.DataTable

        Dim vNomCommun As String = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pChamps), TypeBase)
        Dim vNomPkey As String = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pPKEY), TypeBase)

        Dim strSQL As String
        Dim cDS As nsBDStructure.nsFunction.Struct_BD_DataTable
        ' When pChamps is zero or below, no query runs, the combo is left as it was, and Nothing
        ' is returned.
        If pChamps > 0 Then
            strSQL = strSQL & "Select " & vNomPkey & "," & vNomCommun & " From [TBL_PK]"

            If clWhere.Activer = True And clWhere.Count() > 0 Then strSQL = strSQL & " " & clWhere.Sql()
            If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then strSQL = strSQL & "  " & clOrderBy.Sql()

            ' This local cDS loads with all three flags True, whereas the string overload and the
            ' DataGrid load pass False.
            cDS.Enregistrement(clBaseDonne.BaseDonne, strSQL, True, True, True)
            pCombo.DisplayMember = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(vNomCommun, TypeBase)
            pCombo.ValueMember = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(vNomPkey, TypeBase)

            ' The DataTable reference is taken before cDS.Destruct, and that reference is what the
            ' combo binds to and what the function returns.
            Dim dt As DataTable = cDS.lDataTable
            cDS.Destruct()
            pCombo.DataSource = dt
            Return dt
        End If
    End Function

    ''' <summary>
    ''' pChamps is inserted as raw SQL text and aliased as ChampsConcatener_ComboBox, which becomes
    ''' the DisplayMember. For example, pChamps "[Libelle] &amp; ' - ' &amp; [Description]" gives
    ''' Select, the wrapped key, a comma, then [Libelle] &amp; ' - ' &amp; [Description] as
    ''' ChampsConcatener_ComboBox From [TBL_PK], plus any filter and sort.
    ''' </summary>
    Public Overloads Function AfficheID(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As String, ByVal pPKEY As eTBL_PK) As System.Data.DataTable

        Dim vNomChamps As String = "ChampsConcatener_ComboBox"
        Dim vNomCommun As String = pChamps & " as " & vNomChamps
        Dim vNomPkey As String = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pPKEY), TypeBase)

        Dim strSQL As String
        Dim cDS As nsBDStructure.nsFunction.Struct_BD_DataTable
        ' An empty or Nothing pChamps skips the query, leaves the combo unchanged and returns
        ' Nothing.
        If pChamps <> "" Then
            strSQL = strSQL & "Select " & vNomPkey & "," & vNomCommun & " From [TBL_PK]"

            If clWhere.Activer = True And clWhere.Count() > 0 Then strSQL = strSQL & " " & clWhere.Sql()
            If clOrderBy.Activer = True And clOrderBy.Count() > 0 Then strSQL = strSQL & "  " & clOrderBy.Sql()

            cDS.Enregistrement(clBaseDonne.BaseDonne, strSQL, False, False, False)
            pCombo.DisplayMember = vNomChamps
            pCombo.ValueMember = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(vNomPkey, TypeBase)

            Dim dt As DataTable = cDS.lDataTable
            cDS.Destruct()
            pCombo.DataSource = dt
            Return dt
        End If
    End Function

    'ValeurChamps
    Public Function Valeur(ByVal pChamps As eTBL_PK, ByVal pWhere As String)

        ' The column comes straight from EnumToString without RObjectDBEntoure, and pWhere is
        ' required, placed after where as given. The single result comes from clBaseDonne.Valeur,
        ' called with Nothing, "" and True.
        Dim vSQL As String = "Select " & EnumToString(pChamps) & " From [TBL_PK] where " & pWhere
        Return clBaseDonne.Valeur(vSQL, Nothing, "", True)

    End Function

    'Option De ClasseM
    Public Property clOptions() As zClassOptionDeClass
        Get
            clOptions = mvarclOptions
        End Get
        Set(ByVal Value As zClassOptionDeClass)
            ' A replacement options object takes effect on the next Ajouter or Modifier call,
            ' since both read clOptions each time.
            mvarclOptions = Value
        End Set
    End Property


    ''' <summary>
    ''' zLoad is called on whatever object this property holds, so assigning a new row here directs
    ''' later reloads from Ajouter into that object.
    ''' </summary>
    Public Property DernierAjouter() As TBL_PK_Ligne
        Get
            DernierAjouter = mvarDernierAjouter
        End Get
        Set(ByVal value As TBL_PK_Ligne)
            mvarDernierAjouter = value
        End Set
    End Property
    Public Property DernierModifier() As TBL_PK_Ligne
        Get
            DernierModifier = mvarDernierModifier
        End Get
        Set(ByVal value As TBL_PK_Ligne)
            mvarDernierModifier = value
        End Set
    End Property

    'SQL OPTION CLASS
    Public Property clWhere() As zzCol_TBL_PK_PWhere
        Get
            clWhere = mvarclWhere
        End Get
        Set(ByVal Value As zzCol_TBL_PK_PWhere)
            ' A replacement filter collection is used by every display overload from the next call
            ' on; the same holds for the clSelect and clOrderBy setters.
            mvarclWhere = Value
        End Set
    End Property
    Public Property clSelect() As zzCol_TBL_PK_PSelect
        Get
            clSelect = mvarclSelect
        End Get
        Set(ByVal Value As zzCol_TBL_PK_PSelect)
            mvarclSelect = Value
        End Set
    End Property
    Public Property clOrderBy() As zzCol_TBL_PK_POrderBy
        Get
            clOrderBy = mvarclOrderBy
        End Get
        Set(ByVal Value As zzCol_TBL_PK_POrderBy)
            mvarclOrderBy = Value
        End Set
    End Property

    ''' <summary>
    ''' All members are Shared, so these settings and the loaded table are common to every
    ''' zClass_TBL_PK instance and every grid. Loading a second grid replaces the table that Update
    ''' writes back.
    ''' </summary>
    Public Class clDataGridOption

        Public Shared AllowDelete As Boolean = False
        Public Shared AllowEdit As Boolean = False
        Public Shared AllowNew As Boolean = False
        ''' <summary>
        ''' With AutoAddPKey True by default, Affiche(DataGrid) selects [ID] first and hides it, and
        ''' AppliqueStyle leaves it out of the table style.
        ''' </summary>
        Public Shared AutoAddPKey As Boolean = True
        Public Shared AppliqueStyleInAffiche As Boolean = False

        ''' <summary>
        ''' Only Affiche(DataGrid) fills this table; AppliqueStyle and Update read it, so they need
        ''' that load to have run first.
        ''' </summary>
        Public Shared lDataTable_DataGrid As nsBDStructure.nsFunction.Struct_BD_DataTable

        ''' <summary>
        ''' Builds one DataGridTableStyle from the loaded table's column names and the per-column
        ''' settings in TBL_PK.Colonnes, then makes it the grid's only style. The column variables
        ''' are typed Object, so members such as AllowNull, TrueValue and Format are resolved at run
        ''' time on whichever column class was created.
        ''' </summary>
        Public Shared Function AppliqueStyle(ByRef pDataGrid As DataGrid)
            Dim vTableStyle As New DataGridTableStyle(False)
            Dim vIndex As Integer = 0

            Dim vColumn_ID As Object
            Dim vColumn_Libelle As Object
            Dim vColumn_Description As Object

            Dim vNomColumn As String

            Dim vInfoChamps As Struct_InfoChamps

            ' Columns are matched by lower-cased name, so ID, Id and id all take the ID branch.
            ' Names other than id, libelle and description get no column style.
            For vIndex = 0 To lDataTable_DataGrid.lDataTable.Columns.Count - 1
                vNomColumn = lDataTable_DataGrid.lDataTable.Columns(vIndex).ColumnName.ToLower

                Select Case vNomColumn
                    Case "id"
                        ' The configured Style picks the column class: CheckBox gives a
                        ' DataGridBoolColumn, Combo a classDataGrid_ComboColumn over Valeurs,
                        ' DateTimePicker a classDataGrid_TimePickerColumn, and LinkLabel or Text a
                        ' plain DataGridTextBoxColumn.
                        Select Case nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Style
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                vColumn_ID = New DataGridBoolColumn()
                                vColumn_ID.AllowNull = False
                                vInfoChamps = nsBDStructure.nsStructure.ModStructure.InfoChamps("TBL_PK", "ID")
                                ' When InfoChamps reports a numeric field, the check box maps 0 to
                                ' unchecked and 1 to checked instead of using Boolean values.
                                If vInfoChamps.IsNumeric() Then
                                    vColumn_ID.FalseValue = 0
                                    vColumn_ID.TrueValue = 1
                                End If

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Combo
                                ' The Nothing test comes first, so Count is only read on an
                                ' existing list. Either case shows a notice, but the combo column
                                ' is still built, just with no values.
                                If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Valeurs Is Nothing Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_PK.Colonne.ID.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information) Else If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_PK.Colonne.ID.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                vColumn_ID = New classDataGrid_ComboColumn(nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Valeurs)

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                vColumn_ID = New classDataGrid_TimePickerColumn()

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                vColumn_ID = New DataGridTextBoxColumn()

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Text
                                vColumn_ID = New DataGridTextBoxColumn()

                        End Select

                        vColumn_ID.MappingName = "ID"
                        vColumn_ID.HeaderText = nsBDStructure.Tables.ModFunction.TBL_PK.EnumToNomAffiche(eTBL_PK.ID)
                        ' A Width of 0 means unset and falls back to 100 pixels; the same rule
                        ' applies to the other two columns.
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Width = 0 Then vColumn_ID.Width = 100 Else vColumn_ID.Width = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Width
                        vColumn_ID.ReadOnly = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.ReadOnly
                        ' The Else belongs to the inner format test. For any non-CheckBox style,
                        ' Format becomes the configured text or "", while a CheckBox column's
                        ' Format is left untouched.
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Style <> nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox Then If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Format <> "" Then vColumn_ID.Format = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Format Else vColumn_ID.Format = ""
                        vColumn_ID.Alignment = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.Alignment
                        ' Both branches copy the configured NullText; the first one turns a
                        ' Nothing value into an empty string.
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.NullText = "" Then vColumn_ID.NullText = "" Else vColumn_ID.NullText = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.ID.NullText

                        ' With AutoAddPKey on, the ID style is disposed rather than added, which
                        ' keeps the hidden key out of the table style as well.
                        If AutoAddPKey = False Then vTableStyle.GridColumnStyles.Add(vColumn_ID) Else vColumn_ID.Dispose()
                        vColumn_ID = Nothing

                    Case "libelle"
                        Select Case nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Style
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                vColumn_Libelle = New DataGridBoolColumn()
                                vColumn_Libelle.AllowNull = False
                                vInfoChamps = nsBDStructure.nsStructure.ModStructure.InfoChamps("TBL_PK", "Libelle")
                                If vInfoChamps.IsNumeric() Then
                                    vColumn_Libelle.FalseValue = 0
                                    vColumn_Libelle.TrueValue = 1
                                End If

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Combo
                                If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Valeurs Is Nothing Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_PK.Colonne.Libelle.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information) Else If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_PK.Colonne.Libelle.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                vColumn_Libelle = New classDataGrid_ComboColumn(nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Valeurs)

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                vColumn_Libelle = New classDataGrid_TimePickerColumn()
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                vColumn_Libelle = New DataGridTextBoxColumn()
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Text
                                vColumn_Libelle = New DataGridTextBoxColumn()

                        End Select

                        vColumn_Libelle.MappingName = "Libelle"
                        vColumn_Libelle.HeaderText = nsBDStructure.Tables.ModFunction.TBL_PK.EnumToNomAffiche(eTBL_PK.Libelle)
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Width = 0 Then vColumn_Libelle.Width = 100 Else vColumn_Libelle.Width = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Width
                        vColumn_Libelle.ReadOnly = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.ReadOnly
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Style <> nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox Then If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Format <> "" Then vColumn_Libelle.Format = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Format Else vColumn_Libelle.Format = ""
                        vColumn_Libelle.Alignment = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.Alignment
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.NullText = "" Then vColumn_Libelle.NullText = "" Else vColumn_Libelle.NullText = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Libelle.NullText

                        ' Unlike ID, the Libelle style is always added, whatever AutoAddPKey says;
                        ' Description follows the same steps.
                        vTableStyle.GridColumnStyles.Add(vColumn_Libelle)
                        vColumn_Libelle = Nothing

                    Case "description"
                        Select Case nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Style
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                vColumn_Description = New DataGridBoolColumn()
                                vColumn_Description.AllowNull = False
                                vInfoChamps = nsBDStructure.nsStructure.ModStructure.InfoChamps("TBL_PK", "Description")
                                If vInfoChamps.IsNumeric() Then
                                    vColumn_Description.FalseValue = 0
                                    vColumn_Description.TrueValue = 1
                                End If

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Combo
                                If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Valeurs Is Nothing Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_PK.Colonne.Description.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information) Else If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_PK.Colonne.Description.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                vColumn_Description = New classDataGrid_ComboColumn(nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Valeurs)

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                vColumn_Description = New classDataGrid_TimePickerColumn()
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                vColumn_Description = New DataGridTextBoxColumn()
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Text
                                vColumn_Description = New DataGridTextBoxColumn()

                        End Select

                        vColumn_Description.MappingName = "Description"
                        vColumn_Description.HeaderText = nsBDStructure.Tables.ModFunction.TBL_PK.EnumToNomAffiche(eTBL_PK.Description)
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Width = 0 Then vColumn_Description.Width = 100 Else vColumn_Description.Width = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Width
                        vColumn_Description.ReadOnly = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.ReadOnly
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Style <> nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox Then If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Format <> "" Then vColumn_Description.Format = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Format Else vColumn_Description.Format = ""
                        vColumn_Description.Alignment = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.Alignment
                        If nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.NullText = "" Then vColumn_Description.NullText = "" Else vColumn_Description.NullText = nsBDStructure.Tables.ModFunction.TBL_PK.Colonnes.Description.NullText

                        vTableStyle.GridColumnStyles.Add(vColumn_Description)
                        vColumn_Description = Nothing

                End Select
            Next

            ' A table style only applies when its MappingName equals the bound table's TableName,
            ' so the name is taken from the same shared table the grid shows. Clearing first
            ' leaves this as the grid's only style.
            vTableStyle.MappingName = lDataTable_DataGrid.lDataTable.TableName
            pDataGrid.TableStyles.Clear()
            pDataGrid.TableStyles.Add(vTableStyle)
            vTableStyle = Nothing

        End Function

        ''' <summary>
        ''' Writes back through lDataTable_DataGrid.Update whatever the most recent
        ''' Affiche(DataGrid) loaded, whichever instance made that call.
        ''' </summary>
        Public Shared Function Update()
            lDataTable_DataGrid.Update()
        End Function
    End Class

End Class

End Namespace
