Imports ModgenBD

Namespace nsClass
''' <summary>
''' Builds SQL text for the [TBL_FK] table out of eTBL_FK column values and sends it to clBaseDonne,
''' either to change rows or to fill WinForms controls. The display methods take their column list
''' from clSelect and their filter and sort from clWhere and clOrderBy. Set those on the instance
''' before calling Affiche or AfficheID. Every Affiche and AfficheID overload adds the same WHERE
''' and ORDER BY text, so one configured filter applies to all of them.
''' </summary>
Public Class zClass_TBL_FK

    ''' <summary>
    ''' EnumToNomAffiche and AppliqueStyle read header text, widths and styles from
    ''' pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes, not from this field, and
    ''' nothing in this class reads or writes it.
    ''' </summary>
    Public Colonnes As nsDivers.zzStrAlias_TBL_FK

    ''' <summary>
    ''' Turns a column enum into its bracketed SQL name, for example eTBL_FK.Libelle gives
    ''' "[Libelle]". Update, Valeur and every Affiche overload build their column text from this
    ''' result. Any other value, such as Aucun, reaches End Function without a Return, so the result
    ''' is Nothing.
    ''' </summary>
    Public Function EnumToString(ByVal pEnum As eTBL_FK) As String
        If pEnum = eTBL_FK.ID Then
            Return "[ID]"
        ElseIf pEnum = eTBL_FK.ID_PK Then
            Return "[ID_PK]"
        ElseIf pEnum = eTBL_FK.Libelle Then
            Return "[Libelle]"
        ElseIf pEnum = eTBL_FK.Description Then
            Return "[Description]"
        Else
        End If
    End Function

    ''' <summary>
    ''' Gives the caption shown for a column, using the configured HeaderText when it is set. If the
    ''' HeaderText for Libelle is "" the caption is "Libelle". If it is "Label", the caption is
    ''' "Label". The ListView and DataGrid overloads join these captions with "|", and AppliqueStyle
    ''' uses them as DataGrid column headers.
    ''' </summary>
    Public Function EnumToNomAffiche(ByVal pEnum As eTBL_FK) As String
        If pEnum = eTBL_FK.ID Then
            ' An empty HeaderText falls back to the plain column name without brackets, unlike
            ' EnumToString.
            If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.HeaderText = "" Then
                Return "ID"
            Else
                Return pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.HeaderText
            End If
        ElseIf pEnum = eTBL_FK.ID_PK Then
            If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.HeaderText = "" Then
                Return "ID_PK"
            Else
                Return pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.HeaderText
            End If
        ElseIf pEnum = eTBL_FK.Libelle Then
            If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.HeaderText = "" Then
                Return "Libelle"
            Else
                Return pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.HeaderText
            End If
        ElseIf pEnum = eTBL_FK.Description Then
            If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.HeaderText = "" Then
                Return "Description"
            Else
                Return pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.HeaderText
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Tells Update how to write a value in SQL. ID and ID_PK are unquoted numbers
    ''' (Numeric_SansPoint), and Libelle and Description are quoted strings (Chaine_Cote). For any
    ''' other value the function returns the zero value of EnumTypeDonnerSQL.
    ''' </summary>
    Public Function EnumToTypeDonne(ByVal pEnum As eTBL_FK) As EnumTypeDonnerSQL
        If pEnum = eTBL_FK.ID Then
            Return EnumTypeDonnerSQL.Numeric_SansPoint
        ElseIf pEnum = eTBL_FK.ID_PK Then
            Return EnumTypeDonnerSQL.Numeric_SansPoint
        ElseIf pEnum = eTBL_FK.Libelle Then
            Return EnumTypeDonnerSQL.Chaine_Cote
        ElseIf pEnum = eTBL_FK.Description Then
            Return EnumTypeDonnerSQL.Chaine_Cote
        Else
        End If
    End Function

    ''' <summary>
    ''' Ajouter refreshes this row after an insert, and only when clOptions.MAJ_DernierAjouter is
    ''' set.
    ''' </summary>
    Private mvarDernierAjouter As TBL_FK_Ligne   'stocke les informations sur le dernier enregistrement ajouté
    ''' <summary>
    ''' Modifier refreshes this row after an update, and only when clOptions.MAJ_DernierModifier is
    ''' set.
    ''' </summary>
    Private mvarDernierModifier As TBL_FK_Ligne   'stocke les informations sur le dernier enregistrement modifié
    ''' <summary>
    ''' Holds the VerifieTailleChamps, MAJ_DernierAjouter and MAJ_DernierModifier switches read by
    ''' Ajouter and Modifier.
    ''' </summary>
    Private mvarclOptions As zClassOptionDeClass
    ''' <summary>
    ''' Filter collection; its Sql text is appended to a SELECT only when both Activer is True and
    ''' Count is above zero.
    ''' </summary>
    Private mvarclWhere As zzCol_TBL_FK_PWhere
    ''' <summary>
    ''' Column list used by the Affiche overloads that take no column enums; when Count is zero
    ''' those overloads run nothing.
    ''' </summary>
    Private mvarclSelect As zzCol_TBL_FK_PSelect
    ''' <summary>
    ''' Sort collection, appended after the WHERE text under the same Activer and Count test as the
    ''' filter.
    ''' </summary>
    Private mvarclOrderBy As zzCol_TBL_FK_POrderBy

    ''' <summary>
    ''' One-field form; the unused second and third slots are passed as Aucun, which the three-field
    ''' Update skips.
    ''' </summary>
    Public Function Update(ByVal pChamps1 As eTBL_FK, ByVal pValeur1 As Object, ByVal pWhere As String) As String
        Return Update(pChamps1, pValeur1, eTBL_FK.Aucun, Nothing, eTBL_FK.Aucun, Nothing, pWhere)
    End Function

    ''' <summary>
    ''' Two-field form; only the third slot is padded with Aucun and Nothing.
    ''' </summary>
    Public Function Update(ByVal pChamps1 As eTBL_FK, ByVal pValeur1 As Object, ByVal pChamps2 As eTBL_FK, ByVal pValeur2 As Object, ByVal pWhere As String) As String
        Return Update(pChamps1, pValeur1, pChamps2, pValeur2, eTBL_FK.Aucun, Nothing, pWhere)
    End Function

    ''' <summary>
    ''' Builds and runs an UPDATE for up to three columns, then returns the SQL text that was
    ''' executed. Each slot whose field is not Aucun first gets its own "column = value " fragment.
    ''' The fragments are then joined with commas in slot order. pWhere is appended as given after "
    ''' Where ", so the caller supplies the full condition, for example "[ID] = 3". At least one
    ''' field must be other than Aucun, or the set list is empty.
    ''' </summary>
    Public Function Update(ByVal pChamps1 As eTBL_FK, ByVal pValeur1 As Object, ByVal pChamps2 As eTBL_FK, ByVal pValeur2 As Object, ByVal pChamps3 As eTBL_FK, ByVal pValeur3 As Object, ByVal pWhere As String) As String
        Dim PMaj1 As String
        Dim PMaj2 As String
        Dim PMaj3 As String

        ' PPremiere stays True until the first fragment is added, so only later fragments get a
        ' leading comma.
        Dim PPremiere As Boolean

        PPremiere = True

        ' The fragment form follows EnumToTypeDonne for the column. Strings are wrapped in single
        ' quotes after going through RCote, dates in # after DateA, and numbers are written bare
        ' after RPoint.
        If Not pChamps1 = eTBL_FK.Aucun Then
            Select Case EnumToTypeDonne(pChamps1)

                Case EnumTypeDonnerSQL.Chaine_Cote
                    ' Example: Libelle with value abc gives "[Libelle] = 'abc' ", assuming RCote
                    ' returns abc unchanged; the trailing space keeps the next comma or Where
                    ' apart.
                    PMaj1 = EnumToString(pChamps1) & " = '" & nsBDStructure.nsFunction.ModFonction.RCote(pValeur1) & "' "

                Case EnumTypeDonnerSQL.Date_Diese
                    PMaj1 = EnumToString(pChamps1) & " = #" & nsBDStructure.nsFunction.ModFonction.DateA(pValeur1) & "# "

                Case EnumTypeDonnerSQL.Numeric_Point
                    PMaj1 = EnumToString(pChamps1) & " = " & nsBDStructure.nsFunction.ModFonction.RPoint(pValeur1, False) & " "

                Case EnumTypeDonnerSQL.Numeric_SansPoint
                    ' Example: ID_PK with value 5 gives "[ID_PK] = 5 " when RPoint returns "5";
                    ' Numeric_Point and Numeric_SansPoint both call RPoint with False here.
                    PMaj1 = EnumToString(pChamps1) & " = " & nsBDStructure.nsFunction.ModFonction.RPoint(pValeur1, False) & " "

            End Select
        End If

        ' Same fragment build for the second slot, with pValeur2 written according to the type of
        ' pChamps2.
        If Not pChamps2 = eTBL_FK.Aucun Then
            Select Case EnumToTypeDonne(pChamps2)

                Case EnumTypeDonnerSQL.Chaine_Cote
                    PMaj2 = EnumToString(pChamps2) & " = '" & nsBDStructure.nsFunction.ModFonction.RCote(pValeur2) & "' "

                Case EnumTypeDonnerSQL.Date_Diese
                    PMaj2 = EnumToString(pChamps2) & " = #" & nsBDStructure.nsFunction.ModFonction.DateA(pValeur2) & "# "

                Case EnumTypeDonnerSQL.Numeric_Point
                    PMaj2 = EnumToString(pChamps2) & " = " & nsBDStructure.nsFunction.ModFonction.RPoint(pValeur2, False) & " "

                Case EnumTypeDonnerSQL.Numeric_SansPoint
                    PMaj2 = EnumToString(pChamps2) & " = " & nsBDStructure.nsFunction.ModFonction.RPoint(pValeur2, False) & " "

            End Select
        End If

        ' Same fragment build for the third slot.
        If Not pChamps3 = eTBL_FK.Aucun Then
            Select Case EnumToTypeDonne(pChamps3)

                Case EnumTypeDonnerSQL.Chaine_Cote
                    PMaj3 = EnumToString(pChamps3) & " = '" & nsBDStructure.nsFunction.ModFonction.RCote(pValeur3) & "' "

                Case EnumTypeDonnerSQL.Date_Diese
                    PMaj3 = EnumToString(pChamps3) & " = #" & nsBDStructure.nsFunction.ModFonction.DateA(pValeur3) & "# "

                Case EnumTypeDonnerSQL.Numeric_Point
                    PMaj3 = EnumToString(pChamps3) & " = " & nsBDStructure.nsFunction.ModFonction.RPoint(pValeur3, False) & " "

                Case EnumTypeDonnerSQL.Numeric_SansPoint
                    PMaj3 = EnumToString(pChamps3) & " = " & nsBDStructure.nsFunction.ModFonction.RPoint(pValeur3, False) & " "

            End Select
        End If

        Dim PMAJ As String

        ' The fragments computed above are joined only now, so the rule for skipping Aucun is
        ' tested twice per slot and both tests must stay in step.
        PMAJ = "Update [TBL_FK] set "

        ' Worked trace: slot 1 is Libelle abc, slot 2 is Aucun, slot 3 is ID_PK 5 and pWhere is
        ' "[ID] = 3". The SQL becomes "Update [TBL_FK] set [Libelle] = 'abc' ,[ID_PK] = 5  Where
        ' [ID] = 3".
        If Not pChamps1 = eTBL_FK.Aucun Then
            If PPremiere Then
                PMAJ = PMAJ & PMaj1
                PPremiere = False
            Else
                PMAJ = PMAJ & "," & PMaj1
            End If
        End If

        If Not pChamps2 = eTBL_FK.Aucun Then
            If PPremiere Then
                PMAJ = PMAJ & PMaj2
                PPremiere = False
            Else
                PMAJ = PMAJ & "," & PMaj2
            End If
        End If

        If Not pChamps3 = eTBL_FK.Aucun Then
            If PPremiere Then
                PMAJ = PMAJ & PMaj3
                PPremiere = False
            Else
                PMAJ = PMAJ & "," & PMaj3
            End If
        End If

        'Ajoute la clause WHERE
        PMAJ = PMAJ & " Where " & pWhere

        ' The statement runs before the method returns, so the returned text is a record of what
        ' was sent, not a draft.
        clBaseDonne.Execute(PMAJ)

        Return PMAJ
    End Function

    ''' <summary>
    ''' Inserts one row with all four columns given explicitly; the caller provides the ID
    ''' (AjouterID supplies one from IDSuivant). When VerifieTailleChamps is on, Libelle or
    ''' Description longer than 50 characters triggers an OK/Cancel prompt. OK cuts the text to its
    ''' first 50 characters. Cancel keeps the full text and the insert still goes ahead.
    ''' </summary>
    Public Function Ajouter(ByVal pID As Long, ByVal pID_PK As Long, ByVal pLibelle As String, ByVal pDescription As String) As String
        If clOptions.VerifieTailleChamps = True Then
            ' Example: a 60-character Libelle with OK becomes Left(pLibelle, 50), the first 50
            ' characters; with Cancel all 60 are sent.
            If Len(pLibelle) > 50 Then
                If MsgBox("Depasement Capasiter [Libelle] Tronquer la chaine ?" & vbNewLine & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pLibelle) & "]" & vbNewLine & vbNewLine & "Contenu de la variable:" & vbNewLine & vbNewLine & pLibelle, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then pLibelle = Left(pLibelle, 50)
            End If
            If Len(pDescription) > 50 Then
                If MsgBox("Depasement Capasiter [Description] Tronquer la chaine ?" & vbNewLine & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pDescription) & "]" & vbNewLine & vbNewLine & "Contenu de la variable:" & vbNewLine & vbNewLine & pDescription, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then pDescription = Left(pDescription, 50)
            End If
        End If

        Dim PAjout As String

        ' ID and ID_PK go in unquoted through RPoint; Libelle and Description are quoted after
        ' RCote. The column order in the list must match the Values order.
        PAjout = "Insert Into [TBL_FK]([ID],[ID_PK],[Libelle],[Description]) " & _
                 "Values (" & nsBDStructure.nsFunction.ModFonction.RPoint(pID, False) & "," & nsBDStructure.nsFunction.ModFonction.RPoint(pID_PK, False) & _
                 ",'" & nsBDStructure.nsFunction.ModFonction.RCote(pLibelle) & "','" & nsBDStructure.nsFunction.ModFonction.RCote(pDescription) & "')"

        clBaseDonne.Execute(PAjout)

        ' The reload uses pID, so DernierAjouter reflects the row as stored, including any
        ' truncation accepted above.
        If clOptions.MAJ_DernierAjouter Then
            DernierAjouter.zLoad(pID)
        End If

    End Function

    ''' <summary>
    ''' Rewrites ID_PK, Libelle and Description of the row whose [ID] equals pID, with the same
    ''' 50-character prompt as Ajouter. ID itself is never changed here, so changing a key needs a
    ''' delete and an insert.
    ''' </summary>
    Public Function Modifier(ByVal pID As Long, ByVal pID_PK As Long, ByVal pLibelle As String, ByVal pDescription As String) As String
        If clOptions.VerifieTailleChamps = True Then
            If Len(pLibelle) > 50 Then
                If MsgBox("Depasement Capasiter [Libelle] Tronquer la chaine ?" & vbNewLine & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pLibelle) & "]" & vbNewLine & vbNewLine & "Contenu de la variable:" & vbNewLine & vbNewLine & pLibelle, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then pLibelle = Left(pLibelle, 50)
            End If
            If Len(pDescription) > 50 Then
                If MsgBox("Depasement Capasiter [Description] Tronquer la chaine ?" & vbNewLine & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pDescription) & "]" & vbNewLine & vbNewLine & "Contenu de la variable:" & vbNewLine & vbNewLine & pDescription, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then pDescription = Left(pDescription, 50)
            End If
        End If

        ' All three non-key columns are always overwritten, so a caller changing one field must
        ' pass the current values of the others.
        clBaseDonne.Execute("Update [TBL_FK] set  [ID_PK] = " & nsBDStructure.nsFunction.ModFonction.RPoint(pID_PK, False) & ",[Libelle] = '" & nsBDStructure.nsFunction.ModFonction.RCote(pLibelle) & "',[Description] = '" & nsBDStructure.nsFunction.ModFonction.RCote(pDescription) & "' Where [ID] = " & nsBDStructure.nsFunction.ModFonction.RPoint(pID, False) & "")

        ' DernierModifier is reloaded from the database by pID only when MAJ_DernierModifier is
        ' set.
        If clOptions.MAJ_DernierModifier Then
            DernierModifier.zLoad(pID)
        End If

    End Function

    ''' <summary>
    ''' Deletes rows matching every non-Nothing argument, joined with " and ". ID and ID_PK go
    ''' through CLng before RPoint, so a value that cannot convert to Long throws before any SQL
    ''' runs. Example: pID 7 and pLibelle "x" give "DELETE FROM [TBL_FK] WHERE ([ID] = 7 and
    ''' [Libelle] = 'x')", assuming RPoint and RCote pass those values through unchanged.
    ''' </summary>
    Public Function Supprimer(Optional ByVal pID As Object = Nothing, Optional ByVal pID_PK As Object = Nothing, Optional ByVal pLibelle As Object = Nothing, Optional ByVal pDescription As Object = Nothing) As String
        Dim Psupp As String
        Dim FirstW As Boolean
        ' FirstW marks whether a condition has been written yet, so the first one is assigned and
        ' later ones are appended after " and ".
        FirstW = True

        If Not (pID Is Nothing) Then
            If FirstW Then
                Psupp = "[ID] = " & nsBDStructure.nsFunction.ModFonction.RPoint(CLng(pID), False) & ""
                'Ajoute la clause WHERE
            Else
                Psupp = Psupp & " and [ID] = " & nsBDStructure.nsFunction.ModFonction.RPoint(CLng(pID), False) & ""
                'Ajoute la clause WHERE
            End If
            FirstW = False
        End If

        If Not (pID_PK Is Nothing) Then
            If FirstW Then
                Psupp = "[ID_PK] = " & nsBDStructure.nsFunction.ModFonction.RPoint(CLng(pID_PK), False) & ""
                'Ajoute la clause WHERE
            Else
                Psupp = Psupp & " and [ID_PK] = " & nsBDStructure.nsFunction.ModFonction.RPoint(CLng(pID_PK), False) & ""
                'Ajoute la clause WHERE
            End If
            FirstW = False
        End If

        ' Libelle and Description are compared as quoted strings after RCote, whatever type the
        ' Object argument holds.
        If Not (pLibelle Is Nothing) Then
            If FirstW Then
                Psupp = "[Libelle] = '" & nsBDStructure.nsFunction.ModFonction.RCote(pLibelle) & "'"
                'Ajoute la clause WHERE
            Else
                Psupp = Psupp & " and [Libelle] = '" & nsBDStructure.nsFunction.ModFonction.RCote(pLibelle) & "'"
                'Ajoute la clause WHERE
            End If
            FirstW = False
        End If

        If Not (pDescription Is Nothing) Then
            If FirstW Then
                Psupp = "[Description] = '" & nsBDStructure.nsFunction.ModFonction.RCote(pDescription) & "'"
                'Ajoute la clause WHERE
            Else
                Psupp = Psupp & " and [Description] = '" & nsBDStructure.nsFunction.ModFonction.RCote(pDescription) & "'"
                'Ajoute la clause WHERE
            End If
            FirstW = False
        End If

        ' With no argument given, Psupp is still Nothing. VB string comparison treats Nothing as
        ' equal to "", so this branch runs and every row of [TBL_FK] is deleted.
        If Psupp = "" Then
            clBaseDonne.Execute("DELETE FROM [TBL_FK]")
        Else
            clBaseDonne.Execute("DELETE FROM [TBL_FK]" & " WHERE (" & Psupp & ")")
        End If

    End Function

    ''' <summary>
    ''' Asks clBaseDonne.ChercheMaxPlus1 for column [ID] of [TBL_FK] and returns its answer as a
    ''' String.
    ''' </summary>
    Public Function IDSuivant() As String
        Return ClBaseDonne.ChercheMaxPlus1("[TBL_FK]", "[ID]")
    End Function

    ''' <summary>
    ''' Gets the next ID from IDSuivant, inserts the row with it through Ajouter, and returns that
    ''' ID. The String is converted implicitly to the Long pID of Ajouter. The same DernierAjouter
    ''' refresh and length prompts apply.
    ''' </summary>
    Public Function AjouterID(ByVal pID_PK As Long, ByVal pLibelle As String, ByVal pDescription As String) As String
        Dim PLastID As String
        PLastID = IDSuivant()

        'ajoute l'enregistrement
        Ajouter(PLastID, pID_PK, pLibelle, pDescription)

        Return PLastID
    End Function

    'Affiche les colonnes TBL_FK dans une combobox
    Public Function Affiche(ByRef pCombo As ComboBox)
        Dim PSelect As String

        If clSelect.Count > 0 Then
            PSelect = clSelect.Sql(True)

            If clWhere.Activer = True And clWhere.Count > 0 Then
                PSelect = PSelect & " " & clWhere.Sql
            End If
            If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
                PSelect = PSelect & "  " & clOrderBy.Sql
            End If

            clBaseDonne.Affiche(PSelect, pCombo)
        End If
    End Function

    'Affiche 1 colonnes TBL_FK dans une combobox
    Public Function Affiche(ByRef pCombo As ComboBox, ByVal pChamps As eTBL_FK)
        Dim PSelect As String

        If pChamps > 0 Then
            ' PSelect starts as Nothing, and concatenating Nothing gives "", so the text begins
            ' with "Select ".
            PSelect = PSelect & "Select " & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pChamps), TypeBase) & " From [TBL_FK]"

            If clWhere.Activer = True And clWhere.Count > 0 Then
                PSelect = PSelect & " " & clWhere.Sql
            End If
            If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
                PSelect = PSelect & "  " & clOrderBy.Sql
            End If

            clBaseDonne.Affiche(PSelect, pCombo)
        End If

    End Function

    'Affiche 1 colonnes TBL_FK dans une combobox
    Public Function Affiche(ByRef pCombo As ComboBox, ByVal pChamps As eTBL_FK, ByVal pClef As eTBL_FK) As Collections.Hashtable
        Dim PSelect As String

        If pChamps > 0 Then
            PSelect = PSelect & "Select " & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pChamps), TypeBase) & ""

            If pClef > 0 Then
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pClef), TypeBase)
            End If

            PSelect = PSelect & " From [TBL_FK]"

            If clWhere.Activer = True And clWhere.Count > 0 Then
                PSelect = PSelect & " " & clWhere.Sql
            End If
            If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
                PSelect = PSelect & "  " & clOrderBy.Sql
            End If

            ' Assigning to the function name sets the return value without leaving, so the code
            ' after it still runs before End Function.
            Affiche = clBaseDonne.Affiche(PSelect, pCombo) ' renvois la hashtable
        Else
        End If

    End Function

    'Affiche les colonnes TBL_FK dans la listbox
    Public Function Affiche(ByRef pList As ListBox)
        Dim PSelect As String

        If clSelect.Count > 0 Then
            PSelect = clSelect.Sql(True)

            If clWhere.Activer = True And clWhere.Count > 0 Then
                PSelect = PSelect & " " & clWhere.Sql
            End If
            If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
                PSelect = PSelect & "  " & clOrderBy.Sql
            End If

            clBaseDonne.Affiche(PSelect, pList)
        End If
    End Function

    'Affiche les colonnes TBL_FK dans la listview
    Public Function Affiche(ByRef pListeView As ListView, ByVal Colonne1 As eTBL_FK, ByVal Colonne2 As eTBL_FK, ByVal Colonne3 As eTBL_FK, ByVal Colonne4 As eTBL_FK) As String
        Dim PChampsName As String
        Dim PPremiere As Boolean
        ' PPremiere decides the separator for both strings at once, keeping the column list and
        ' the captions aligned position for position.
        PPremiere = True

        Dim PSelect As String

        PSelect = PSelect & "Select "

        'Colonne 1
        If Colonne1 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                PChampsName = PChampsName & EnumToNomAffiche(Colonne1) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne1)
            End If
        End If

        'Colonne 2
        If Colonne2 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                PChampsName = PChampsName & EnumToNomAffiche(Colonne2) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne2)
            End If
        End If

        'Colonne 3
        If Colonne3 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                PChampsName = PChampsName & EnumToNomAffiche(Colonne3) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne3)
            End If
        End If

        'Colonne 4
        If Colonne4 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne4), TypeBase) & ""
                PChampsName = PChampsName & EnumToNomAffiche(Colonne4) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne4), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne4)
            End If
        End If

        ' If no slot was above zero, the text becomes "Select  From [TBL_FK]" with no column.
        PSelect = PSelect & " From [TBL_FK]"

        If clWhere.Activer = True And clWhere.Count > 0 Then
            PSelect = PSelect & "  " & clWhere.Sql
        End If

        If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
            PSelect = PSelect & "  " & clOrderBy.Sql
        End If

        ' True together with PChampsName passes the caption list; the overload without columns
        ' passes False and "".
        clBaseDonne.Affiche(PSelect, pListeView, True, PChampsName)

        Return PSelect

    End Function

    ''' <summary>
    ''' The one-, two- and three-column ListView forms pad the remaining slots with Aucun and defer
    ''' to the four-column version.
    ''' </summary>
    Public Function Affiche(ByRef pListeView As ListView, ByVal Colonne1 As eTBL_FK) As String
        Return Affiche(pListeView, Colonne1, eTBL_FK.Aucun, eTBL_FK.Aucun, eTBL_FK.Aucun)
    End Function

    Public Function Affiche(ByRef pListeView As ListView, ByVal Colonne1 As eTBL_FK, ByVal Colonne2 As eTBL_FK) As String
        Return Affiche(pListeView, Colonne1, Colonne2, eTBL_FK.Aucun, eTBL_FK.Aucun)
    End Function

    Public Function Affiche(ByRef pListeView As ListView, ByVal Colonne1 As eTBL_FK, ByVal Colonne2 As eTBL_FK, ByVal Colonne3 As eTBL_FK) As String
        Return Affiche(pListeView, Colonne1, Colonne2, Colonne3, eTBL_FK.Aucun)
    End Function

    ''' <summary>
    ''' Uses clSelect.Sql(False) rather than enum columns. The query text is built first, and it
    ''' runs only if clSelect has at least one column. No caption list is passed, and nothing is
    ''' assigned to the return value.
    ''' </summary>
    Public Function Affiche(ByRef pListeView As ListView) As Object
        Dim PSelect As String
        PSelect = clSelect.Sql(False)

        If clWhere.Activer = True And clWhere.Count > 0 Then
            PSelect = PSelect & " " & clWhere.Sql
        End If
        If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
            PSelect = PSelect & "  " & clOrderBy.Sql
        End If

        If clSelect.Count > 0 Then
            clBaseDonne.Affiche(PSelect, pListeView, False, "")
        End If
    End Function

    ''' <summary>
    ''' Shared settings and data for the DataGrid display, held once for all instances of the outer
    ''' class. The DataGrid Affiche overload loads lDataTable_DataGrid. AppliqueStyle and Update
    ''' then work on that same table, so Affiche must run first. A second Affiche on any instance
    ''' replaces the table the others see.
    ''' </summary>
    Public Class clDataGridOption
        ''' <summary>
        ''' Filled by Enregistrement in the four-column DataGrid Affiche; read by AppliqueStyle for
        ''' its columns and by Update.
        ''' </summary>
        Public Shared lDataTable_DataGrid As pStructure.nsBDStructure.nsFunction.Struct_BD_DataTable
        ''' <summary>
        ''' AllowDelete, AllowEdit and AllowNew are passed to DataGrid_Access each time the DataGrid
        ''' Affiche runs; all three start as False.
        ''' </summary>
        Public Shared AllowDelete As Boolean = False
        Public Shared AllowEdit As Boolean = False
        Public Shared AllowNew As Boolean = False
        ''' <summary>
        ''' When True, Affiche puts [ID] first and hides it, and AppliqueStyle adds no style for it;
        ''' when False, ID is only present if asked for.
        ''' </summary>
        Public Shared AutoAddPKey As Boolean = True
        ''' <summary>
        ''' When True, the DataGrid Affiche calls AppliqueStyle itself after binding the data.
        ''' </summary>
        Public Shared AppliqueStyleInAffiche As Boolean = False

        ''' <summary>
        ''' Builds a new DataGridTableStyle from the columns of the loaded table. It matches each
        ''' column name in lower case against the four known columns. For each match it creates a
        ''' column style chosen by the configured Style, then sets mapping, caption, width,
        ''' read-only, format, alignment and null text. Columns with other names get no style.
        ''' </summary>
        Public Shared Function AppliqueStyle(ByRef pDataGrid As DataGrid)
            'DataGridTableStyle
            Dim lTableStyle As New DataGridTableStyle(False)

            ' Loops over the table actually returned by the query, so only the columns that were
            ' selected get styles.
            For lC As Integer = 0 To lDataTable_DataGrid.lDataTable.Columns.Count - 1
                Dim lChampName As String
                ' Lower-casing makes the match independent of how the database reports the column
                ' name's case.
                lChampName = lDataTable_DataGrid.lDataTable.Columns(lC).ColumnName.ToLower

                Select Case lChampName
                    Case "id"
                        'Cree la colonne
                        Dim lColumn_ID As Object

                        ' The Style setting picks the column class; it must be one of the five
                        ' handled styles, or lColumn_ID stays Nothing and the With block below
                        ' fails.
                        Select Case pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Style
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                lColumn_ID = New System.Windows.Forms.DataGridBoolColumn
                                ' lColumn_ID is declared as Object, so AllowNull, FalseValue,
                                ' TrueValue and the later properties are set through late binding.
                                lColumn_ID.AllowNull = False


                                'Affecte les valeurs par defaut pour les CheckBox
                                Dim lInfoChamps As pStructure.nsBDStructure.nsStructure.ModStructure.Struct_InfoChamps
                                lInfoChamps = pStructure.nsBDStructure.nsStructure.ModStructure.InfoChamps("TBL_FK", "ID")
                                ' For a numeric field the check box maps unchecked to 0 and
                                ' checked to 1; otherwise the column keeps its own True and False
                                ' values.
                                If lInfoChamps.IsNumeric Then
                                    lColumn_ID.FalseValue = 0
                                    lColumn_ID.TrueValue = 1
                                End If

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Combo
                                ' A missing or empty Valeurs list only produces an information
                                ' message; the combo column is still created, and it is empty.
                                If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Valeurs Is Nothing Then
                                    MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.ID.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                Else
                                    If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Valeurs.Count = 0 Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.ID.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                End If

                                lColumn_ID = New pStructure.nsBDStructure.nsFunction.classDataGrid_ComboColumn(pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Valeurs)

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                lColumn_ID = New nsBDStructure.nsFunction.classDataGrid_TimePickerColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                lColumn_ID = New System.Windows.Forms.DataGridTextBoxColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Text
                                lColumn_ID = New System.Windows.Forms.DataGridTextBoxColumn
                        End Select

                        'Affecte les paramattres commun
                        With lColumn_ID
                            .MappingName = "ID"
                            .HeaderText = pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.EnumToNomAffiche(eTBL_FK.ID)
                            ' A configured Width of 0 means no width was set, and the column gets
                            ' 100 instead.
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Width = 0 Then
                                .Width = 100
                            Else
                                .Width = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Width
                            End If
                            .ReadOnly = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.ReadOnly
                            ' Format is assigned only for non-CheckBox styles, because
                            ' DataGridBoolColumn has no Format property to set through late
                            ' binding.
                            If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Style = nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox Then
                                If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Format = "" Then
                                    .Format = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Format
                                Else
                                    .Format = ""
                                End If
                            End If
                            .Alignment = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.Alignment
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.NullText = "" Then
                                .NullText = ""
                            Else
                                .NullText = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID.NullText
                            End If
                        End With

                        'ajoute la colonne
                        If AutoAddPKey = False Then
                            lTableStyle.GridColumnStyles.Add(lColumn_ID)
                        Else
                            lColumn_ID.Dispose()
                        End If
                        lColumn_ID = Nothing
                    Case "id_pk"
                        'Cree la colonne
                        Dim lColumn_ID_PK As Object

                        ' ID_PK follows the same style choice as ID, but its style is always added
                        ' to the grid, whatever AutoAddPKey says.
                        Select Case pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Style
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                lColumn_ID_PK = New System.Windows.Forms.DataGridBoolColumn
                                lColumn_ID_PK.AllowNull = False

                                'Affecte les valeurs par defaut pour les CheckBox
                                Dim lInfoChamps As pStructure.nsBDStructure.nsStructure.ModStructure.Struct_InfoChamps
                                ' The numeric check looks up the field by table and column name,
                                ' "TBL_FK" and "ID_PK".
                                lInfoChamps = pStructure.nsBDStructure.nsStructure.ModStructure.InfoChamps("TBL_FK", "ID_PK")
                                If lInfoChamps.IsNumeric Then
                                    lColumn_ID_PK.FalseValue = 0
                                    lColumn_ID_PK.TrueValue = 1
                                End If

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Combo
                                ' The same warning as for ID, here for ID_PK.Valeurs; the message
                                ' is only informational and the combo column is still created.
                                If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Valeurs Is Nothing Then
                                    MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.ID_PK.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                Else
                                    If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Valeurs.Count = 0 Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.ID_PK.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                End If

                                lColumn_ID_PK = New pStructure.nsBDStructure.nsFunction.classDataGrid_ComboColumn(pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Valeurs)

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                lColumn_ID_PK = New nsBDStructure.nsFunction.classDataGrid_TimePickerColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                lColumn_ID_PK = New System.Windows.Forms.DataGridTextBoxColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Text
                                lColumn_ID_PK = New System.Windows.Forms.DataGridTextBoxColumn
                        End Select

                        'Affecte les paramattres commun
                        With lColumn_ID_PK
                            ' MappingName must equal the DataTable column name for the grid to
                            ' bind this style to that column.
                            .MappingName = "ID_PK"
                            .HeaderText = pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.EnumToNomAffiche(eTBL_FK.ID_PK)
                            ' Same 100 default width when ID_PK.Width is 0.
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Width = 0 Then
                                .Width = 100
                            Else
                                .Width = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Width
                            End If
                            .ReadOnly = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.ReadOnly
                            ' Format is skipped for the CheckBox style, as for ID.
                            If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Style = nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox Then
                                If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Format = "" Then
                                    .Format = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Format
                                Else
                                    .Format = ""
                                End If
                            End If
                            .Alignment = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.Alignment
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.NullText = "" Then
                                .NullText = ""
                            Else
                                .NullText = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.ID_PK.NullText
                            End If
                        End With

                        'ajoute la colonne
                        lTableStyle.GridColumnStyles.Add(lColumn_ID_PK)
                        lColumn_ID_PK = Nothing


                    Case "libelle"
                        'Cree la colonne
                        Dim lColumn_Libelle As Object

                        ' Libelle uses the same five-way style choice; a Style outside those five
                        ' leaves lColumn_Libelle as Nothing.
                        Select Case pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Style
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                lColumn_Libelle = New System.Windows.Forms.DataGridBoolColumn
                                lColumn_Libelle.AllowNull = False


                                'Affecte les valeurs par defaut pour les CheckBox
                                Dim lInfoChamps As pStructure.nsBDStructure.nsStructure.ModStructure.Struct_InfoChamps
                                ' The field information is looked up by the names "TBL_FK" and
                                ' "Libelle" to decide the 0/1 check box values.
                                lInfoChamps = pStructure.nsBDStructure.nsStructure.ModStructure.InfoChamps("TBL_FK", "Libelle")
                                If lInfoChamps.IsNumeric Then
                                    lColumn_Libelle.FalseValue = 0
                                    lColumn_Libelle.TrueValue = 1
                                End If

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Combo
                                If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Valeurs Is Nothing Then
                                    MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.Libelle.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                Else
                                    If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Valeurs.Count = 0 Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.Libelle.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                End If

                                ' The combo column is built from Libelle.Valeurs even when the
                                ' message above has reported it empty.
                                lColumn_Libelle = New pStructure.nsBDStructure.nsFunction.classDataGrid_ComboColumn(pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Valeurs)

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                lColumn_Libelle = New nsBDStructure.nsFunction.classDataGrid_TimePickerColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                lColumn_Libelle = New System.Windows.Forms.DataGridTextBoxColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Text
                                lColumn_Libelle = New System.Windows.Forms.DataGridTextBoxColumn
                        End Select

                        'Affecte les paramattres commun
                        With lColumn_Libelle
                            ' The mapping is "Libelle"; it must match the column name in
                            ' lDataTable_DataGrid.
                            .MappingName = "Libelle"
                            .HeaderText = pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.EnumToNomAffiche(eTBL_FK.Libelle)
                            ' Same 100 default width when Libelle.Width is 0.
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Width = 0 Then
                                .Width = 100
                            Else
                                .Width = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Width
                            End If
                            .ReadOnly = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.ReadOnly
                            If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Style = nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox Then
                                If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Format = "" Then
                                    .Format = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Format
                                Else
                                    .Format = ""
                                End If
                            End If
                            .Alignment = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.Alignment
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.NullText = "" Then
                                .NullText = ""
                            Else
                                .NullText = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Libelle.NullText
                            End If
                        End With

                        'ajoute la colonne
                        lTableStyle.GridColumnStyles.Add(lColumn_Libelle)
                        lColumn_Libelle = Nothing


                    Case "description"
                        'Cree la colonne
                        Dim lColumn_Description As Object

                        ' Description repeats the same pattern, with its own Style, Valeurs,
                        ' Width, Format, Alignment and NullText settings.
                        Select Case pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Style
                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                lColumn_Description = New System.Windows.Forms.DataGridBoolColumn
                                lColumn_Description.AllowNull = False


                                'Affecte les valeurs par defaut pour les CheckBox
                                Dim lInfoChamps As pStructure.nsBDStructure.nsStructure.ModStructure.Struct_InfoChamps
                                ' The field information is looked up by the names "TBL_FK" and
                                ' "Description".
                                lInfoChamps = pStructure.nsBDStructure.nsStructure.ModStructure.InfoChamps("TBL_FK", "Description")
                                If lInfoChamps.IsNumeric Then
                                    lColumn_Description.FalseValue = 0
                                    lColumn_Description.TrueValue = 1
                                End If

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Combo
                                If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Valeurs Is Nothing Then
                                    MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.Description.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                Else
                                    If pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Valeurs.Count = 0 Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_FK.Colonne.Description.Valeurs" & vbNewLine & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                End If

                                lColumn_Description = New pStructure.nsBDStructure.nsFunction.classDataGrid_ComboColumn(pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Valeurs)

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                lColumn_Description = New nsBDStructure.nsFunction.classDataGrid_TimePickerColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                lColumn_Description = New System.Windows.Forms.DataGridTextBoxColumn

                            Case nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.Text
                                lColumn_Description = New System.Windows.Forms.DataGridTextBoxColumn
                        End Select

                        'Affecte les paramattres commun
                        With lColumn_Description
                            ' The mapping is "Description" and the caption comes from
                            ' EnumToNomAffiche(eTBL_FK.Description).
                            .MappingName = "Description"
                            .HeaderText = pStructure.nsBDStructure.Tables.ModFunction.TBL_FK.EnumToNomAffiche(eTBL_FK.Description)
                            ' Same 100 default width when Description.Width is 0.
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Width = 0 Then
                                .Width = 100
                            Else
                                .Width = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Width
                            End If
                            .ReadOnly = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.ReadOnly
                            If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Style = nsBDStructure.nsFunction.ModFonction.EnumDataGridStyle.CheckBox Then
                                If Not nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Format = "" Then
                                    .Format = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Format
                                Else
                                    .Format = ""
                                End If
                            End If
                            .Alignment = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.Alignment
                            If nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.NullText = "" Then
                                .NullText = ""
                            Else
                                .NullText = nsBDStructure.Tables.ModFunction.TBL_FK.Colonnes.Description.NullText
                            End If
                        End With

                        'ajoute la colonne
                        lTableStyle.GridColumnStyles.Add(lColumn_Description)
                        lColumn_Description = Nothing

                End Select
            Next lC

            ' The table style maps to the loaded DataTable's TableName, which is the link that
            ' lets the DataGrid apply it.
            lTableStyle.MappingName = lDataTable_DataGrid.lDataTable.TableName
            ' Clearing first means each call replaces any earlier style on this grid rather than
            ' adding another one.
            pDataGrid.TableStyles.Clear()
            pDataGrid.TableStyles.Add(lTableStyle)
            lTableStyle = Nothing
        End Function

        ''' <summary>
        ''' Delegates to lDataTable_DataGrid.Update, working on whatever table the last DataGrid
        ''' Affiche loaded; it returns no value.
        ''' </summary>
        Public Shared Function Update()
            lDataTable_DataGrid.Update()
        End Function
    End Class

    ''' <summary>
    ''' Loads up to four enum columns into the shared lDataTable_DataGrid and binds it to the
    ''' DataGrid. It applies the Allow flags, optionally applies the styles, and returns the SQL.
    ''' With AutoAddPKey True and Libelle in slot 1, the text starts "Select [ID]," followed by the
    ''' wrapped Libelle name and " From [TBL_FK]".
    ''' </summary>
    Public Function Affiche(ByRef pDataGrid As DataGrid, ByVal Colonne1 As eTBL_FK, ByVal Colonne2 As eTBL_FK, ByVal Colonne3 As eTBL_FK, ByVal Colonne4 As eTBL_FK) As String
        Dim PChampsName As String
        Dim PPremiere As Boolean
        PPremiere = True

        Dim PSelect As String

        'Construction de la commande Select
        PSelect = PSelect & "Select "

        'Ajoute le champs ID si la varible est True (Permettant de recuperer l'ID )
        If clDataGridOption.AutoAddPKey = True Then
            PPremiere = False
            ' [ID] is written literally, not through RObjectDBEntoure. Setting PPremiere to False
            ' makes the first enum column follow it after a comma.
            PSelect = PSelect & "[ID]"
        End If

        'Colonne 1
        If Colonne1 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                ' PChampsName gathers the captions just as in the ListView version, but this
                ' method does not pass them on.
                PChampsName = PChampsName & EnumToNomAffiche(Colonne1) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne1), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne1)
            End If
        End If

        'Colonne 2
        If Colonne2 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                PChampsName = PChampsName & EnumToNomAffiche(Colonne2) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne2), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne2)
            End If
        End If

        'Colonne 3
        If Colonne3 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                PChampsName = PChampsName & EnumToNomAffiche(Colonne3) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne3), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne3)
            End If
        End If

        'Colonne 4
        If Colonne4 > 0 Then
            If PPremiere Then
                PPremiere = False
                PSelect = PSelect & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne4), TypeBase) & ""
                PChampsName = PChampsName & EnumToNomAffiche(Colonne4) & ""
            Else
                PSelect = PSelect & "," & nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(Colonne4), TypeBase) & ""
                PChampsName = PChampsName & "|" & EnumToNomAffiche(Colonne4)
            End If
        End If

        PSelect = PSelect & " From [TBL_FK]"

        If clWhere.Activer = True And clWhere.Count > 0 Then
            PSelect = PSelect & "  " & clWhere.Sql
        End If

        If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
            PSelect = PSelect & "  " & clOrderBy.Sql
        End If

        'Selectionne et enregistre les donnees dans clDataGridOption.lDataTable_DataGrid
        clDataGridOption.lDataTable_DataGrid.Enregistrement(ModgenBD.clBaseDonne.BaseDonne, PSelect, False, False, False)

        'protege la colonne ID
        If clDataGridOption.AutoAddPKey Then
            ' Hiding Columns(0) relies on [ID] being the first selected column, which holds only
            ' when AutoAddPKey added it.
            clDataGridOption.lDataTable_DataGrid.lDataTable.Columns(0).ColumnMapping = System.Data.MappingType.Hidden
        End If

        'Affecte le datatable au dataGrid
        pDataGrid.DataSource = clDataGridOption.lDataTable_DataGrid.lDataTable

        'Applique les droit d'acces sur le datagrid
        nsBDStructure.nsFunction.ModFonction.DataGrid_Access(pDataGrid, clDataGridOption.AllowDelete, clDataGridOption.AllowEdit, clDataGridOption.AllowNew)

        'Applique les format sur les colonne
        If clDataGridOption.AppliqueStyleInAffiche Then Call clDataGridOption.AppliqueStyle(pDataGrid)

        Return PSelect
    End Function

    ''' <summary>
    ''' The one-, two- and three-column DataGrid forms pad the remaining slots with Aucun.
    ''' </summary>
    Public Function Affiche(ByRef pDataGrid As DataGrid, ByVal Colonne1 As eTBL_FK) As String
        Return Affiche(pDataGrid, Colonne1, eTBL_FK.Aucun, eTBL_FK.Aucun, eTBL_FK.Aucun)
    End Function

    Public Function Affiche(ByRef pDataGrid As DataGrid, ByVal Colonne1 As eTBL_FK, ByVal Colonne2 As eTBL_FK) As String
        Return Affiche(pDataGrid, Colonne1, Colonne2, eTBL_FK.Aucun, eTBL_FK.Aucun)
    End Function

    Public Function Affiche(ByRef pDataGrid As DataGrid, ByVal Colonne1 As eTBL_FK, ByVal Colonne2 As eTBL_FK, ByVal Colonne3 As eTBL_FK) As String
        Return Affiche(pDataGrid, Colonne1, Colonne2, Colonne3, eTBL_FK.Aucun)
    End Function

    '-- Special ComboBox
    'Affiche les collonnes Libelle et L'Id Dans la combobox

    Public Function AfficheID(ByRef pCombo As ComboBox, ByVal pChamps As eTBL_FK) As DataTable
        Dim PPKEY As eTBL_FK
        PPKEY = eTBL_FK.ID
        Return AfficheID(pCombo, pChamps, PPKEY)
    End Function

    ''' <summary>
    ''' Selects the key and the display column, binds DisplayMember and ValueMember, and returns the
    ''' DataTable the ComboBox now uses. When pChamps is not above zero it returns Nothing and
    ''' leaves the ComboBox untouched.
    ''' </summary>
    Public Function AfficheID(ByRef pCombo As ComboBox, ByVal pChamps As eTBL_FK, ByVal pPKEY As eTBL_FK) As DataTable
        Dim PName As String
        ' PName and PID are wrapped for SQL here and stripped back with RObjectDBEntoureNO for
        ' binding, because DisplayMember and ValueMember must match the result table's column
        ' names.
        PName = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pChamps), TypeBase)
        Dim PID As String
        PID = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pPKEY), TypeBase)

        Dim PSQL As String
        Dim PBDDT As pStructure.nsBDStructure.nsFunction.Struct_BD_DataTable

        If pChamps > 0 Then
            'Récupére l'enregistrement
            PSQL = PSQL & "Select " & PID & "," & PName & " From [TBL_FK]"

            If clWhere.Activer = True And clWhere.Count > 0 Then
                PSQL = PSQL & " " & clWhere.Sql
            End If
            If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
                PSQL = PSQL & "  " & clOrderBy.Sql
            End If

            'Recupére les enregistrements
            PBDDT.Enregistrement(clBaseDonne.BaseDonne, PSQL, True, True, True)

            'Lie le champs
            pCombo.DisplayMember = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(PName, TypeBase)
            pCombo.ValueMember = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(PID, TypeBase)

            'Affecte l'information a la combo box
            Dim lDataTable As DataTable
            ' The table reference is taken before Destruct is called, and that saved reference is
            ' what the ComboBox binds to and the method returns.
            lDataTable = PBDDT.lDataTable
            PBDDT.Destruct()
            pCombo.DataSource = lDataTable

            Return lDataTable

        Else
        End If

        Return Nothing

    End Function

    'Affecte les info a la combo box
    Public Function AfficheID(ByRef pCombo As ComboBox, ByVal pChamps As String, ByVal pPKEY As eTBL_FK) As DataTable
        'Récupére l'enregistrement
        Dim PChampsName As String
        PChampsName = "ChampsConcatener_ComboBox"
        Dim PChampsAlias As String
        ' pChamps goes into the SQL exactly as written, so it must be a valid expression for the
        ' database in use.
        PChampsAlias = pChamps & " as " & PChampsName
        Dim PPKEYname As String
        PPKEYname = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoure(EnumToString(pPKEY), TypeBase)

        Dim PSQL As String
        Dim PBDDT As pStructure.nsBDStructure.nsFunction.Struct_BD_DataTable

        If Not pChamps = "" Then
            'Récupére l'enregistrement
            PSQL = PSQL & "Select " & PPKEYname & "," & PChampsAlias & " From [TBL_FK]"

            If clWhere.Activer = True And clWhere.Count > 0 Then
                PSQL = PSQL & " " & clWhere.Sql
            End If
            If clOrderBy.Activer = True And clOrderBy.Count > 0 Then
                PSQL = PSQL & "  " & clOrderBy.Sql
            End If

            'Recupére les enregistrements
            PBDDT.Enregistrement(clBaseDonne.BaseDonne, PSQL, False, False, False)

            ' DisplayMember is the plain alias, while ValueMember is the key name with its
            ' wrapping removed by RObjectDBEntoureNO.
            pCombo.DisplayMember = PChampsName
            pCombo.ValueMember = nsBDStructure.nsFunction.ModFonction.RObjectDBEntoureNO(PPKEYname, TypeBase)

            'Affecte l'information a la combo box
            Dim lDataTable As DataTable
            ' As in the other overload, the DataTable reference is captured before Destruct and
            ' then bound and returned.
            lDataTable = PBDDT.lDataTable
            PBDDT.Destruct()
            pCombo.DataSource = lDataTable

            Return lDataTable
        Else
        End If

        Return Nothing

    End Function

    'Selectionne l'enregistrement pour le modifier
    Public Function Valeur(ByVal pChamps As eTBL_FK, ByVal pWhere As String)
        Dim PSQL As String
        PSQL = "Select " & EnumToString(pChamps) & " From [TBL_FK] where " & pWhere

        Return clBaseDonne.Valeur(PSQL, Nothing, "", True)
    End Function

    ''' <summary>
    ''' Creates every helper object up front, so clWhere, clSelect, clOrderBy, clOptions and both
    ''' last-row holders are never Nothing after construction. Ajouter and Modifier read clOptions,
    ''' and the display methods read the collections, without checking.
    ''' </summary>
    Public Sub New()
        'entrance dans le construteur
        mvarclWhere = New zzCol_TBL_FK_PWhere
        mvarclOrderBy = New zzCol_TBL_FK_POrderBy
        mvarclSelect = New zzCol_TBL_FK_PSelect
        mvarclOptions = New zClassOptionDeClass
        mvarDernierAjouter = New TBL_FK_Ligne
        mvarDernierModifier = New TBL_FK_Ligne
        'sortie du construteur
    End Sub

    ''' <summary>
    ''' The setter replaces the holder that Ajouter reloads; setting it to Nothing while
    ''' MAJ_DernierAjouter is on makes the next Ajouter fail at zLoad.
    ''' </summary>
    Public Property DernierAjouter() As TBL_FK_Ligne
        Get
            Return mvarDernierAjouter
        End Get
        Set(ByVal value As TBL_FK_Ligne)
            mvarDernierAjouter = value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the holder that Modifier reloads, under the same condition with
    ''' MAJ_DernierModifier.
    ''' </summary>
    Public Property DernierModifier() As TBL_FK_Ligne
        Get
            Return mvarDernierModifier
        End Get
        Set(ByVal value As TBL_FK_Ligne)
            mvarDernierModifier = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the options object changes the length prompt and the refresh behaviour for every
    ''' later Ajouter and Modifier.
    ''' </summary>
    Public Property clOptions() As zClassOptionDeClass
        Get
            Return mvarclOptions
        End Get
        Set(ByVal value As zClassOptionDeClass)
            mvarclOptions = value
        End Set
    End Property

    ''' <summary>
    ''' Sharing one filter object between instances makes each of them apply the same WHERE text.
    ''' </summary>
    Public Property clWhere() As zzCol_TBL_FK_PWhere
        Get
            Return mvarclWhere
        End Get
        Set(ByVal value As zzCol_TBL_FK_PWhere)
            mvarclWhere = value
        End Set
    End Property

    ''' <summary>
    ''' When this collection is empty, the clSelect-driven Affiche overloads run no query.
    ''' </summary>
    Public Property clSelect() As zzCol_TBL_FK_PSelect
        Get
            Return mvarclSelect
        End Get
        Set(ByVal value As zzCol_TBL_FK_PSelect)
            mvarclSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Sort text is appended after the filter text in every display query.
    ''' </summary>
    Public Property clOrderBy() As zzCol_TBL_FK_POrderBy
        Get
            Return mvarclOrderBy
        End Get
        Set(ByVal value As zzCol_TBL_FK_POrderBy)
            mvarclOrderBy = value
        End Set
    End Property


End Class
'''----------------------------------------------------------------------------------------------------
'''--- Fin de la definition de la classe ------------------------------------------------------------
'''----------------------------------------------------------------------------------------------------

End Namespace
