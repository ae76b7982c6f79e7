' Stand-in for System.Data.OleDb reaching SQL Server with the AdventureWorksDW warehouse (Mono's
' OleDb is not implemented). It hands on to SQLite through Mono.Data.Sqlite: Initial Catalog
' names a SQLite file in StandIn.DataFolder, and a new catalog gets the warehouse from
' AdventureWorksDW.sql. Only the members that the program calls.
Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(ByVal aConnectionString As String)
            Dim lBuilder As DbConnectionStringBuilder = InitWebSale.StandIn.ParseConnectionString(aConnectionString)
            Dim lFile As String = Path.Combine(InitWebSale.StandIn.DataFolder, CStr(lBuilder("Initial Catalog")) + ".sqlite")
            Dim lNew As Boolean = Not File.Exists(lFile)
            Directory.CreateDirectory(InitWebSale.StandIn.DataFolder)
            Sqlite = New SqliteConnection("Data Source=" + lFile)
            If lNew Then
                Using lScript As New StreamReader(GetType(OleDbConnection).Assembly. _
                                                  GetManifestResourceStream("AdventureWorksDW.sql"))
                    Open()
                    Call New SqliteCommand(lScript.ReadToEnd(), Sqlite).ExecuteNonQuery()
                    Close()
                End Using
            End If
        End Sub

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public Property CommandType As CommandType = CommandType.Text

        Public Sub New()
        End Sub

        Public Sub New(ByVal aCommandText As String, ByVal aConnection As OleDbConnection)
            CommandText = aCommandText
            Connection = aConnection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return ToSqlite().ExecuteNonQuery()
        End Function

        ' SQLite has no TableDirect, so the named table or view is read with a SELECT.
        Friend Function ToSqlite() As SqliteCommand
            If CommandType = CommandType.TableDirect Then
                Return New SqliteCommand("SELECT * FROM [" + CommandText + "]", Connection.Sqlite)
            End If
            Return New SqliteCommand(CommandText, Connection.Sqlite)
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly mAdapter As SqliteDataAdapter

        Public Sub New(ByVal aSelectCommand As OleDbCommand)
            mAdapter = New SqliteDataAdapter(aSelectCommand.ToSqlite())
        End Sub

        Public Function FillSchema(ByVal aDataSet As DataSet, ByVal aSchemaType As SchemaType) As DataTable()
            Return mAdapter.FillSchema(aDataSet, aSchemaType)
        End Function

        Public Function Fill(ByVal aDataTable As DataTable) As Integer
            Return mAdapter.Fill(aDataTable)
        End Function
    End Class
End Namespace
