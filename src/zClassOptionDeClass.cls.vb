''' <summary>
''' Four independent Boolean switches with plain get and set and no checks or side effects of their
''' own. Each one starts as False, the Boolean default, and stays that way until a caller assigns
''' it.
''' </summary>
Public Class zClassOptionDeClass

  Private mvarActiveLog As Boolean
  Public Property ActiveLog() As Boolean
    Get
      Return mvarActiveLog
    End Get
    Set(ByVal pData As Boolean)
      mvarActiveLog = pData
    End Set
  End Property

  Private mvarVerifieTailleChamps As Boolean
  Public Property VerifieTailleChamps() As Boolean
    Get
      Return mvarVerifieTailleChamps
    End Get
    Set(ByVal pData As Boolean)
      mvarVerifieTailleChamps = pData
    End Set
  End Property

  Private mvarMAJ_DernierAjouter As Boolean
  Public Property MAJ_DernierAjouter() As Boolean
    Get
      Return mvarMAJ_DernierAjouter
    End Get
    Set(ByVal pData As Boolean)
      mvarMAJ_DernierAjouter = pData
    End Set
  End Property

  Private mvarMAJ_DernierModifier As Boolean
  Public Property MAJ_DernierModifier() As Boolean
    Get
      Return mvarMAJ_DernierModifier
    End Get
    Set(ByVal pData As Boolean)
      mvarMAJ_DernierModifier = pData
    End Set
  End Property

End Class
