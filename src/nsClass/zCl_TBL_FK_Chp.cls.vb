' Field holder that TBL_FK_Ligne builds on: plain properties for ID, ID_PK, Libelle and
' Description, an error holder created in the constructor, and an indexed ID_PK overload that
' returns the linked TBL_PK row.
Namespace nsClass
Public Class zCl_TBL_FK_Chp

	Private mvarID As Long
	Public Property ID() As Long
		Get
			Return mvarID
		End Get
		Set(ByVal pData As Long)
			mvarID = pData
		End Set
	End Property

	Private mvarID_PK As Long ' TBL_PK.ID
	Public Property ID_PK() As Long
		Get
			Return mvarID_PK
		End Get
		Set(ByVal pData As Long)
			mvarID_PK = pData
		End Set
	End Property

	Private mvarID_PK_Surcharge As TBL_PK_Ligne
	''' <summary>
	''' The Byte argument is never read and only separates this overload from the Long ID_PK. Each
	''' read reuses one TBL_PK_Ligne and reloads it from the current ID_PK, so it follows changes to
	''' ID_PK and queries the database every time.
	''' </summary>
	Public ReadOnly Property ID_PK(ByVal pRecharge As Byte) As TBL_PK_Ligne
		Get
			If mvarID_PK_Surcharge Is Nothing Then mvarID_PK_Surcharge = New TBL_PK_Ligne()
			mvarID_PK_Surcharge.zLoad(Me.ID_PK)
			Return mvarID_PK_Surcharge
		End Get
	End Property

	Private mvarLibelle As String
	Public Property Libelle() As String
		Get
			Return mvarLibelle
		End Get
		Set(ByVal pData As String)
			mvarLibelle = pData
		End Set
	End Property

	Private mvarDescription As String
	Public Property Description() As String
		Get
			Return mvarDescription
		End Get
		Set(ByVal pData As String)
			mvarDescription = pData
		End Set
	End Property

	Private mvarclErreur As zClassErreurDeClass
	Public Property clErreur() As zClassErreurDeClass
		Get
			Return mvarclErreur
		End Get
		Set(ByVal pData As zClassErreurDeClass)
			mvarclErreur = pData
		End Set
	End Property

	''' <summary>
	''' clErreur exists from construction, so zLoad can write into it directly.
	''' </summary>
	Public Sub New()
		mvarclErreur = New zClassErreurDeClass()
	End Sub
End Class
End Namespace
