' Module-level database layer: it holds one shared ClassBaseDonne object, opens its connection
' through the Initialise overloads, and turns comparison operators into SQL fragments. Each
' Initialise overload first runs Init, which sets bracket quotes, a 1500 sleep interval on
' ModStructure and the Access type, and then connects. Ferme closes the connection and drops the
' shared object. EnumSigne2ToSigne and EnumSigneToSigne pick the quoted or bare form of an
' operator from the field type, and EnumSigneToString writes that operator with its value.
Imports pStructure.nsBDStructure.Tables.ModFunction
Imports pStructure.nsBDStructure.nsStructure

Public Module ModgenBD
	''' <summary>
	''' Shared object behind every Initialise overload, Valeur and Ferme; after Ferme it is Nothing,
	''' so those calls need a new instance assigned before they can run again.
	''' </summary>
	Public clBaseDonne As New nsBDStructure.nsFunction.ClassBaseDonne

	''' <summary>
	''' Values are set explicitly, so reordering the members does not change them; DSN is 6 even
	''' though it is declared second.
	''' </summary>
	Public Enum EnumTypeBaseDonne
		Const_TypeBaseDonne_Aucun = 0
		Const_TypeBaseDonne_DSN = 6
		Const_TypeBaseDonne_Access = 1
		Const_TypeBaseDonne_SQLServeur = 2
		Const_TypeBaseDonne_Oracle = 3
		Const_TypeBaseDonne_MySql = 4
		Const_TypeBaseDonne_PostGress = 5
	End Enum
	Private mvarTypeBase As EnumTypeBaseDonne
	''' <summary>
	''' Init sets this to Access on every connection route, including the DSN ones.
	''' </summary>
	Public Property TypeBase() As EnumTypeBaseDonne
		Get
			TypeBase = mvarTypeBase
		End Get
		Set(ByVal pData As EnumTypeBaseDonne)
			mvarTypeBase = pData
		End Set
	End Property


	''' <summary>
	''' Common setup before each connection: the quote pair becomes square brackets,
	''' ModStructure.SleepInterval becomes 1500 and TypeBase becomes Access. Initialise() runs it
	''' twice, once directly and once inside Initialise_Oledb, and both runs set the same values.
	''' </summary>
	Private Function Init()
		QuotePrefix = "["
		QuoteSuffix = "]"

		ModStructure.SleepInterval = 1500
		TypeBase = EnumTypeBaseDonne.Const_TypeBaseDonne_Access
	End Function
	Public Function Initialise_Access(ByVal pChemin As String)
		Call Init()
		' No return type is declared, so the result of ConnectACCESS comes back as Object without
		' change.
		Initialise_Access = clBaseDonne.ConnectACCESS(pChemin, "", "", False)
	End Function
	Public Function Initialise_Access(ByVal pChemin As String, ByVal pLogin As String, ByVal pPassword As String)
		Call Init()
		Initialise_Access = clBaseDonne.ConnectACCESS(pChemin, pLogin, pPassword, False)
	End Function
	Public Function Initialise_Oledb()
		Call Init()
		' A Jet 4.0 OLE DB string with a fixed file path and an empty user and password goes
		' through ConnectDSN, the same as any other connection string.
		Initialise_Oledb = clBaseDonne.ConnectDSN("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & "D:\Developpement.net\pStructure\bin\bdStructure.mdb" & ";User Id=;Password=;")
	End Function
	Public Function Initialise() As Boolean
		Call Init()
		' CBool converts the Object result of Initialise_Oledb to the declared Boolean.
		Initialise = CBool(Initialise_Oledb())
	End Function
	Public Function Initialise(ByVal pDsn As String) As Boolean
		Call Init()
		' pDsn goes to ConnectDSN as is, so it can be a full connection string, as
		' Initialise_Oledb shows.
		Initialise = clBaseDonne.ConnectDSN(pDsn)
	End Function
	Public Function Ferme()
		' The connection is closed before the reference is cleared, because once the reference is
		' Nothing it can no longer be reached.
		Call clBaseDonne.ConnectClose()
		clBaseDonne = Nothing
	End Function

	''' <summary>
	''' Builds the operator-and-value part of a comparison, with a leading space. Numeric, date and
	''' In_ operators append pChaine untouched, so the caller must pass it already formatted. Str_
	''' and Like operators wrap it in single quotes after ChaineSQL escaping. For example, Str_Egale
	''' with O'Brien gives = 'O''Brien', and Like_NonePour with ab gives Like 'ab%'. An operator
	''' that is not listed returns Nothing.
	''' </summary>
	Public Function EnumSigneToString(ByVal pEnumSigne As EnumSigne, ByVal pChaine As String) As String
		Select Case pEnumSigne
			Case EnumSigne.Dif
				EnumSigneToString = " <> " & pChaine
			Case EnumSigne.Egale
				EnumSigneToString = " = " & pChaine
			Case EnumSigne.Inf
				EnumSigneToString = " < " & pChaine
			Case EnumSigne.InfEgale
				EnumSigneToString = " <= " & pChaine
			' The Like forms differ only in where % is added: NoneNone adds none, NonePour adds it
			' after the value, PourNone before it, and PourPour on both sides.
			Case EnumSigne.Like_NoneNone
				EnumSigneToString = " Like '" & ChaineSQL(pChaine) & "'"
			Case EnumSigne.Like_NonePour
				EnumSigneToString = " Like '" & ChaineSQL(pChaine) & "%'"
			Case EnumSigne.Like_PourNone
				EnumSigneToString = " Like '%" & ChaineSQL(pChaine) & "'"
			Case EnumSigne.Like_PourPour
				EnumSigneToString = " Like '%" & ChaineSQL(pChaine) & "%'"
			Case EnumSigne.Sup
				EnumSigneToString = " > " & pChaine
			Case EnumSigne.SupEgale
				EnumSigneToString = " >= " & pChaine
			Case EnumSigne.In_
				EnumSigneToString = " In " & pChaine
			Case EnumSigne.Str_Sup
				EnumSigneToString = " > '" & ChaineSQL(pChaine) & "'"
			Case EnumSigne.Str_Inf
				EnumSigneToString = " < '" & ChaineSQL(pChaine) & "'"
			Case EnumSigne.Str_Dif
				EnumSigneToString = " <> '" & ChaineSQL(pChaine) & "'"
			Case EnumSigne.Str_Egale
				EnumSigneToString = " = '" & ChaineSQL(pChaine) & "'"
			Case EnumSigne.Str_InfEgale
				EnumSigneToString = " <= '" & ChaineSQL(pChaine) & "'"
			Case EnumSigne.Str_SupEgale
				EnumSigneToString = " >= '" & ChaineSQL(pChaine) & "'"
		End Select
	End Function

	''' <summary>
	''' Doubles each single quote so the value stays inside one SQL literal; for example, l'eau
	''' becomes l''eau. Nothing is returned as is, and VB concatenation then treats it as an empty
	''' string.
	''' </summary>
	Private Function ChaineSQL(ByVal pChaine As String) As String
		If pChaine Is Nothing Then Return pChaine
		Return pChaine.Replace("'", "''")
	End Function

	''' <summary>
	''' Turns a type-neutral operator into the EnumSigne that EnumSigneToString expects. Chaine_Cote
	''' fields get the quoted Str_ comparison, date and numeric fields get the bare one, and each
	''' Like form maps the same way whatever the type. For example, Sup gives Str_Sup for
	''' Chaine_Cote and Sup for Numeric_Point. An operator or type that is not listed leaves the
	''' default EnumSigne value.
	''' </summary>
	Public Function EnumSigne2ToSigne(ByVal pEnumSigne2 As EnumSigne2, ByVal pTypeChamps As EnumTypeDonnerSQL) As EnumSigne
		Select Case pEnumSigne2
			Case EnumSigne2.Dif
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Str_Dif
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Dif
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Dif
				End Select
			Case EnumSigne2.Egale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Str_Egale
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Egale
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Egale
				End Select
			Case EnumSigne2.Inf
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Str_Inf
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Inf
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Inf
				End Select
			Case EnumSigne2.InfEgale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Str_InfEgale
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.InfEgale
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.InfEgale
				End Select
			Case EnumSigne2.Like
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Like_NoneNone
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Like_NoneNone
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Like_NoneNone
				End Select
			Case EnumSigne2.Like_NonePour
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Like_NonePour
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Like_NonePour
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Like_NonePour
				End Select
			Case EnumSigne2.Like_PourNone
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Like_PourNone
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Like_PourNone
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Like_PourNone
				End Select
			Case EnumSigne2.Like_PourPour
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Like_PourPour
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Like_PourPour
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Like_PourPour
				End Select
			Case EnumSigne2.Sup
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Str_Sup
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.Sup
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.Sup
				End Select
			Case EnumSigne2.SupEgale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigne2ToSigne = EnumSigne.Str_SupEgale
					Case EnumTypeDonnerSQL.Date_Diese
						EnumSigne2ToSigne = EnumSigne.SupEgale
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigne2ToSigne = EnumSigne.SupEgale
				End Select
		End Select
	End Function

	''' <summary>
	''' Adjusts an operator that was already chosen so its quoting fits the field type. It starts
	''' from the input, turns bare comparisons into Str_ ones for Chaine_Cote, and turns Str_
	''' comparisons bare for both numeric types. For example, Str_Egale with Numeric_SansPoint gives
	''' Egale.
	''' </summary>
	Public Function EnumSigneToSigne(ByVal pEnumSigne As EnumSigne, ByVal pTypeChamps As EnumTypeDonnerSQL) As EnumSigne
		EnumSigneToSigne = pEnumSigne
		Select Case pEnumSigne
			Case EnumSigne.Dif
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigneToSigne = EnumSigne.Str_Dif
					' The Date_Diese branches are empty, so date fields keep whichever form was
					' passed in.
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Egale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigneToSigne = EnumSigne.Str_Egale
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Sup
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigneToSigne = EnumSigne.Str_Sup
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.SupEgale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigneToSigne = EnumSigne.Str_SupEgale
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Inf
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigneToSigne = EnumSigne.Str_Inf
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.InfEgale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Chaine_Cote
						EnumSigneToSigne = EnumSigne.Str_InfEgale
					Case EnumTypeDonnerSQL.Date_Diese
				End Select

			Case EnumSigne.Str_Dif
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigneToSigne = EnumSigne.Dif
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Str_Egale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigneToSigne = EnumSigne.Egale
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Str_Inf
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigneToSigne = EnumSigne.Inf
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Str_InfEgale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigneToSigne = EnumSigne.InfEgale
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Str_Sup
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigneToSigne = EnumSigne.Sup
					Case EnumTypeDonnerSQL.Date_Diese
				End Select
			Case EnumSigne.Str_SupEgale
				Select Case pTypeChamps
					Case EnumTypeDonnerSQL.Numeric_Point, EnumTypeDonnerSQL.Numeric_SansPoint
						EnumSigneToSigne = EnumSigne.SupEgale
					Case EnumTypeDonnerSQL.Date_Diese
				End Select

			' Like and In_ keep the initial assignment, because EnumSigneToString quotes them the
			' same way for every field type.
			Case EnumSigne.Like_NoneNone
			Case EnumSigne.Like_NonePour
			Case EnumSigne.Like_PourNone
			Case EnumSigne.Like_PourPour
			Case EnumSigne.In_
		End Select
	End Function
	Public Function Guid_NewString() As String
		' The default ToString gives the hyphenated form of 36 characters.
		Guid_NewString = System.Guid.NewGuid().ToString()
	End Function
	''' <summary>
	''' Passes straight through to the shared object; pValeur2 is passed ByRef, so the caller sees
	''' it change only if ClassBaseDonne.Valeur also takes it ByRef.
	''' </summary>
	Public Function Valeur(ByVal pSQL As String, Optional ByVal pNomChamps As Object = Nothing, Optional ByRef pValeur2 As String = "", Optional ByVal pErreurReturnVide As Boolean = True)
		Valeur = clBaseDonne.Valeur(pSQL, pNomChamps, pValeur2, pErreurReturnVide)
	End Function
	''' <summary>
	''' Applies the same format change to the columns of TBL_FK, TBL_PK and TBL_TypeDonner together;
	''' the overload with no parameters calls the matching ChangeFormat of each column set.
	''' </summary>
	Public Function ChangeFormat(ByVal pChoix As EnumTypeDonnerSQL, ByVal pFormat As String)
		TBL_FK.Colonnes.ChangeFormat(pChoix, pFormat)
		TBL_PK.Colonnes.ChangeFormat(pChoix, pFormat)
		TBL_TypeDonner.Colonnes.ChangeFormat(pChoix, pFormat)
	End Function
	Public Function ChangeFormat()
		TBL_FK.Colonnes.ChangeFormat()
		TBL_PK.Colonnes.ChangeFormat()
		TBL_TypeDonner.Colonnes.ChangeFormat()
	End Function

	''' <summary>
	''' The values 1, 2, 4 and 3 are distinct, and this module only matches them one at a time in
	''' Select Case, never combined.
	''' </summary>
	Public Enum EnumTypeDonnerSQL
		Chaine_Cote = 1
		Numeric_Point = &H2
		Numeric_SansPoint = &H4
		Date_Diese = &H3
	End Enum

	Private mvarQuotePrefix As String
	''' <summary>
	''' Init sets this pair to [ and ].
	''' </summary>
	Public Property QuotePrefix() As String
		Get
			Return mvarQuotePrefix
		End Get
		Set(ByVal pDonnee As String)
			mvarQuotePrefix = pDonnee
		End Set
	End Property
	Private mvarQuoteSuffix As String
	Public Property QuoteSuffix() As String
		Get
			Return mvarQuoteSuffix
		End Get
		Set(ByVal pDonnee As String)
			mvarQuoteSuffix = pDonnee
		End Set
	End Property
	''' <summary>
	''' This module never assigns the four Sql_ prefix and suffix strings, so they read Nothing
	''' until code elsewhere sets them.
	''' </summary>
	Private mvarSql_Chaine_Prefixe As String
	Public Property Sql_Chaine_Prefixe() As String
		Get
			Sql_Chaine_Prefixe = mvarSql_Chaine_Prefixe
		End Get
		Set(ByVal Value As String)
			mvarSql_Chaine_Prefixe = Value
		End Set
	End Property
	Private mvarSql_Chaine_Suffixe As String
	Public Property Sql_Chaine_Suffixe() As String
		Get
			Sql_Chaine_Suffixe = mvarSql_Chaine_Suffixe
		End Get
		Set(ByVal Value As String)
			mvarSql_Chaine_Suffixe = Value
		End Set
	End Property
	Private mvarSql_Date_Prefixe As String
	Public Property Sql_Date_Prefixe() As String
		Get
			Sql_Date_Prefixe = mvarSql_Date_Prefixe
		End Get
		Set(ByVal Value As String)
			mvarSql_Date_Prefixe = Value
		End Set
	End Property
	Private mvarSql_Date_Suffixe As String
	Public Property Sql_Date_Suffixe() As String
		Get
			Sql_Date_Suffixe = mvarSql_Date_Suffixe
		End Get
		Set(ByVal Value As String)
			mvarSql_Date_Suffixe = Value
		End Set
	End Property

End Module
