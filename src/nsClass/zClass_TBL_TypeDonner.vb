#Region " Option "
Option Explicit On
#End Region

Imports pStructure.nsBDStructure.nsFunction
Imports pStructure.nsBDStructure.Tables

Namespace nsClass

    ''' <summary>
    ''' Wraps every read and write on the TBL_TypeDonner table: SQL text is assembled from the
    ''' eTBL_TypeDonner column enum and handed to clBaseDonne, and WinForms lists, combos, list
    ''' views and DataGrids are filled from it. The clWhere, clSelect and clOrderBy collections held
    ''' here are shared by all the Affiche and AfficheID methods, so whatever filter or sort a
    ''' caller sets stays in force for every later display call on the same instance until it is
    ''' changed or deactivated.
    ''' </summary>
    Public Class zClass_TBL_TypeDonner

#Region " Variables Locals "

        ''' <summary>
        ''' Row object reloaded after a successful Ajouter, but only when
        ''' clOptions.MAJ_DernierAjouter is set; otherwise it keeps whatever it last held.
        ''' </summary>
        Private mvarDernierAjouter As TBL_TypeDonner_Ligne
        ''' <summary>
        ''' Row object reloaded by Modifier from the ID it was given, but only when
        ''' clOptions.MAJ_DernierModifier is set.
        ''' </summary>
        Private mvarDernierModifier As TBL_TypeDonner_Ligne
        ''' <summary>
        ''' Option flags read by Ajouter, Modifier and Affiche callers: VerifieTailleChamps turns on
        ''' the length prompts, and the two MAJ_ flags decide whether the DernierAjouter and
        ''' DernierModifier rows are reloaded after a write.
        ''' </summary>
        Private mvarclOptions As zClassOptionDeClass
        ''' <summary>
        ''' Filter, column list and sort collections used by every display method; each is appended
        ''' to a query only when its Activer flag is on and it holds at least one entry.
        ''' </summary>
        Private mvarclWhere As zzCol_TBL_TypeDonner_PWhere
        Private mvarclSelect As zzCol_TBL_TypeDonner_PSelect
        Private mvarclOrderBy As zzCol_TBL_TypeDonner_POrderBy
        ''' <summary>
        ''' Public column-alias object for this table; the constructor does not create it, so it
        ''' holds whatever the caller assigns.
        ''' </summary>
        Public Colonnes As pStructure.nsBDStructure.nsDivers.zzStrAlias_TBL_TypeDonner
#End Region

#Region " Class Variable "
        ''' <summary>
        ''' Creates every collection, the options object and both last-row holders up front, so the
        ''' properties below return a usable object until a caller replaces one through its setter.
        ''' </summary>
        Public Sub New()
            Me.mvarclWhere = New zzCol_TBL_TypeDonner_PWhere
            Me.mvarclOrderBy = New zzCol_TBL_TypeDonner_POrderBy
            Me.mvarclSelect = New zzCol_TBL_TypeDonner_PSelect
            Me.mvarclOptions = New zClassOptionDeClass
            ' Both last-row holders start as empty rows so that zLoad can be called on them
            ' directly after the first insert or update.
            Me.mvarDernierAjouter = New TBL_TypeDonner_Ligne
            Me.mvarDernierModifier = New TBL_TypeDonner_Ligne
        End Sub


#End Region

#Region " Properties "
        ''' <summary>
        ''' Exposes the holder reloaded by Ajouter; assigning a different row object here makes the
        ''' next reload go into that object.
        ''' </summary>
        Public Property DernierAjouter() As TBL_TypeDonner_Ligne
            Get
                Return mvarDernierAjouter
            End Get
            Set(ByVal Value As TBL_TypeDonner_Ligne)
                mvarDernierAjouter = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the holder reloaded by Modifier; replacing it redirects the next reload in the
        ''' same way as DernierAjouter.
        ''' </summary>
        Public Property DernierModifier() As TBL_TypeDonner_Ligne
            Get
                Return mvarDernierModifier
            End Get
            Set(ByVal Value As TBL_TypeDonner_Ligne)
                mvarDernierModifier = Value
            End Set
        End Property


        ''' <summary>
        ''' Replacing the options object changes at once how Ajouter and Modifier check lengths and
        ''' whether they refresh the last-row holders.
        ''' </summary>
        Public Property clOptions() As zClassOptionDeClass
            Get
                Return mvarclOptions
            End Get
            Set(ByVal Value As zClassOptionDeClass)
                mvarclOptions = Value
            End Set
        End Property

        ''' <summary>
        ''' The where collection is read by every Affiche and AfficheID overload; a caller may swap
        ''' in another collection to reuse a prepared filter across tables or instances.
        ''' </summary>
        Public Property clWhere() As zzCol_TBL_TypeDonner_PWhere
            Get
                Return mvarclWhere
            End Get
            Set(ByVal Value As zzCol_TBL_TypeDonner_PWhere)
                mvarclWhere = Value
            End Set
        End Property

        ''' <summary>
        ''' The select collection is only read by the Affiche overloads that take no column
        ''' arguments; the column-based overloads build their own select list and ignore it.
        ''' </summary>
        Public Property clSelect() As zzCol_TBL_TypeDonner_PSelect
            Get
                Return mvarclSelect
            End Get
            Set(ByVal Value As zzCol_TBL_TypeDonner_PSelect)
                mvarclSelect = Value
            End Set
        End Property


        ''' <summary>
        ''' The order-by collection is appended after the where clause in every display query, again
        ''' only when Activer is on and it has entries.
        ''' </summary>
        Public Property clOrderBy() As zzCol_TBL_TypeDonner_POrderBy
            Get
                Return mvarclOrderBy
            End Get
            Set(ByVal Value As zzCol_TBL_TypeDonner_POrderBy)
                mvarclOrderBy = Value
            End Set
        End Property
#End Region

#Region " Convert Class Enum Property "
        ''' <summary>
        ''' Maps each column enum to its bracketed column name as used in the SQL text built here,
        ''' e.g. eTBL_TypeDonner.Nom gives "[Nom]".
        ''' </summary>
        Public Function EnumToString(ByVal pEnum As eTBL_TypeDonner) As String
            Select Case pEnum
                Case eTBL_TypeDonner.ID : Return "[ID]"
                Case eTBL_TypeDonner.Nom : Return "[Nom]"
                Case eTBL_TypeDonner.Prenom : Return "[Prenom]"
                Case eTBL_TypeDonner.Ages : Return "[Ages]"
                Case eTBL_TypeDonner.DateNaissance : Return "[DateNaissance]"
                Case eTBL_TypeDonner.ChampsLongeur50 : Return "[ChampsLongeur50]"
                Case eTBL_TypeDonner.ChampsReelDouble : Return "[ChampsReelDouble]"
                Case eTBL_TypeDonner.ChampsMemo : Return "[ChampsMemo]"
                Case eTBL_TypeDonner.ChampsOctet : Return "[ChampsOctet]"
                ' Any other value, including eTBL_TypeDonner.Aucun, reaches Case Else and the
                ' function ends without a Return, so it yields Nothing, the default for a String
                ' function.
                Case Else
            End Select
        End Function


        ''' <summary>
        ''' Gives the caption shown for a column: the HeaderText configured on
        ''' TBL_TypeDonner.Colonnes when it is not empty, otherwise the plain column name without
        ''' brackets, e.g. Ages with an empty HeaderText gives "Ages".
        ''' </summary>
        Public Function EnumToNomAffiche(ByVal pEnum As eTBL_TypeDonner) As String
            Select Case pEnum
                ' An empty HeaderText is the signal to fall back to the raw name; any non-empty
                ' text, even a single space, is returned unchanged.
                Case eTBL_TypeDonner.ID : If TBL_TypeDonner.Colonnes.ID.HeaderText = "" Then Return "ID" Else Return TBL_TypeDonner.Colonnes.ID.HeaderText
                Case eTBL_TypeDonner.Nom : If TBL_TypeDonner.Colonnes.Nom.HeaderText = "" Then Return "Nom" Else Return TBL_TypeDonner.Colonnes.Nom.HeaderText
                Case eTBL_TypeDonner.Prenom : If TBL_TypeDonner.Colonnes.Prenom.HeaderText = "" Then Return "Prenom" Else Return TBL_TypeDonner.Colonnes.Prenom.HeaderText
                Case eTBL_TypeDonner.Ages : If TBL_TypeDonner.Colonnes.Ages.HeaderText = "" Then Return "Ages" Else Return TBL_TypeDonner.Colonnes.Ages.HeaderText
                Case eTBL_TypeDonner.DateNaissance : If TBL_TypeDonner.Colonnes.DateNaissance.HeaderText = "" Then Return "DateNaissance" Else Return TBL_TypeDonner.Colonnes.DateNaissance.HeaderText
                Case eTBL_TypeDonner.ChampsLongeur50 : If TBL_TypeDonner.Colonnes.ChampsLongeur50.HeaderText = "" Then Return "ChampsLongeur50" Else Return TBL_TypeDonner.Colonnes.ChampsLongeur50.HeaderText
                Case eTBL_TypeDonner.ChampsReelDouble : If TBL_TypeDonner.Colonnes.ChampsReelDouble.HeaderText = "" Then Return "ChampsReelDouble" Else Return TBL_TypeDonner.Colonnes.ChampsReelDouble.HeaderText
                Case eTBL_TypeDonner.ChampsMemo : If TBL_TypeDonner.Colonnes.ChampsMemo.HeaderText = "" Then Return "ChampsMemo" Else Return TBL_TypeDonner.Colonnes.ChampsMemo.HeaderText
                Case eTBL_TypeDonner.ChampsOctet : If TBL_TypeDonner.Colonnes.ChampsOctet.HeaderText = "" Then Return "ChampsOctet" Else Return TBL_TypeDonner.Colonnes.ChampsOctet.HeaderText
                Case Else
            End Select
        End Function


        ''' <summary>
        ''' Chooses how a value for each column is written into SQL: Chaine_Cote puts it in single
        ''' quotes, Date_Diese between # signs, and the two Numeric kinds leave it bare; Update uses
        ''' this to format each assignment.
        ''' </summary>
        Public Function EnumToTypeDonne(ByVal pEnum As eTBL_TypeDonner) As EnumTypeDonnerSQL
            Select Case pEnum
                Case eTBL_TypeDonner.ID : Return EnumTypeDonnerSQL.Chaine_Cote
                Case eTBL_TypeDonner.Nom : Return EnumTypeDonnerSQL.Chaine_Cote
                Case eTBL_TypeDonner.Prenom : Return EnumTypeDonnerSQL.Chaine_Cote
                Case eTBL_TypeDonner.Ages : Return EnumTypeDonnerSQL.Numeric_SansPoint
                Case eTBL_TypeDonner.DateNaissance : Return EnumTypeDonnerSQL.Date_Diese
                Case eTBL_TypeDonner.ChampsLongeur50 : Return EnumTypeDonnerSQL.Chaine_Cote
                ' ChampsReelDouble is the only column mapped to Numeric_Point, while Ages and
                ' ChampsOctet use Numeric_SansPoint; in Update both kinds are built through the
                ' same RPoint call with False.
                Case eTBL_TypeDonner.ChampsReelDouble : Return EnumTypeDonnerSQL.Numeric_Point
                Case eTBL_TypeDonner.ChampsMemo : Return EnumTypeDonnerSQL.Chaine_Cote
                Case eTBL_TypeDonner.ChampsOctet : Return EnumTypeDonnerSQL.Numeric_SansPoint
            End Select
        End Function
#End Region

#Region " Update "
        ''' <summary>
        ''' One-column shortcut: fills the other two slots with Aucun and Nothing so the
        ''' three-column version skips them.
        ''' </summary>
        Public Function Update(ByVal pChamps1 As eTBL_TypeDonner, ByVal pValeur1 As Object, ByVal pWhere As String) As String
            Return Update(pChamps1, pValeur1, eTBL_TypeDonner.Aucun, Nothing, eTBL_TypeDonner.Aucun, Nothing, pWhere)
        End Function

        ''' <summary>
        ''' Two-column shortcut; the third slot is passed as Aucun so it contributes nothing to the
        ''' SET list.
        ''' </summary>
        Public Function Update(ByVal pChamps1 As eTBL_TypeDonner, ByVal pValeur1 As Object, ByVal pChamps2 As eTBL_TypeDonner, ByVal pValeur2 As Object, ByVal pWhere As String) As String
            Return Update(pChamps1, pValeur1, pChamps2, pValeur2, eTBL_TypeDonner.Aucun, Nothing, pWhere)
        End Function

        ''' <summary>
        ''' Builds and runs an UPDATE that sets up to three columns on the rows matched by pWhere,
        ''' which is appended verbatim after Where, and returns the SQL text it ran. Example:
        ''' Update(eTBL_TypeDonner.Ages, 30, "[ID] = 'A1'") builds only vChamp1 as "[Ages] = " plus
        ''' RPoint of "30" plus a space, giving "Update [TBL_TypeDonner] set [Ages] = … Where [ID] =
        ''' 'A1'".
        ''' </summary>
        Public Function Update(ByVal pChamps1 As eTBL_TypeDonner, ByVal pValeur1 As Object, ByVal pChamps2 As eTBL_TypeDonner, ByVal pValeur2 As Object, ByVal pChamps3 As eTBL_TypeDonner, ByVal pValeur3 As Object, ByVal pWhere As String) As String
            Dim vChamp1 As String
            Dim vChamp2 As String
            Dim vChamp3 As String
            ' Tracks whether a SET item has been written yet, so only the second and later items
            ' are preceded by a comma.
            Dim vFirst As Boolean = True

            ' Each value is converted with CType to the type its column kind needs; a value that
            ' cannot be converted, such as text passed for DateNaissance, raises an
            ' InvalidCastException before any SQL is executed.
            If pChamps1 <> eTBL_TypeDonner.Aucun Then
                Select Case EnumToTypeDonne(pChamps1)
                    Case EnumTypeDonnerSQL.Chaine_Cote : vChamp1 = EnumToString(pChamps1) & " = '" & RCote(CType(pValeur1, String)) & "' "
                    Case EnumTypeDonnerSQL.Date_Diese : vChamp1 = EnumToString(pChamps1) & " = #" & DateA(CType(pValeur1, Date)) & "# "
                    Case EnumTypeDonnerSQL.Numeric_Point : vChamp1 = EnumToString(pChamps1) & " = " & RPoint(CType(pValeur1, String), False) & " "
                    Case EnumTypeDonnerSQL.Numeric_SansPoint : vChamp1 = EnumToString(pChamps1) & " = " & RPoint(CType(pValeur1, String), False) & " "
                End Select
            End If
            ' Same formatting as the first slot, driven by the kind returned from EnumToTypeDonne
            ' for pChamps2.
            If pChamps2 <> eTBL_TypeDonner.Aucun Then
                Select Case EnumToTypeDonne(pChamps2)
                    Case EnumTypeDonnerSQL.Chaine_Cote : vChamp2 = EnumToString(pChamps2) & " = '" & RCote(CType(pValeur2, String)) & "' "
                    Case EnumTypeDonnerSQL.Date_Diese : vChamp2 = EnumToString(pChamps2) & " = #" & DateA(CType(pValeur2, Date)) & "# "
                    Case EnumTypeDonnerSQL.Numeric_Point : vChamp2 = EnumToString(pChamps2) & " = " & RPoint(CType(pValeur2, String), False) & " "
                    Case EnumTypeDonnerSQL.Numeric_SansPoint : vChamp2 = EnumToString(pChamps2) & " = " & RPoint(CType(pValeur2, String), False) & " "
                End Select
            End If
            ' Same formatting for the third slot; slots set to Aucun skip this block entirely and
            ' leave their vChamp variable unset.
            If pChamps3 <> eTBL_TypeDonner.Aucun Then
                Select Case EnumToTypeDonne(pChamps3)
                    Case EnumTypeDonnerSQL.Chaine_Cote : vChamp3 = EnumToString(pChamps3) & " = '" & RCote(CType(pValeur3, String)) & "' "
                    Case EnumTypeDonnerSQL.Date_Diese : vChamp3 = EnumToString(pChamps3) & " = #" & DateA(CType(pValeur3, Date)) & "# "
                    Case EnumTypeDonnerSQL.Numeric_Point : vChamp3 = EnumToString(pChamps3) & " = " & RPoint(CType(pValeur3, String), False) & " "
                    Case EnumTypeDonnerSQL.Numeric_SansPoint : vChamp3 = EnumToString(pChamps3) & " = " & RPoint(CType(pValeur3, String), False) & " "
                End Select
            End If

            ' The SET list is assembled in slot order 1, 2, 3, so the column order in the
            ' statement always follows the argument order, e.g. slots Nom and Ages give "[Nom] =
            ' '…' ,[Ages] = … ".
            Dim strSql As String = "Update [TBL_TypeDonner] set "
            If pChamps1 <> eTBL_TypeDonner.Aucun Then
                If vFirst Then
                    strSql &= vChamp1
                    vFirst = False
                Else
                    strSql &= "," & vChamp1
                End If
            End If
            If pChamps2 <> eTBL_TypeDonner.Aucun Then
                If vFirst Then
                    strSql &= vChamp2
                    vFirst = False
                Else
                    strSql &= "," & vChamp2
                End If
            End If
            If pChamps3 <> eTBL_TypeDonner.Aucun Then
                If vFirst Then
                    strSql &= vChamp3
                    vFirst = False
                Else
                    strSql &= "," & vChamp3
                End If
            End If

            ' pWhere is inserted exactly as given, so it must be a complete SQL condition written
            ' with the table's column names.
            strSql &= " Where " & pWhere
            ' The statement runs before the return, so the returned text is the one actually sent,
            ' which helps when logging or debugging a failed update.
            clBaseDonne.Execute(strSql)
            Return strSql
        End Function
#End Region

#Region " Ajouter "
        ''' <summary>
        ''' Ajouter un nouvelle enregistrement dans la table TBL_TypeDonner
        ''' </summary>
        Public Function Ajouter(ByVal pID As String, ByVal pNom As String, ByVal pPrenom As String, ByVal pAges As Long, ByVal pDateNaissance As Date, ByVal pChampsLongeur50 As String, ByVal pChampsReelDouble As Double, ByVal pChampsMemo As String, ByVal pChampsOctet As Byte) As String
            ' The length checks run only when VerifieTailleChamps is on; ID and ChampsLongeur50
            ' are checked against 50 characters, Nom and Prenom against 255, and the remaining
            ' text column ChampsMemo is not checked.
            If clOptions.VerifieTailleChamps Then
                ' Choosing OK keeps the first 50 characters, e.g. a 60-character ID becomes its
                ' first 50; choosing Cancel leaves the value whole and the insert still goes ahead
                ' with the long string.
                If Len(pID) > 50 Then If MsgBox("Depasement Capasiter [ID] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pID) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pID, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pID = Left(pID, 50)
                If Len(pNom) > 255 Then If MsgBox("Depasement Capasiter [Nom] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 255 & "] , Taille Texte Requette [" & Len(pNom) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pNom, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pNom = Left(pNom, 255)
                If Len(pPrenom) > 255 Then If MsgBox("Depasement Capasiter [Prenom] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 255 & "] , Taille Texte Requette [" & Len(pPrenom) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pPrenom, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pPrenom = Left(pPrenom, 255)
                ' Truncation changes only the local ByVal copies, so the caller's own variables
                ' keep their full values.
                If Len(pChampsLongeur50) > 50 Then If MsgBox("Depasement Capasiter [ChampsLongeur50] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pChampsLongeur50) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pChampsLongeur50, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pChampsLongeur50 = Left(pChampsLongeur50, 50)
            End If

            Dim strSql As String
            ' All nine columns are always written: text columns go through RCote inside single
            ' quotes, the date through DateA inside # signs, and Ages, ChampsReelDouble and
            ' ChampsOctet through RPoint with False.
            strSql = "Insert Into [TBL_TypeDonner]([ID],[Nom],[Prenom],[Ages],[DateNaissance],[ChampsLongeur50],[ChampsReelDouble],[ChampsMemo],[ChampsOctet]) " & _
                 "Values ('" & RCote(pID) & "','" & RCote(pNom) & "','" & RCote(pPrenom) & "'," & RPoint(pAges, False) & ",#" & DateA(pDateNaissance) & "#,'" & RCote(pChampsLongeur50) & "'," & RPoint(pChampsReelDouble, False) & ",'" & RCote(pChampsMemo) & "'," & RPoint(pChampsOctet, False) & ")"

            ' The insert is executed before the optional reload so that zLoad can find the new row
            ' by its ID.
            clBaseDonne.Execute(strSql)
            ' The reload uses pID after any truncation above, so it looks up the key that was
            ' actually inserted.
            If Me.clOptions.MAJ_DernierAjouter Then
                DernierAjouter.zLoad(pID)
            End If
        End Function
#End Region

#Region " Modifier "
        ''' <summary>
        ''' Modifie un enregistrement existant dans la table TBL_TypeDonner
        ''' </summary>
        Public Function Modifier(ByVal pID As String, ByVal pNom As String, ByVal pPrenom As String, ByVal pAges As Long, ByVal pDateNaissance As Date, ByVal pChampsLongeur50 As String, ByVal pChampsReelDouble As Double, ByVal pChampsMemo As String, ByVal pChampsOctet As Byte) As String
            ' Same length prompts as Ajouter with the same limits; they apply to the values
            ' written and also to the ID used in the Where clause.
            If clOptions.VerifieTailleChamps Then
                If Len(pID) > 50 Then If MsgBox("Depasement Capasiter [ID] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pID) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pID, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pID = Left(pID, 50)
                If Len(pNom) > 255 Then If MsgBox("Depasement Capasiter [Nom] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 255 & "] , Taille Texte Requette [" & Len(pNom) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pNom, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pNom = Left(pNom, 255)
                If Len(pPrenom) > 255 Then If MsgBox("Depasement Capasiter [Prenom] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 255 & "] , Taille Texte Requette [" & Len(pPrenom) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pPrenom, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pPrenom = Left(pPrenom, 255)
                If Len(pChampsLongeur50) > 50 Then If MsgBox("Depasement Capasiter [ChampsLongeur50] Tronquer la chaine ?" & vbCrLf & "Taille du champs [" & 50 & "] , Taille Texte Requette [" & Len(pChampsLongeur50) & "]" & vbCrLf & vbCrLf & "Contenu de la variable:" & vbCrLf & vbCrLf & pChampsLongeur50, MsgBoxStyle.OKCancel) = MsgBoxResult.Ok Then pChampsLongeur50 = Left(pChampsLongeur50, 50)
            End If

            ' Rewrites every non-key column of the row whose [ID] equals pID; ID itself is only
            ' used to find the row, so this method cannot change a key, and an ID that matches no
            ' row leaves the table unchanged.
            clBaseDonne.Execute("Update [TBL_TypeDonner] set  [Nom] = '" & RCote(pNom) & "',[Prenom] = '" & RCote(pPrenom) & "',[Ages] = " & RPoint(pAges, False) & ",[DateNaissance] = #" & DateA(pDateNaissance) & "#,[ChampsLongeur50] = '" & RCote(pChampsLongeur50) & "',[ChampsReelDouble] = " & RPoint(pChampsReelDouble, False) & ",[ChampsMemo] = '" & RCote(pChampsMemo) & "',[ChampsOctet] = " & RPoint(pChampsOctet, False) & " Where [ID] = '" & RCote(pID) & "'")

            ' Reloads DernierModifier from the same ID used in the Where clause, so it reflects
            ' the values just written when the row existed.
            If Me.clOptions.MAJ_DernierModifier Then
                DernierModifier.zLoad(pID)
            End If

        End Function
#End Region

#Region " Supprimer "
        ''' <summary>
        ''' Supprimer une ligne de la table TBL_TypeDonner
        ''' </summary>
        ''' <remarks>Supprime toute les lignes en fonction des parametres</remarks>
        Public Function Supprimer(Optional ByVal pID As Object = Nothing, Optional ByVal pNom As Object = Nothing, Optional ByVal pPrenom As Object = Nothing, Optional ByVal pAges As Object = Nothing, Optional ByVal pDateNaissance As Object = Nothing, Optional ByVal pChampsLongeur50 As Object = Nothing, Optional ByVal pChampsReelDouble As Object = Nothing, Optional ByVal pChampsMemo As Object = Nothing, Optional ByVal pChampsOctet As Object = Nothing) As String
            ' Starts as Nothing; each non-Nothing argument adds one equality test, and the tests
            ' are joined with " and " in the fixed column order ID, Nom, Prenom, Ages,
            ' DateNaissance, ChampsLongeur50, ChampsReelDouble, ChampsMemo, ChampsOctet.
            Dim strSql As String
            Dim vFirst As Boolean = True

            ' Omitting an optional argument leaves it Nothing, which is what excludes its column
            ' from the filter; there is no way to match a column against a NULL value through
            ' these parameters.
            If Not pID Is Nothing Then
                If vFirst Then
                    strSql = "[ID] = '" & RCote(pID) & "'"
                Else
                    strSql &= " and [ID] = '" & RCote(pID) & "'"
                End If

                vFirst = False
            End If

            If Not pNom Is Nothing Then
                If vFirst Then
                    strSql = "[Nom] = '" & RCote(pNom) & "'"
                Else
                    strSql &= " and [Nom] = '" & RCote(pNom) & "'"
                End If

                vFirst = False
            End If

            If Not pPrenom Is Nothing Then
                If vFirst Then
                    strSql = "[Prenom] = '" & RCote(pPrenom) & "'"
                Else
                    strSql &= " and [Prenom] = '" & RCote(pPrenom) & "'"
                End If

                vFirst = False
            End If

            ' Ages is concatenated as the object's own string form without RPoint, e.g. 30 gives
            ' "[Ages] = 30".
            If Not pAges Is Nothing Then
                If vFirst Then
                    strSql = "[Ages] = " & pAges & ""
                Else
                    strSql &= " and [Ages] = " & pAges & ""
                End If

                vFirst = False
            End If

            If Not pDateNaissance Is Nothing Then
                If vFirst Then
                    strSql = "[DateNaissance] = #" & DateA(pDateNaissance) & "#"
                Else
                    strSql &= " and [DateNaissance] = #" & DateA(pDateNaissance) & "#"
                End If

                vFirst = False
            End If

            If Not pChampsLongeur50 Is Nothing Then
                If vFirst Then
                    strSql = "[ChampsLongeur50] = '" & RCote(pChampsLongeur50) & "'"
                Else
                    strSql &= " and [ChampsLongeur50] = '" & RCote(pChampsLongeur50) & "'"
                End If

                vFirst = False
            End If

            ' ChampsReelDouble, unlike Ages and ChampsOctet, goes through RPoint with False before
            ' being placed in the condition.
            If Not pChampsReelDouble Is Nothing Then
                If vFirst Then
                    strSql = "[ChampsReelDouble] = " & RPoint(pChampsReelDouble, False) & ""
                Else
                    strSql &= " and [ChampsReelDouble] = " & RPoint(pChampsReelDouble, False) & ""
                End If

                vFirst = False
            End If

            If Not pChampsMemo Is Nothing Then
                If vFirst Then
                    strSql = "[ChampsMemo] = '" & RCote(pChampsMemo) & "'"
                Else
                    strSql &= " and [ChampsMemo] = '" & RCote(pChampsMemo) & "'"
                End If

                vFirst = False
            End If

            ' ChampsOctet is concatenated directly like Ages, e.g. 7 gives "[ChampsOctet] = 7".
            If Not pChampsOctet Is Nothing Then
                If vFirst Then
                    strSql = "[ChampsOctet] = " & pChampsOctet & ""
                Else
                    strSql &= " and [ChampsOctet] = " & pChampsOctet & ""
                End If

                vFirst = False
            End If

            ' When every argument was omitted strSql is still Nothing, which VB's = treats as
            ' equal to "", so the first branch runs and every row of the table is deleted. Example
            ' with filters: pNom "A" and pAges 30 give "DELETE FROM [TBL_TypeDonner] WHERE ([Nom]
            ' = '…' and [Ages] = 30)".
            If strSql = "" Then
                clBaseDonne.Execute("DELETE FROM [TBL_TypeDonner]")
            Else
                clBaseDonne.Execute("DELETE FROM [TBL_TypeDonner] WHERE (" & strSql & ")")
            End If

        End Function
#End Region

#Region " IDSuivant "
        ''' <summary>
        ''' Returns whatever Guid_NewString produces; AjouterID uses it as the key for a new row.
        ''' </summary>
        Public Function IDSuivant() As String
            Return Guid_NewString()
        End Function
#End Region

#Region " Ajouter "
        ''' <summary>
        ''' Inserts a row under a freshly generated key and hands that key back, so callers do not
        ''' need to pick an ID themselves.
        ''' </summary>
        Public Function AjouterID(ByVal pNom As String, ByVal pPrenom As String, ByVal pAges As Long, ByVal pDateNaissance As Date, ByVal pChampsLongeur50 As String, ByVal pChampsReelDouble As Double, ByVal pChampsMemo As String, ByVal pChampsOctet As Byte) As String
            Dim vID As String = IDSuivant()

            ' Goes through Ajouter, so the length prompts and the optional DernierAjouter reload
            ' apply here too.
            Ajouter(vID, pNom, pPrenom, pAges, pDateNaissance, pChampsLongeur50, pChampsReelDouble, pChampsMemo, pChampsOctet)

            ' Returns the generated key as it was before Ajouter; a truncation inside Ajouter
            ' would alter only Ajouter's own copy and not this value.
            Return vID
        End Function
#End Region

#Region " Affiche ComboBox "
        ''' <summary>
        ''' Affiche un ensemble de donnees dans un objet ComboBox 
        ''' </summary>
        ''' <remarks>Utilise clWhere pour les filtres, clSelect pour le select et clOrderBy pour l'order by</remarks>
        Public Function Affiche(ByRef pCombo As System.Windows.Forms.ComboBox)
            ' Fills a ComboBox from the query described by clSelect, with the optional where and
            ' order-by clauses appended after it.
            Dim strSql As String

            ' With an empty select collection nothing is queried and the combo is left as it was.
            If clSelect.count > 0 Then
                strSql = clSelect.Sql(True)
                ' VB's And evaluates both operands, so clWhere.count is read even when Activer is
                ' off; either condition false keeps the clause out of the query.
                If clWhere.Activer And clWhere.count > 0 Then strSql &= " " & clWhere.Sql()
                ' Order-by always follows the where clause so the appended SQL stays in a valid
                ' order.
                If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()

                clBaseDonne.Affiche(strSql, pCombo)
            End If
        End Function

        ''' <summary>
        ''' Fills a ComboBox with the values of a single column, ignoring clSelect but still
        ''' honouring clWhere and clOrderBy.
        ''' </summary>
        Public Function Affiche(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As eTBL_TypeDonner)
            Dim strSql As String

            ' Only enum values greater than zero produce a query; any other value leaves the combo
            ' untouched.
            If pChamps > 0 Then
                ' strSql starts as Nothing and VB's &= treats that as an empty string, so the
                ' result begins with "Select ".
                strSql &= "Select " & RObjectDBEntoure(EnumToString(pChamps), ModgenBD.TypeBase) & " From [TBL_TypeDonner]"
                If clWhere.Activer And clWhere.count > 0 Then strSql &= " " & clWhere.Sql()
                If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()
                clBaseDonne.Affiche(strSql, pCombo)
            End If
        End Function

#End Region

#Region " Affiche ComboBox_2 "
        ''' <summary>
        ''' Affiche un ensemble de donnees dans un objet ComboBox Et Renvoit un object Hashtable
        ''' </summary>
        ''' <returns>
        ''' Renvoit l'object Hashtable
        ''' </returns>
        ''' <remarks>Utilise clWhere pour les filtres et clOrderBy pour l'order by</remarks>
        Public Function Affiche(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As eTBL_TypeDonner, ByVal pClef As eTBL_TypeDonner) As Hashtable
            ' Same single-column query as the two-argument overload, with an optional second
            ' column pClef whose values come back in the Hashtable produced by
            ' clBaseDonne.Affiche.
            Dim strSql As String

            If pChamps > 0 Then
                strSql &= "Select " & RObjectDBEntoure(EnumToString(pChamps), ModgenBD.TypeBase) & ""
                ' pClef is added as the second selected column only when it is greater than zero;
                ' otherwise only the display column is read.
                If pClef > 0 Then strSql &= "," & RObjectDBEntoure(EnumToString(pClef), ModgenBD.TypeBase)
                strSql &= " From [TBL_TypeDonner]"
                If clWhere.Activer And clWhere.count > 0 Then strSql &= " " & clWhere.Sql()
                If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()
                ' When pChamps is not greater than zero the function falls through the empty Else
                ' and returns Nothing, so callers should check the result before using it.
                Return clBaseDonne.Affiche(strSql, pCombo)
            Else
            End If
        End Function
#End Region

#Region " Affiche ListBox "
        ''' <summary>
        ''' Affiche un ensemble de donnees dans un objet ListBox
        ''' </summary>
        ''' <remarks>Utilise clWhere pour les filtres, clSelect pour le select et clOrderBy pour l'order by</remarks>
        Public Function Affiche(ByRef pList As System.Windows.Forms.ListBox)
            ' Same rules as the first ComboBox overload but for a ListBox: nothing happens unless
            ' clSelect has at least one entry.
            Dim strSql As String
            If clSelect.count > 0 Then
                strSql = clSelect.Sql(True)
                If clWhere.Activer And clWhere.count > 0 Then strSql &= " " & clWhere.Sql()
                If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()

                clBaseDonne.Affiche(strSql, pList)
            End If
        End Function
#End Region

#Region " Affiche ListView "
        ''' <summary>
        ''' Fills a ListView with up to nine chosen columns, returning the SQL used. Two strings
        ''' grow in step: strSql gets the column list, and strNom gets the display captions
        ''' separated by "|", which is passed to clBaseDonne.Affiche for the headers.
        ''' </summary>
        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner, ByVal Colonne7 As eTBL_TypeDonner, ByVal Colonne8 As eTBL_TypeDonner, ByVal Colonne9 As eTBL_TypeDonner) As String
            Dim vFirstChamps As Boolean = True
            Dim strNom As String
            Dim strSql As String

            ' Columns are added in argument order, and any argument not greater than zero, such as
            ' Aucun, is skipped, so gaps are allowed, e.g. Colonne1 Nom, Colonne2 Aucun, Colonne3
            ' Ages selects Nom then Ages.
            strSql &= "Select "
            ' vFirstChamps suppresses the leading comma and "|" for the first kept column only;
            ' with Nom and Ages and empty HeaderText values strNom becomes "Nom|Ages".
            If Colonne1 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne1), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne1) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne1), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne1)
                End If
            End If
            If Colonne2 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne2), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne2) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne2), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne2)
                End If
            End If
            If Colonne3 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne3), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne3) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne3), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne3)
                End If
            End If
            If Colonne4 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne4), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne4) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne4), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne4)
                End If
            End If
            If Colonne5 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne5), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne5) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne5), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne5)
                End If
            End If
            If Colonne6 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne6), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne6) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne6), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne6)
                End If
            End If
            If Colonne7 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne7), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne7) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne7), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne7)
                End If
            End If
            If Colonne8 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne8), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne8) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne8), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne8)
                End If
            End If
            If Colonne9 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne9), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne9) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne9), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne9)
                End If
            End If

            ' The table name is fixed; the shared where and order-by collections are added after
            ' it in the same way as in the other display methods.
            strSql &= " From [TBL_TypeDonner]"
            ' Here the where text is joined with two spaces instead of one; either spacing gives
            ' the same SQL.
            If clWhere.Activer And clWhere.count > 0 Then strSql &= "  " & clWhere.Sql()
            If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()

            ' The True argument together with strNom is what differs from the clSelect-based
            ' ListView overload, which passes False and an empty caption string.
            clBaseDonne.Affiche(strSql, pListeView, True, strNom)

            ' Returns the exact SELECT text, which callers can log or reuse to see what was
            ' displayed.
            Return strSql
        End Function

        ''' <summary>
        ''' The one- to eight-column overloads below all forward to the nine-column version, padding
        ''' the unused positions with Aucun so they are skipped.
        ''' </summary>
        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, Colonne2, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, Colonne2, Colonne3, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, Colonne2, Colonne3, Colonne4, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, Colonne6, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner, ByVal Colonne7 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, Colonne6, Colonne7, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner, ByVal Colonne7 As eTBL_TypeDonner, ByVal Colonne8 As eTBL_TypeDonner) As String
            Return Affiche(pListeView, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, Colonne6, Colonne7, Colonne8, eTBL_TypeDonner.Aucun)
        End Function

        ''' <summary>
        ''' ListView fill driven by clSelect instead of explicit columns.
        ''' </summary>
        Public Function Affiche(ByRef pListeView As System.Windows.Forms.ListView)
            Dim strSql As String
            ' The query text is built even when clSelect is empty, but it is only executed when
            ' clSelect holds entries, so an empty collection leaves the list view unchanged.
            strSql = clSelect.Sql(False)
            If clWhere.Activer And clWhere.count > 0 Then strSql &= " " & clWhere.Sql()
            If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()

            ' False and an empty caption string are passed here, unlike the column-based overload
            ' which passes True and the "|" caption list.
            If clSelect.count > 0 Then clBaseDonne.Affiche(strSql, pListeView, False, "")
        End Function
#End Region

#Region " Affiche DataGrid "
        ''' <summary>
        ''' Shared settings and state for the DataGrid display path; because every member is Shared,
        ''' all instances and all grids showing this table use one set of flags and one loaded
        ''' table.
        ''' </summary>
        Public Class clDataGridOption

            ''' <summary>
            ''' Holds the table most recently loaded by the DataGrid Affiche; AppliqueStyle and
            ''' Update both work on it, so Affiche must have run first.
            ''' </summary>
            Public Shared lDataTable_DataGrid As Struct_BD_DataTable
            ''' <summary>
            ''' The three Allow flags are passed to DataGrid_Access by each DataGrid Affiche, and
            ''' all default to False.
            ''' </summary>
            Public Shared AllowDelete As Boolean = False
            Public Shared AllowEdit As Boolean = False
            Public Shared AllowNew As Boolean = False
            ''' <summary>
            ''' When True, the DataGrid Affiche always selects [ID] first and hides it, and
            ''' AppliqueStyle then drops the ID column style instead of adding it; both parts rely
            ''' on this one flag.
            ''' </summary>
            Public Shared AutoAddPKey As Boolean = True
            ''' <summary>
            ''' When True, each DataGrid Affiche calls AppliqueStyle itself after binding; otherwise
            ''' the caller must call it to get the configured column styles.
            ''' </summary>
            Public Shared AppliqueStyleInAffiche As Boolean = False

            ''' <summary>
            ''' Builds one DataGridTableStyle for the loaded table: for each of its columns whose
            ''' lower-cased name is one of the nine known names, a column style is created according
            ''' to that column's Style setting in TBL_TypeDonner.Colonnes and then given mapping,
            ''' caption, width, read-only, format, alignment and null text.
            ''' </summary>
            Public Shared Function AppliqueStyle(ByRef pDataGrid As System.Windows.Forms.DataGrid)
                ' False keeps the new table style from taking default column styles, so only the
                ' styles added in the loop appear in it.
                Dim MyDataGrid_TableStyle As New System.Windows.Forms.DataGridTableStyle(False)
                Dim i As Integer
                Dim lColumnName As String
                ' The column variables are typed As Object so one variable can hold a bool, combo,
                ' date picker or text column; properties such as TrueValue or Format are therefore
                ' resolved late, at run time.
                Dim MyDataGrid_Column_ID As Object
                Dim MyDataGrid_Column_Nom As Object
                Dim MyDataGrid_Column_Prenom As Object
                Dim MyDataGrid_Column_Ages As Object
                Dim MyDataGrid_Column_DateNaissance As Object
                Dim MyDataGrid_Column_ChampsLongeur50 As Object
                Dim MyDataGrid_Column_ChampsReelDouble As Object
                Dim MyDataGrid_Column_ChampsMemo As Object
                Dim MyDataGrid_Column_ChampsOctet As Object
                Dim lInfoChamps As nsStructure.ModStructure.Struct_InfoChamps

                ' Walks the loaded table's columns in their query order, so the grid shows the
                ' styled columns in the order they were selected.
                For i = 0 To lDataTable_DataGrid.lDataTable.Columns.Count - 1
                    ' Names are compared in lower case, so a column returned as "NOM" or "nom"
                    ' still matches the "nom" case; any column name outside the nine known ones
                    ' gets no column style.
                    lColumnName = lDataTable_DataGrid.lDataTable.Columns(i).ColumnName.ToLower

                    Select Case lColumnName
                        Case "id"
                            ' Picks the column style type from the configured Style: CheckBox
                            ' gives a bool column, Combo a combo column over Valeurs,
                            ' DateTimePicker a date picker column, and LinkLabel or Text a plain
                            ' text box column.
                            Select Case TBL_TypeDonner.Colonnes.ID.Style
                                ' For a check box, AllowNull False keeps the cell to two states,
                                ' and when InfoChamps reports the stored field as numeric the two
                                ' states are mapped to 0 and 1 instead of a Boolean.
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_ID = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_ID.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "ID")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_ID.FalseValue = 0
                                        MyDataGrid_Column_ID.TrueValue = 1
                                    End If
                                ' An unset or empty Valeurs collection only triggers an
                                ' informational message; the combo column is still created and
                                ' will simply offer no choices.
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.ID.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ID.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.ID.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ID.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    ' The combo column receives the Valeurs collection configured
                                    ' for this column as its list of choices.
                                    MyDataGrid_Column_ID = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.ID.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_ID = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_ID = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_ID = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            ' Every column style maps to its column name and takes its caption
                            ' from EnumToNomAffiche, so HeaderText set on Colonnes is honoured and
                            ' an empty one falls back to the column name.
                            With MyDataGrid_Column_ID
                                .MappingName = "ID"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.ID)
                                ' A configured width of 0 means no width was chosen, and the
                                ' column gets 100 instead.
                                If TBL_TypeDonner.Colonnes.ID.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.ID.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.ID.ReadOnly
                                ' Format is skipped for check box columns because
                                ' DataGridBoolColumn has no Format property and the late-bound
                                ' assignment would fail at run time.
                                If Not TBL_TypeDonner.Colonnes.ID.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.ID.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.ID.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.ID.Alignment
                                If TBL_TypeDonner.Colonnes.ID.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.ID.NullText
                            End With

                            ' With AutoAddPKey on, the ID column is fetched only as a hidden key,
                            ' so its style is disposed rather than shown; with it off, ID is added
                            ' like any other column.
                            If Not AutoAddPKey Then MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_ID) Else MyDataGrid_Column_ID.Dispose()
                            MyDataGrid_Column_ID = Nothing

                        Case "nom"
                            Select Case TBL_TypeDonner.Colonnes.Nom.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_Nom = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_Nom.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "Nom")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_Nom.FalseValue = 0
                                        MyDataGrid_Column_Nom.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.Nom.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.Nom.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.Nom.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.Nom.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_Nom = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.Nom.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_Nom = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_Nom = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_Nom = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_Nom
                                .MappingName = "Nom"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.Nom)
                                If TBL_TypeDonner.Colonnes.Nom.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.Nom.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.Nom.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.Nom.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.Nom.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.Nom.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.Nom.Alignment
                                If TBL_TypeDonner.Colonnes.Nom.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.Nom.NullText
                            End With

                            ' Nom and every later known column are always added to the table
                            ' style, with no flag that can hide them.
                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_Nom)
                            MyDataGrid_Column_Nom = Nothing

                        Case "prenom"
                            Select Case TBL_TypeDonner.Colonnes.Prenom.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_Prenom = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_Prenom.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "Prenom")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_Prenom.FalseValue = 0
                                        MyDataGrid_Column_Prenom.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.Prenom.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.Prenom.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.Prenom.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.Prenom.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_Prenom = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.Prenom.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_Prenom = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_Prenom = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_Prenom = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_Prenom
                                .MappingName = "Prenom"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.Prenom)
                                If TBL_TypeDonner.Colonnes.Prenom.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.Prenom.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.Prenom.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.Prenom.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.Prenom.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.Prenom.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.Prenom.Alignment
                                If TBL_TypeDonner.Colonnes.Prenom.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.Prenom.NullText
                            End With

                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_Prenom)
                            MyDataGrid_Column_Prenom = Nothing

                        Case "ages"
                            Select Case TBL_TypeDonner.Colonnes.Ages.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_Ages = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_Ages.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "Ages")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_Ages.FalseValue = 0
                                        MyDataGrid_Column_Ages.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.Ages.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.Ages.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.Ages.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.Ages.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_Ages = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.Ages.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_Ages = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_Ages = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_Ages = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_Ages
                                .MappingName = "Ages"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.Ages)
                                If TBL_TypeDonner.Colonnes.Ages.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.Ages.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.Ages.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.Ages.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.Ages.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.Ages.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.Ages.Alignment
                                If TBL_TypeDonner.Colonnes.Ages.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.Ages.NullText
                            End With

                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_Ages)
                            MyDataGrid_Column_Ages = Nothing

                        Case "datenaissance"
                            Select Case TBL_TypeDonner.Colonnes.DateNaissance.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_DateNaissance = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_DateNaissance.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "DateNaissance")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_DateNaissance.FalseValue = 0
                                        MyDataGrid_Column_DateNaissance.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.DateNaissance.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.DateNaissance.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.DateNaissance.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.DateNaissance.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_DateNaissance = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.DateNaissance.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_DateNaissance = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_DateNaissance = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_DateNaissance = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_DateNaissance
                                .MappingName = "DateNaissance"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.DateNaissance)
                                If TBL_TypeDonner.Colonnes.DateNaissance.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.DateNaissance.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.DateNaissance.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.DateNaissance.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.DateNaissance.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.DateNaissance.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.DateNaissance.Alignment
                                If TBL_TypeDonner.Colonnes.DateNaissance.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.DateNaissance.NullText
                            End With

                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_DateNaissance)
                            MyDataGrid_Column_DateNaissance = Nothing

                        Case "champslongeur50"
                            Select Case TBL_TypeDonner.Colonnes.ChampsLongeur50.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_ChampsLongeur50 = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_ChampsLongeur50.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "ChampsLongeur50")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_ChampsLongeur50.FalseValue = 0
                                        MyDataGrid_Column_ChampsLongeur50.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.ChampsLongeur50.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsLongeur50.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.ChampsLongeur50.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsLongeur50.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_ChampsLongeur50 = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.ChampsLongeur50.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_ChampsLongeur50 = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_ChampsLongeur50 = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_ChampsLongeur50 = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_ChampsLongeur50
                                .MappingName = "ChampsLongeur50"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.ChampsLongeur50)
                                If TBL_TypeDonner.Colonnes.ChampsLongeur50.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.ChampsLongeur50.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.ChampsLongeur50.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.ChampsLongeur50.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.ChampsLongeur50.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.ChampsLongeur50.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.ChampsLongeur50.Alignment
                                If TBL_TypeDonner.Colonnes.ChampsLongeur50.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.ChampsLongeur50.NullText
                            End With

                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_ChampsLongeur50)
                            MyDataGrid_Column_ChampsLongeur50 = Nothing

                        Case "champsreeldouble"
                            Select Case TBL_TypeDonner.Colonnes.ChampsReelDouble.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_ChampsReelDouble = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_ChampsReelDouble.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "ChampsReelDouble")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_ChampsReelDouble.FalseValue = 0
                                        MyDataGrid_Column_ChampsReelDouble.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.ChampsReelDouble.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsReelDouble.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.ChampsReelDouble.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsReelDouble.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_ChampsReelDouble = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.ChampsReelDouble.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_ChampsReelDouble = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_ChampsReelDouble = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_ChampsReelDouble = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_ChampsReelDouble
                                .MappingName = "ChampsReelDouble"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.ChampsReelDouble)
                                If TBL_TypeDonner.Colonnes.ChampsReelDouble.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.ChampsReelDouble.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.ChampsReelDouble.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.ChampsReelDouble.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.ChampsReelDouble.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.ChampsReelDouble.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.ChampsReelDouble.Alignment
                                If TBL_TypeDonner.Colonnes.ChampsReelDouble.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.ChampsReelDouble.NullText
                            End With

                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_ChampsReelDouble)
                            MyDataGrid_Column_ChampsReelDouble = Nothing

                        Case "champsmemo"
                            Select Case TBL_TypeDonner.Colonnes.ChampsMemo.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_ChampsMemo = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_ChampsMemo.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "ChampsMemo")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_ChampsMemo.FalseValue = 0
                                        MyDataGrid_Column_ChampsMemo.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.ChampsMemo.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsMemo.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.ChampsMemo.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsMemo.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_ChampsMemo = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.ChampsMemo.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_ChampsMemo = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_ChampsMemo = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_ChampsMemo = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_ChampsMemo
                                .MappingName = "ChampsMemo"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.ChampsMemo)
                                If TBL_TypeDonner.Colonnes.ChampsMemo.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.ChampsMemo.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.ChampsMemo.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.ChampsMemo.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.ChampsMemo.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.ChampsMemo.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.ChampsMemo.Alignment
                                If TBL_TypeDonner.Colonnes.ChampsMemo.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.ChampsMemo.NullText
                            End With

                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_ChampsMemo)
                            MyDataGrid_Column_ChampsMemo = Nothing

                        Case "champsoctet"
                            Select Case TBL_TypeDonner.Colonnes.ChampsOctet.Style
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.CheckBox
                                    MyDataGrid_Column_ChampsOctet = New System.Windows.Forms.DataGridBoolColumn
                                    MyDataGrid_Column_ChampsOctet.AllowNull = False
                                    lInfoChamps = nsStructure.ModStructure.InfoChamps("TBL_TypeDonner", "ChampsOctet")
                                    If lInfoChamps.IsNumeric Then
                                        MyDataGrid_Column_ChampsOctet.FalseValue = 0
                                        MyDataGrid_Column_ChampsOctet.TrueValue = 1
                                    End If
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Combo
                                    If TBL_TypeDonner.Colonnes.ChampsOctet.Valeurs Is Nothing Then
                                        MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsOctet.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    Else
                                        If TBL_TypeDonner.Colonnes.ChampsOctet.Valeurs.Count = 0 Then MsgBox("Vous n'avez pas specifier de valeurs dans nsCourse.TBL_TypeDonner.Colonne.ChampsOctet.Valeurs" & vbCrLf & "Votre ComboBox sera vide", MsgBoxStyle.Information)
                                    End If
                                    MyDataGrid_Column_ChampsOctet = New nsFunction.classDataGrid_ComboColumn(TBL_TypeDonner.Colonnes.ChampsOctet.Valeurs)
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.DateTimePicker
                                    MyDataGrid_Column_ChampsOctet = New nsFunction.classDataGrid_TimePickerColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.LinkLabel
                                    MyDataGrid_Column_ChampsOctet = New System.Windows.Forms.DataGridTextBoxColumn
                                Case Is = nsFunction.ModFonction.EnumDataGridStyle.Text
                                    MyDataGrid_Column_ChampsOctet = New System.Windows.Forms.DataGridTextBoxColumn
                            End Select
                            With MyDataGrid_Column_ChampsOctet
                                .MappingName = "ChampsOctet"
                                .HeaderText = TBL_TypeDonner.EnumToNomAffiche(eTBL_TypeDonner.ChampsOctet)
                                If TBL_TypeDonner.Colonnes.ChampsOctet.Width = 0 Then .Width = 100 Else .Width = TBL_TypeDonner.Colonnes.ChampsOctet.Width
                                .ReadOnly = TBL_TypeDonner.Colonnes.ChampsOctet.ReadOnly
                                If Not TBL_TypeDonner.Colonnes.ChampsOctet.Style = ModFonction.EnumDataGridStyle.CheckBox Then
                                    If TBL_TypeDonner.Colonnes.ChampsOctet.Format <> "" Then .Format = TBL_TypeDonner.Colonnes.ChampsOctet.Format Else .Format = ""
                                End If
                                .Alignment = TBL_TypeDonner.Colonnes.ChampsOctet.Alignment
                                If TBL_TypeDonner.Colonnes.ChampsOctet.NullText = "" Then .NullText = "" Else .NullText = TBL_TypeDonner.Colonnes.ChampsOctet.NullText
                            End With

                            MyDataGrid_TableStyle.GridColumnStyles.Add(MyDataGrid_Column_ChampsOctet)
                            MyDataGrid_Column_ChampsOctet = Nothing

                    End Select
                Next i
                ' The table style matches the loaded table by its name; if the names differ the
                ' grid does not apply the style.
                MyDataGrid_TableStyle.MappingName = lDataTable_DataGrid.lDataTable.TableName
                ' Existing styles are cleared first so the grid carries exactly this one style
                ' after each call, even when AppliqueStyle is called repeatedly.
                pDataGrid.TableStyles.Clear()
                pDataGrid.TableStyles.Add(MyDataGrid_TableStyle)
                MyDataGrid_TableStyle = Nothing
            End Function

            ''' <summary>
            ''' Sends the changes made in the grid back through the shared table's own Update; it
            ''' works only after a DataGrid Affiche has loaded that table.
            ''' </summary>
            Public Shared Function Update()
                lDataTable_DataGrid.Update()
            End Function

        End Class


        ''' <summary>
        ''' Loads up to nine columns into the shared clDataGridOption table and binds it to the
        ''' DataGrid, returning the SELECT text. Column handling matches the ListView version,
        ''' except that [ID] may be forced in first.
        ''' </summary>
        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner, ByVal Colonne7 As eTBL_TypeDonner, ByVal Colonne8 As eTBL_TypeDonner, ByVal Colonne9 As eTBL_TypeDonner) As String
            Dim vFirstChamps As Boolean = True
            Dim strNom As String
            Dim strSql As String

            strSql &= "Select "
            ' With AutoAddPKey on, [ID] is written first and vFirstChamps is cleared, so the first
            ' chosen column is preceded by a comma, e.g. Colonne1 Nom gives "Select [ID],…Nom…
            ' From [TBL_TypeDonner]".
            If clDataGridOption.AutoAddPKey Then
                vFirstChamps = False
                strSql &= "[ID]"
            End If
            ' Columns not greater than zero are skipped exactly as in the ListView overload;
            ' strNom is built here in the same way.
            If Colonne1 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne1), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne1) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne1), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne1)
                End If
            End If
            If Colonne2 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne2), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne2) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne2), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne2)
                End If
            End If
            If Colonne3 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne3), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne3) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne3), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne3)
                End If
            End If
            If Colonne4 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne4), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne4) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne4), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne4)
                End If
            End If
            If Colonne5 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne5), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne5) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne5), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne5)
                End If
            End If
            If Colonne6 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne6), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne6) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne6), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne6)
                End If
            End If
            If Colonne7 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne7), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne7) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne7), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne7)
                End If
            End If
            If Colonne8 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne8), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne8) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne8), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne8)
                End If
            End If
            If Colonne9 > 0 Then
                If vFirstChamps Then
                    vFirstChamps = False
                    strSql &= RObjectDBEntoure(EnumToString(Colonne9), ModgenBD.TypeBase) & ""
                    strNom &= EnumToNomAffiche(Colonne9) & ""
                Else
                    strSql &= "," & RObjectDBEntoure(EnumToString(Colonne9), ModgenBD.TypeBase) & ""
                    strNom &= "|" & EnumToNomAffiche(Colonne9)
                End If
            End If

            strSql &= " From [TBL_TypeDonner]"
            If clWhere.Activer And clWhere.count > 0 Then strSql &= "  " & clWhere.Sql()
            If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()
            ' The result replaces the shared table used by AppliqueStyle and
            ' clDataGridOption.Update, so a second grid filled through this method takes over that
            ' shared state from the first.
            clDataGridOption.lDataTable_DataGrid.Enregistrement(ModgenBD.clBaseDonne.BaseDonne, strSql, False, False, False)
            ' Column 0 is [ID] whenever AutoAddPKey is on, so hiding it keeps the key in the data
            ' for updates while the grid does not display it.
            If clDataGridOption.AutoAddPKey Then clDataGridOption.lDataTable_DataGrid.lDataTable.Columns(0).ColumnMapping = System.Data.MappingType.Hidden
            ' Binding happens before the access flags and the style are applied, so both act on
            ' the grid already showing this table.
            pDataGrid.DataSource = clDataGridOption.lDataTable_DataGrid.lDataTable
            ' The three shared Allow flags decide whether the grid lets the user delete, edit or
            ' add rows.
            nsFunction.ModFonction.DataGrid_Access(pDataGrid, clDataGridOption.AllowDelete, clDataGridOption.AllowEdit, clDataGridOption.AllowNew)
            ' AppliqueStyle reads the shared table just bound above, so its column styles line up
            ' with this query's columns.
            If clDataGridOption.AppliqueStyleInAffiche Then clDataGridOption.AppliqueStyle(pDataGrid)
            Return strSql
        End Function

        ''' <summary>
        ''' The one- to eight-column DataGrid overloads below forward to the nine-column version,
        ''' padding the rest with Aucun.
        ''' </summary>
        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, Colonne2, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, Colonne2, Colonne3, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, Colonne2, Colonne3, Colonne4, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, Colonne6, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner, ByVal Colonne7 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, Colonne6, Colonne7, eTBL_TypeDonner.Aucun, eTBL_TypeDonner.Aucun)
        End Function

        Public Function Affiche(ByRef pDataGrid As System.Windows.Forms.DataGrid, ByVal Colonne1 As eTBL_TypeDonner, ByVal Colonne2 As eTBL_TypeDonner, ByVal Colonne3 As eTBL_TypeDonner, ByVal Colonne4 As eTBL_TypeDonner, ByVal Colonne5 As eTBL_TypeDonner, ByVal Colonne6 As eTBL_TypeDonner, ByVal Colonne7 As eTBL_TypeDonner, ByVal Colonne8 As eTBL_TypeDonner) As String
            Return Affiche(pDataGrid, Colonne1, Colonne2, Colonne3, Colonne4, Colonne5, Colonne6, Colonne7, Colonne8, eTBL_TypeDonner.Aucun)
        End Function
#End Region

#Region " AfficheID "

        ''' <summary>
        ''' Uses the ID column as the value member, so SelectedValue on the combo gives the row key
        ''' while the chosen column is displayed.
        ''' </summary>
        Public Function AfficheID(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As eTBL_TypeDonner) As System.Data.DataTable
            Return AfficheID(pCombo, pChamps, eTBL_TypeDonner.ID)
        End Function

        ''' <summary>
        ''' Binds a ComboBox to a two-column table, key first and display column second, and returns
        ''' that table so the caller can reuse it.
        ''' </summary>
        Public Function AfficheID(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As eTBL_TypeDonner, ByVal pPKEY As eTBL_TypeDonner) As System.Data.DataTable
            Dim strChampsName As String = RObjectDBEntoure(EnumToString(pChamps), ModgenBD.TypeBase)
            Dim strPKeyName As String = RObjectDBEntoure(EnumToString(pPKEY), ModgenBD.TypeBase)
            Dim strSql As String
            Dim lDataTable As Struct_BD_DataTable

            ' Only enum values greater than zero produce a query; otherwise the combo is left
            ' unbound and the function returns Nothing.
            If pChamps > 0 Then
                strSql &= "Select " & strPKeyName & "," & strChampsName & " From [TBL_TypeDonner]"

                If clWhere.Activer And clWhere.count > 0 Then strSql &= " " & clWhere.Sql()
                If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()
                ' The query honours the shared where and order-by collections, like the other
                ' display methods.
                lDataTable.Enregistrement(ModgenBD.clBaseDonne.BaseDonne, strSql, True, True, True)

                ' The member names are passed through RObjectDBEntoureNO because DisplayMember and
                ' ValueMember need the plain DataTable column names, while the SQL used the
                ' wrapped forms.
                pCombo.DisplayMember = RObjectDBEntoureNO(strChampsName, ModgenBD.TypeBase)
                pCombo.ValueMember = RObjectDBEntoureNO(strPKeyName, ModgenBD.TypeBase)
                ' The DataTable reference is read out of the holder before Destruct is called on
                ' it, and that reference is what gets bound and returned.
                Dim myDataTable As DataTable = lDataTable.lDataTable
                lDataTable.Destruct()
                ' Display and value members are already set when DataSource is assigned, so the
                ' combo binds directly to the intended columns.
                pCombo.DataSource = myDataTable
                Return myDataTable
            Else
            End If

        End Function

        ''' <summary>
        ''' Variant whose display part is a caller-supplied SQL expression instead of a single
        ''' column, for example a concatenation of two columns, exposed under a fixed alias.
        ''' </summary>
        Public Function AfficheID(ByRef pCombo As System.Windows.Forms.ComboBox, ByVal pChamps As String, ByVal pPKEY As eTBL_TypeDonner) As System.Data.DataTable
            Dim strChampsName As String = "ChampsConcatener_ComboBox"
            ' The expression is inserted into the SELECT as given and renamed to
            ' ChampsConcatener_ComboBox, so the display member does not depend on what the
            ' expression contains.
            Dim strChampsNameSelect As String = pChamps & " as " & strChampsName
            Dim strPKeyName As String = RObjectDBEntoure(EnumToString(pPKEY), ModgenBD.TypeBase)
            Dim strSql As String
            Dim lDataTable As Struct_BD_DataTable

            ' An empty expression builds no query and the function returns Nothing.
            If pChamps <> "" Then
                strSql &= "Select " & strPKeyName & "," & strChampsNameSelect & " From [TBL_TypeDonner]"

                If clWhere.Activer And clWhere.count > 0 Then strSql &= " " & clWhere.Sql()
                If clOrderBy.Activer And clOrderBy.count > 0 Then strSql &= "  " & clOrderBy.Sql()
                lDataTable.Enregistrement(ModgenBD.clBaseDonne.BaseDonne, strSql, False, False, False)

                ' The display member is the fixed alias, while the value member is the key column
                ' name without its wrapping, as in the enum-based overload.
                pCombo.DisplayMember = strChampsName
                pCombo.ValueMember = RObjectDBEntoureNO(strPKeyName, ModgenBD.TypeBase)
                Dim myDataTable As DataTable = lDataTable.lDataTable
                lDataTable.Destruct()
                pCombo.DataSource = myDataTable
                Return myDataTable
            Else
            End If

        End Function

#End Region

#Region " Valeur "
        ''' <summary>
        ''' Renvoit la premiere ligne/colonne (pChanmps) de la requete Select qui a Pour Where (pWhere)
        ''' </summary>
        Public Function Valeur(ByVal pChamps As eTBL_TypeDonner, ByVal pWhere As String) As Object
            ' Reads one column under a caller-written condition; pWhere is appended verbatim, and
            ' the column name comes straight from EnumToString without the RObjectDBEntoure
            ' wrapping used elsewhere.
            Dim strSql As String = "Select " & EnumToString(pChamps) & " From [TBL_TypeDonner] where " & pWhere
            ' The returned Object is whatever clBaseDonne.Valeur gives for this query, so callers
            ' must cast it to the column's type themselves.
            Return clBaseDonne.Valeur(strSql, Nothing, "", True)
        End Function

#End Region

    End Class
End Namespace
