' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which does not run under Mono.
' It keeps the Access database in a SQLite file through Mono.Data.Sqlite: the command translates
' the Jet SQL that SQLite lacks and runs the rest as it is.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Inherits DbCommand

        Private mConnection As OleDbConnection
        Private mCommandText As String = ""
        Private mCommandType As CommandType = CommandType.Text
        Private mCommandTimeout As Integer = 30
        Private mUpdatedRowSource As UpdateRowSource = UpdateRowSource.Both
        ' Holds the parameters until the command runs; they are bound by position ("?").
        Private ReadOnly mHolder As New SqliteCommand()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            mCommandText = cmdText
            mConnection = connection
        End Sub

        Public Shadows Property Connection As OleDbConnection
            Get
                Return mConnection
            End Get
            Set(ByVal value As OleDbConnection)
                mConnection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return mConnection
            End Get
            Set(ByVal value As DbConnection)
                mConnection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Overrides Property CommandText As String
            Get
                Return mCommandText
            End Get
            Set(ByVal value As String)
                mCommandText = value
            End Set
        End Property

        ''' <summary>
        ''' Kept but never passed on, so StoredProcedure or TableDirect still runs the text as plain
        ''' SQL, unlike the real provider.
        ''' </summary>
        Public Overrides Property CommandType As CommandType
            Get
                Return mCommandType
            End Get
            Set(ByVal value As CommandType)
                mCommandType = value
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return mCommandTimeout
            End Get
            Set(ByVal value As Integer)
                mCommandTimeout = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return mUpdatedRowSource
            End Get
            Set(ByVal value As UpdateRowSource)
                mUpdatedRowSource = value
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return mHolder.Parameters
            End Get
        End Property

        ''' <summary>
        ''' Never passed on or checked, where the real command throws if it does not match the
        ''' connection's pending transaction.
        ''' </summary>
        Protected Overrides Property DbTransaction As DbTransaction

        Public Overrides Property DesignTimeVisible As Boolean

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return mHolder.CreateParameter()
        End Function

        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Does nothing, unlike the real Prepare, which prepares the statement on the data source.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        ''' <summary>The command that really runs, on the connection's SQLite or ODBC database.</summary>
        Private Function InnerCommand() As DbCommand
            Dim lCmd As DbCommand = mConnection.Inner.CreateCommand()
            lCmd.CommandText = If(mConnection.IsJet, JetSql.Translate(mCommandText), mCommandText)
            lCmd.CommandTimeout = mCommandTimeout
            ' Only values are copied, so output and return parameters get nothing back, unlike the
            ' real provider.
            For Each lParam As DbParameter In mHolder.Parameters
                Dim lCopy As DbParameter = lCmd.CreateParameter()
                lCopy.Value = lParam.Value
                lCmd.Parameters.Add(lCopy)
            Next
            Return lCmd
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using lCmd As DbCommand = InnerCommand()
                ' Reading sqlite_master reloads a schema that another process changed, so the
                ' statement sees the file as it is, as Jet does.
                If mConnection.IsJet Then JetSql.Query(mConnection.Inner, "SELECT count(*) FROM sqlite_master")
                If mConnection.IsJet AndAlso JetSql.RunAlter(mConnection.Inner, lCmd.CommandText) Then Return 0
                Return lCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using lCmd As DbCommand = InnerCommand()
                Return lCmd.ExecuteScalar()
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return CType(ExecuteDbDataReader(CommandBehavior.Default), OleDbDataReader)
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Dim lCmd As DbCommand = InnerCommand()
            Return New OleDbDataReader(lCmd.ExecuteReader(behavior), lCmd)
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then mHolder.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
