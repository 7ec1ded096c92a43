' Reads TBL_FK records one at a time through a forward-only OleDbDataReader obtained from
' ModgenBD.clBaseDonne.Enregistrement. zLoad closes any reader still open before running the new
' query. The typed properties read the reader's current record, so a caller advances zEnr with
' Read before reading them. A DBNull field comes back as 0 or an empty string, and any read
' failure is rethrown with a message naming the field.
Imports System.Data.OleDb
Namespace nsClass
Public Class TBL_FK_DataReader

    Public zEnr As OleDbDataReader
    ''' <summary>
    ''' Does nothing when no reader was loaded or it is already closed, so it can be called more
    ''' than once.
    ''' </summary>
    Public Function zClose()
        If Not zEnr Is Nothing Then
            If Not zEnr.IsClosed = True Then
                zEnr.Close()
            End If
        End If
    End Function
    Public Function zLoad(ByVal pSql As String)
        ' The previous reader is closed before a new one replaces it in zEnr.
        Me.zClose()
        Me.zEnr = ModgenBD.clBaseDonne.Enregistrement(pSql)
    End Function

    Public ReadOnly Property ID() As Long
        Get
            ' The message below is also raised when no record is current, not only when the column
            ' is missing from the query.
            Try
                If IsDBNull(zEnr("ID")) Then
                    Return 0
                Else
                    Return CLng(zEnr("ID"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [ID], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
    End Property
    Public ReadOnly Property ID_PK() As Long
        Get
            Try
                If IsDBNull(zEnr("ID_PK")) Then
                    Return 0
                Else
                    Return CLng(zEnr("ID_PK"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [ID_PK], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
    End Property

    Public ReadOnly Property Libelle() As String
        Get
            Try
                If IsDBNull(zEnr("Libelle")) Then
                    Return ""
                Else
                    Return CStr(zEnr("Libelle"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [Libelle], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Try
                If IsDBNull(zEnr("Description")) Then
                    Return ""
                Else
                    Return CStr(zEnr("Description"))
                End If
            Catch ex As Exception
                Throw New Exception("Impossible d'obtenir la valeur du champs [Description], Il n'a peut être pas été séléctionné dans la requette SQL.")
            End Try
        End Get
    End Property

End Class
End Namespace
