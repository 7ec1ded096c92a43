' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which does not run under Mono.
' It keeps the Access database in a SQLite file through Mono.Data.Sqlite. A MSDASQL (OLE DB for
' ODBC) connection is handed on to System.Data.Odbc with the settings of Extended Properties.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        ''' <summary>
        ''' A new Guid on each run, unlike the fixed GUIDs of the real OleDbSchemaGuid, so compare
        ''' only with these fields.
        ''' </summary>
        Public Shared ReadOnly Tables As Guid = Guid.NewGuid()
        Public Shared ReadOnly Columns As Guid = Guid.NewGuid()
        Public Shared ReadOnly Primary_Keys As Guid = Guid.NewGuid()
        Public Shared ReadOnly Foreign_Keys As Guid = Guid.NewGuid()
        Public Shared ReadOnly Indexes As Guid = Guid.NewGuid()
    End Class

    Public Class OleDbConnection
        Inherits DbConnection

        Private mConnectionString As String = ""
        Friend Inner As DbConnection

        Public Sub New()
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                If State <> ConnectionState.Closed Then Throw New InvalidOperationException("The connection string cannot be changed while the connection is open.")
                mConnectionString = value
            End Set
        End Property

        ''' <summary>True when the database is the SQLite file, whose SQL is translated from Jet's.</summary>
        Friend ReadOnly Property IsJet As Boolean
            Get
                Return TypeOf Inner Is SqliteConnection
            End Get
        End Property

        Public Overrides Sub Open()
            Dim lSettings As New DbConnectionStringBuilder()
            lSettings.ConnectionString = mConnectionString
            ' An open connection is replaced here, where the real Open throws
            ' InvalidOperationException when the connection is already open.
            If Inner IsNot Nothing Then Inner.Dispose()
            ' Any other provider name, not only Jet, opens Data Source as a SQLite file.
            If Setting(lSettings, "Provider").ToUpperInvariant().StartsWith("MSDASQL") Then
                Inner = New Odbc.OdbcConnection(Setting(lSettings, "Extended Properties"))
                Inner.Open()
                Return
            End If
            Dim lFile As String = Setting(lSettings, "Data Source")
            If IO.Path.DirectorySeparatorChar <> "\"c Then lFile = lFile.Replace("\"c, "/"c)
            Dim lSqlite As New DbConnectionStringBuilder()
            lSqlite("Data Source") = lFile
            lSqlite("FailIfMissing") = "True"
            Inner = New SqliteConnection(lSqlite.ConnectionString)
            Inner.Open()
            JetSql.Run(Inner, "PRAGMA foreign_keys=ON")
        End Sub

        Private Shared Function Setting(ByVal pSettings As DbConnectionStringBuilder, ByVal pKey As String) As String
            Dim lValue As Object = Nothing
            If pSettings.TryGetValue(pKey, lValue) Then Return CStr(lValue)
            Return ""
        End Function

        Public Overrides Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return If(Inner Is Nothing, "", Inner.Database)
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return If(Inner Is Nothing, "", Inner.DataSource)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            ' Returns the inner SQLite or ODBC transaction, not an OleDbTransaction as the real
            ' provider does.
            Return Inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Inner IsNot Nothing Then Inner.Dispose() : Inner = Nothing
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' The schema rowsets, built from sqlite_master and the table PRAGMAs, with the columns in
        ''' the order of the OLE DB rowsets. The restrictions are not applied.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            If schema = OleDbSchemaGuid.Tables Then Return JetSchema.Tables(Inner)
            If schema = OleDbSchemaGuid.Columns Then Return JetSchema.Columns(Inner)
            If schema = OleDbSchemaGuid.Primary_Keys Then Return JetSchema.PrimaryKeys(Inner)
            If schema = OleDbSchemaGuid.Foreign_Keys Then Return JetSchema.ForeignKeys(Inner)
            If schema = OleDbSchemaGuid.Indexes Then Return JetSchema.Indexes(Inner)
            Throw New ArgumentException("Schema rowset not provided: " & schema.ToString())
        End Function

    End Class

End Namespace
