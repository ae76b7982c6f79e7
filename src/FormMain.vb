' Builds an Analysis Services association-rules mining model step by step from a Windows form, one
' stage per button. The constructor connects mServer; Button1 creates or reuses a database,
' Button2 adds a relational data source, Button3 creates the SQL view vSale, Button4 builds a data
' source view from vSale's schema, Button5 creates the mining model and Button6 trains it. The
' m-fields carry objects from one stage to the next, so Button4 needs the results of Buttons 1 and
' 2, and vSale must already exist before Button4 reads its schema.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports Microsoft.AnalysisServices
Imports Microsoft.AnalysisServices.AdomdClient

Public Class FormMain
    ''' <summary>
    ''' Connected once in the constructor and then handed to createDatabase on each Button1 click.
    ''' </summary>
    Private mServer As Server = New Server
    Private mDatabase As Database
    Private mDataSource As DataSource
    Private mDataSourceView As DataSourceView
    ''' <summary>
    ''' Used both for the direct OleDb commands and as the connection string stored on the Analysis
    ''' Services data source, so both read the same relational catalog.
    ''' </summary>
    Private mConnectionString As String = _
                    "Provider=SQLOLEDB.1;Data Source=localhost;" + _
                        "Integrated Security=SSPI;" + _
                        "Initial Catalog=AdventureWorksDW"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Try
            ' If connecting fails, the message shows the inner exception text too (empty when
            ' there is none), and then the application is asked to exit.
            mServer.Connect("localhost")
        Catch ex As Exception
            Dim lInnerMessage As String = ""
            If ex.InnerException IsNot Nothing Then lInnerMessage = ex.InnerException.Message
            MsgBox("Exception: " + ex.Message + _
                  vbCrLf + "InnerException: " + _
                  lInnerMessage)
            Application.Exit()
        End Try
    End Sub

    Public Function createDatabase(ByVal aServer As Server, _
                                ByVal aDatenbankName As String) _
                                As Database
        ' An existing name is not an error here: the user is told and the existing database is
        ' returned, so repeated clicks reuse the same database.
        If aServer.Databases.ContainsName(aDatenbankName) Then
            MsgBox("Datenbank " + aDatenbankName + _
                        " ist bereits vorhanden!")
            Return aServer.Databases.GetByName(aDatenbankName)
        Else
            Dim lDatabase As New Database(aDatenbankName)
            aServer.Databases.Add(lDatabase)
            ' Add only changes the local collection, and Update sends the new database definition
            ' to the server.
            lDatabase.Update()
            Return lDatabase
        End If
    End Function

    Public Function defineDataSource(ByVal aDatabase As Database, _
                                    ByVal aDataSourceName As String) _
                                    As DataSource
        ' Same reuse rule as createDatabase: an existing data source with this name is returned
        ' unchanged, and its connection string is not overwritten.
        If aDatabase.DataSources.ContainsName(aDataSourceName) Then
            MsgBox("Data Source " + aDataSourceName + _
                        " ist bereits vorhanden!")
            Return aDatabase.DataSources.GetByName(aDataSourceName)
        Else
            ' The ID is derived from the name so that names with characters not allowed in IDs
            ' still give a usable ID.
            Dim lDataSource As New RelationalDataSource( _
                aDataSourceName, Utils.GetSyntacticallyValidID( _
                aDataSourceName, GetType(RelationalDataSource)))
            lDataSource.ConnectionString = mConnectionString
            aDatabase.DataSources.Add(lDataSource)
            lDataSource.Update()
            Return lDataSource
        End If
    End Function

    Public Sub createDatabaseView()
        Dim lCommand As New OleDbCommand
        With lCommand
            ' Joins customers to products through internet sales, giving one row per sale line, so
            ' a customer appears once for each product line bought.
            .CommandText = "create view vSale " + _
              "as SELECT DimCustomer.CustomerKey AS Customer, " + _
              "DimProduct.ProductKey AS Product, " + _
              "DimProduct.EnglishProductName AS ProductName " + _
              "FROM DimCustomer " + _
              "INNER JOIN FactInternetSales " + _
              "ON DimCustomer.CustomerKey = FactInternetSales.CustomerKey " + _
              "INNER JOIN DimProduct " + _
              "ON FactInternetSales.ProductKey = DimProduct.ProductKey"
            .Connection = New OleDbConnection(mConnectionString)
            ' The connection is opened before Try and closed in Finally, so it is released even
            ' when CREATE VIEW fails, for example because vSale already exists.
            .Connection.Open()
            Try
                .ExecuteNonQuery()
            Finally
                .Connection.Close()
            End Try
        End With
    End Sub

    Public Function createDataSourceView(ByVal aDatabase As Database, _
                                        ByVal aDataSource As DataSource, _
                                        ByVal aDataSourceViewName As String) _
                                        As DataSourceView
        If aDatabase.DataSourceViews.ContainsName(aDataSourceViewName) Then
            MsgBox("Data Source View " + aDataSourceViewName + _
                        " bereits vorhanden!")
            Return aDatabase.DataSourceViews.GetByName( _
                                               aDataSourceViewName)
        Else
            Dim lDataSourceView As New DataSourceView( _
                                            aDataSourceViewName)
            ' Links the view to its data source by ID, which is why the data source from Button2
            ' must exist first.
            lDataSourceView.DataSourceID = aDataSource.ID
            aDatabase.DataSourceViews.Add(lDataSourceView)
            Dim lCommand As New OleDbCommand( _
                        "vSale", _
                        New OleDbConnection(mConnectionString))
            ' TableDirect with the name vSale reads the view as a table, and FillSchema with
            ' SchemaType.Source fetches only column metadata, not rows.
            lCommand.CommandType = CommandType.TableDirect
            Dim lSchema As New DataSet
            Dim lAdapter As New OleDbDataAdapter(lCommand)
            lAdapter.FillSchema(lSchema, SchemaType.Source)
            With lDataSourceView
                ' Prepare the schema.
                .Schema = New DataSet()
                ' Adding the schema of the vSale view
                .Schema.Tables.Add(lSchema.Tables(0).Clone())
                .Update()
            End With
            Return lDataSourceView
        End If
    End Function

    Private Sub createMiningModel()
        Dim lCmd As New AdomdCommand
        With lCmd
            .Connection = New AdomdConnection("Data Source=localhost; Catalog=webSaleDB")
            .Connection.Open()
            ' Customer is the case key, and the nested Products table, keyed by product, is
            ' predicted, so the association rules learn which products are bought together.
            .CommandText = ("CREATE MINING MODEL WebSale " + _
                "( Customer  LONG   KEY,   " + _
                "Products TABLE  PREDICT   " + _
                "( Product TEXT KEY) ) USING Microsoft_Association_Rules")
            Try
                .ExecuteNonQuery()
            Finally
                .Connection.Close()
            End Try
        End With
    End Sub

    Private Sub trainMiningModel()
        Dim lCmd As New AdomdCommand
        With lCmd
            .Connection = New AdomdConnection("Data Source=localhost; Catalog=webSaleDB")
            .Connection.Open()
            ' SHAPE relates an outer query of distinct customers to an inner query of
            ' customer/product rows, giving each customer case a nested product table. Both
            ' queries sort by Customer so rows can be matched on the relating key. SKIP consumes
            ' the inner Customer column, which only serves the RELATE. webSaleSource must name a
            ' data source in webSaleDB.
            .CommandText = "INSERT INTO WebSale ( Customer, " + _
            "Products (SKIP, Product)) SHAPE " + _
            "{ OPENQUERY(webSaleSource,'select distinct Customer " + _
                            "from vSale order by Customer') } " + _
            "APPEND ({OPENQUERY(webSaleSource,'select Customer, " + _
            "ProductName from vSale order by Customer,Product')} " + _
            "RELATE Customer TO Customer) as CustomerProducts"
            Try
                .ExecuteNonQuery()
            Finally
                .Connection.Close()
            End Try
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The returned database is kept for Buttons 2 and 4.
        mDatabase = createDatabase(mServer, txtAnalysisDatenbank.Text)
        Button2.Enabled = True
        MsgBox("Datenbank erzeugt bzw. vorhanden")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' mDatabase is only set by Button1, so this button is enabled once step 1 has run.
        mDataSource = defineDataSource(mDatabase, txtDataSourceName.Text)
        ' Button4 is enabled only after a data source has been defined.
        Button4.Enabled = True
        MsgBox("DatenQuelle hinzugefügt")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        createDatabaseView()
        MsgBox("View vSale wurde erfolgreich erzeugt!")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Uses mDatabase and mDataSource from Buttons 1 and 2, and reads the schema of vSale,
        ' which Button3 creates if it does not yet exist.
        mDataSourceView = createDataSourceView(mDatabase, mDataSource, txtDataSourceViewName.Text)
        MsgBox("Data Source View hinzugefügt")
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        createMiningModel()
        MsgBox("Mining Model wurde erfolgreich erzeugt!")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        trainMiningModel()
        MsgBox("Mining Model wurde erfolgreich trainiert!")
    End Sub
End Class
