''' <summary>
''' Holds an error code and its message; TBL_FK_Ligne.zLoad writes 0 when a row loads and 1 when no
''' row matches.
''' </summary>
Public Class zClassErreurDeClass

  Private mvarID As Long
  Public Property ID() As Long
    Get
      Return mvarID
    End Get
    Set(ByVal pData As Long)
      mvarID = pData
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

End Class
