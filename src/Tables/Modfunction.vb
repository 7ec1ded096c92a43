' Converts between a fixed set of table enum values and their names, and holds one shared instance
' of each of three table classes. EnumToString returns the name wrapped in square brackets.
' StringToEnum first passes the text through RObjectDBEntoureNO with a database type, then matches
' it without regard to case. Finalize_ clears the three instances, and each property getter builds
' a new one on its next read.
Option Explicit On 
Option Strict Off

Namespace Tables
    Friend Module ModFunction

#Region " Enum Tables "
        ''' <summary>
        ''' Returns the name in square brackets, so EnumTables.TBL_PK gives "[TBL_PK]". A value that
        ''' matches none of the nine cases falls through the Select, and the function returns
        ''' Nothing.
        ''' </summary>
        Public Function EnumToString(ByVal pTable As EnumTables) As String

            Select Case pTable
                Case EnumTables.MSysAccessObjects
                    Return "[MSysAccessObjects]"
                Case EnumTables.MSysAccessXML
                    Return "[MSysAccessXML]"
                Case EnumTables.MSysACEs
                    Return "[MSysACEs]"
                Case EnumTables.MSysObjects
                    Return "[MSysObjects]"
                Case EnumTables.MSysQueries
                    Return "[MSysQueries]"
                Case EnumTables.MSysRelationships
                    Return "[MSysRelationships]"
                Case EnumTables.TBL_FK
                    Return "[TBL_FK]"
                Case EnumTables.TBL_PK
                    Return "[TBL_PK]"
                Case EnumTables.TBL_TypeDonner
                    Return "[TBL_TypeDonner]"
            End Select
        End Function

        Public Function StringToEnum(ByVal pTable As String) As EnumTables
            ' Overload that uses the module's TypeBase as the database type.
            Return StringToEnum(pTable, TypeBase)
        End Function

        Public Function StringToEnum(ByVal ptable As String, ByVal pTypeBase As EnumTypeBaseDonne) As EnumTables
            ' Both the converted input and each case label are lowercased, so "tbl_fk" and
            ' "TBL_FK" both give TBL_FK. Unmatched text falls through the Select and returns the
            ' enum's zero value.
            Select Case nsFunction.ModFonction.RObjectDBEntoureNO(ptable, pTypeBase).ToLower
                Case ("MSysAccessObjects".ToLower)
                    Return EnumTables.MSysAccessObjects 
                Case ("MSysAccessXML".ToLower)
                    Return EnumTables.MSysAccessXML
                Case ("MSysACEs".ToLower)
                    Return EnumTables.MSysACEs
                Case ("MSysObjects".ToLower)
                    Return EnumTables.MSysObjects
                Case ("MSysQueries".ToLower)
                    Return EnumTables.MSysQueries
                Case ("MSysRelationships".ToLower)
                    Return EnumTables.MSysRelationships
                Case ("TBL_FK".ToLower)
                    Return EnumTables.TBL_FK
                Case ("TBL_PK".ToLower)
                    Return EnumTables.TBL_PK
                Case ("TBL_TypeDonner".ToLower)
                    Return EnumTables.TBL_TypeDonner
            End Select
        End Function

#End Region 'Enum Tables
#Region " Public Variables "

        ''' <summary>
        ''' These fields are created when the module starts. The getters below also recreate any
        ''' field that the setter or Finalize_ has set to Nothing.
        ''' </summary>
        Private mvarTBL_FK As New nsClass.zClass_TBL_FK
        Private mvarTBL_PK As New nsClass.zClass_TBL_PK
        Private mvarTBL_TypeDonner As New nsClass.zClass_TBL_TypeDonner

        Public Property TBL_FK() As nsClass.zClass_TBL_FK
            Get
                If mvarTBL_FK Is Nothing Then
                    mvarTBL_FK = New nsClass.zClass_TBL_FK
                End If
                Return mvarTBL_FK
            End Get
            Set(ByVal Value As nsClass.zClass_TBL_FK)
                mvarTBL_FK = Value
            End Set
        End Property

        Public Property TBL_PK() As nsClass.zClass_TBL_PK
            Get
                If mvarTBL_PK Is Nothing Then
                    mvarTBL_PK = New nsClass.zClass_TBL_PK
                End If
                Return mvarTBL_PK
            End Get
            Set(ByVal Value As nsClass.zClass_TBL_PK)
                mvarTBL_PK = Value
            End Set
        End Property

        Public Property TBL_TypeDonner() As nsClass.zClass_TBL_TypeDonner
            Get
                If mvarTBL_TypeDonner Is Nothing Then
                    mvarTBL_TypeDonner = New nsClass.zClass_TBL_TypeDonner
                End If
                Return mvarTBL_TypeDonner
            End Get
            Set(ByVal Value As nsClass.zClass_TBL_TypeDonner)
                mvarTBL_TypeDonner = Value
            End Set
        End Property

        ''' <summary>
        ''' Sets all three fields to Nothing. The getters rebuild them on their next read, so
        ''' callers get fresh instances rather than Nothing.
        ''' </summary>
        Public Sub Finalize_()
            mvarTBL_FK = Nothing
            mvarTBL_PK = Nothing
            mvarTBL_TypeDonner = Nothing
        End Sub

#End Region 'Public Variables
    End Module
End Namespace
