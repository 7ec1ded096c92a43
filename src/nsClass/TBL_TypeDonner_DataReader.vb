Imports System.Data.OleDb
Imports ModgenBD.clBaseDonne

Namespace nsClass
    Public Class TBL_TypeDonner_DataReader

        ''' <summary>
        ''' Public so callers can call Read on it and test the current row themselves; it stays
        ''' Nothing until the first zLoad.
        ''' </summary>
        Public zEnr As OleDbDataReader

        ''' <summary>
        ''' Closes only when a reader exists and is still open, so calling it before any zLoad, or
        ''' twice in a row, does nothing.
        ''' </summary>
        Public Function zClose()
            If Not zEnr Is Nothing AndAlso Not zEnr.IsClosed Then
                zEnr.Close()
            End If
        End Function

        ''' <summary>
        ''' Nothing in this class calls Read, so after zLoad the caller advances zEnr itself before
        ''' reading any property.
        ''' </summary>
        Public Function zLoad(ByVal pSql As String)
            ' The previous reader is closed before the field is replaced, so one instance keeps at
            ' most one open reader; skipping this would leave the old reader open once the field
            ' points elsewhere.
            zClose()
            zEnr = ModgenBD.clBaseDonne.Enregistrement(pSql)
        End Function

        Public ReadOnly Property ID() As String
            Get
                Try
                    ' NULL becomes an empty string instead of reaching CStr. Any error in the
                    ' block is replaced by the same message naming the field, and the original
                    ' exception is not passed on as inner exception. This covers a column absent
                    ' from the query, no current row and zEnr being Nothing.
                    If IsDBNull(zEnr("ID")) Then
                        Return ""
                    Else
                        Return CStr(zEnr("ID"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [ID], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property Nom() As String
            Get
                Try
                    If IsDBNull(zEnr("Nom")) Then
                        Return ""
                    Else
                        Return CStr(zEnr("Nom"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [Nom], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property Prenom() As String
            Get
                Try
                    If IsDBNull(zEnr("Prenom")) Then
                        Return ""
                    Else
                        Return CStr(zEnr("Prenom"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [Prenom], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property Ages() As Long
            Get
                Try
                    ' NULL gives 0, so a stored 0 and a NULL look the same. A value CLng cannot
                    ' convert also ends in the catch and gets the same 'not selected' message.
                    If IsDBNull(zEnr("Ages")) Then
                        Return 0
                    Else
                        Return CLng(zEnr("Ages"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [Ages], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property DateNaissance() As Date
            Get
                Try
                    ' Date.MinValue marks a NULL DateNaissance, so callers test for that value
                    ' rather than for Nothing.
                    If IsDBNull(zEnr("DateNaissance")) Then
                        Return Date.MinValue
                    Else
                        Return CDate(zEnr("DateNaissance"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [DateNaissance], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property ChampsLongeur50() As String
            Get
                Try
                    If IsDBNull(zEnr("ChampsLongeur50")) Then
                        Return ""
                    Else
                        Return CStr(zEnr("ChampsLongeur50"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [ChampsLongeur50], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property ChampsReelDouble() As Double
            Get
                Try
                    ' NULL gives 0, the same as a stored 0.
                    If IsDBNull(zEnr("ChampsReelDouble")) Then
                        Return 0
                    Else
                        Return CDbl(zEnr("ChampsReelDouble"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [ChampsReelDouble], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property ChampsMemo() As String
            Get
                Try
                    If IsDBNull(zEnr("ChampsMemo")) Then
                        Return ""
                    Else
                        Return CStr(zEnr("ChampsMemo"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [ChampsMemo], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property

        Public ReadOnly Property ChampsOctet() As Byte
            Get
                Try
                    If IsDBNull(zEnr("ChampsOctet")) Then
                        ' Nothing for a Byte is 0, so NULL and a stored 0 both come back as 0.
                        Return Nothing
                    Else
                        Return CByte(zEnr("ChampsOctet"))
                    End If
                Catch ex As Exception
                    Throw New Exception("Impossible d'obtenir la valeur du champs [ChampsOctet], Il n'a peut être pas été séléctionné dans la requette SQL.")
                End Try
            End Get
        End Property


    End Class
End Namespace
