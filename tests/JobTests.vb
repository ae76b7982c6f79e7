<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Each test runs FormMain's jobs as its buttons do, on a stand-in server whose data folder is new.
Public Class JobTests
    Private ReadOnly mForm As FormMain

    Public Sub New()
        StandIn.DataFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        mForm = New FormMain()
    End Sub

    Private Function Field(ByVal aForm As FormMain, ByVal aName As String) As Object
        ' Reads a private instance field of the form by name; a name the form lacks gives Nothing
        ' from GetField and so a NullReferenceException.
        Return GetType(FormMain).GetField(aName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(aForm)
    End Function

    ' createMiningModel and trainMiningModel are private: the buttons 3 and 4 call them.
    Private Sub Run(ByVal aMethod As String)
        Try
            GetType(FormMain).GetMethod(aMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mForm, Nothing)
        Catch ex As TargetInvocationException
            ' Invoke wraps whatever the job throws; rethrowing the inner exception lets ThrowsAny
            ' and test failures see the job's own error.
            Throw ex.InnerException
        End Try
    End Sub

    ' The view, step 1 and step 2, in the order that the form asks for.
    Private Function Prepare(ByVal aDataSourceName As String) As Database
        ' Order matters: createMiningModel fails without these steps, as
        ' MiningModelFailsWithoutItsCatalogOrWhenItExists shows, and step 2 takes the database
        ' that step 1 returns.
        mForm.createDatabaseView()
        Dim lDatabase As Database = mForm.createDatabase(CType(Field(mForm, "mServer"), Server), "webSaleDB")
        mForm.defineDataSource(lDatabase, aDataSourceName)
        Return lDatabase
    End Function

    ' What the server holds, as the next start reads it.
    Private Function Stored() As Database
        ' A new Server rebuilds its databases from the files in DataFolder, so the tests check
        ' what was written rather than the form's objects in memory.
        Dim lServer As New Server
        lServer.Connect("localhost")
        Return lServer.Databases.GetByName("webSaleDB")
    End Function

    <Fact> Public Sub StartConnectsToTheServerAndItsDatabases()
        mForm.createDatabase(CType(Field(mForm, "mServer"), Server), "webSaleDB")
        ' The second form is separate from mForm, so it can only find webSaleDB through the files
        ' that the first one wrote.
        Assert.True(CType(Field(New FormMain(), "mServer"), Server).Databases.ContainsName("webSaleDB"))
    End Sub

    <Fact> Public Sub DatabaseViewJoinsSalesToCustomersAndProducts()
        mForm.createDatabaseView()
        Dim lSale As New DataTable
        ' The catalog AdventureWorksDW is a SQLite file of the stand-in.
        Call New SqliteDataAdapter("select * from vSale order by Customer, Product", _
            "Data Source=" + Path.Combine(StandIn.DataFolder, "AdventureWorksDW.sqlite")).Fill(lSale)
        ' One row per customer and product, ordered by Customer then Product; joining ItemArray
        ' with spaces gives Customer, Product and ProductName, so customer 11000 has products 310,
        ' 477 and 478.
        Assert.Equal({"11000 310 Road-150 Red, 62", "11000 477 Water Bottle - 30 oz.", "11000 478 Mountain Bottle Cage", _
                      "11001 477 Water Bottle - 30 oz.", "11001 528 Mountain Tire Tube", "11002 310 Road-150 Red, 62", _
                      "11003 477 Water Bottle - 30 oz."}, _
                     lSale.Rows.Cast(Of DataRow)().Select(Function(aRow) String.Join(" ", aRow.ItemArray)))
    End Sub

    <Fact> Public Sub DatabaseViewCreatedTwiceRaisesTheServersError()
        mForm.createDatabaseView()
        Assert.ThrowsAny(Of Exception)(AddressOf mForm.createDatabaseView)
    End Sub

    <Fact> Public Sub AnalysisDatabaseIsSentToTheServer()
        mForm.createDatabase(CType(Field(mForm, "mServer"), Server), "webSaleDB")
        Assert.Equal("webSaleDB", Stored().ID)
    End Sub

    <Fact> Public Sub DataSourceReadsTheWarehouse()
        ' Step 2 needs the database of step 1, so a fresh session can't click it.
        Assert.False(mForm.Controls.Find("Button2", True)(0).Enabled)
        Prepare("webSaleSource")
        Assert.Equal(Field(mForm, "mConnectionString"), Stored().DataSources.GetByName("webSaleSource").ConnectionString)
    End Sub

    <Fact> Public Sub DataSourceViewHoldsTheSchemaOfVSale()
        Assert.False(mForm.Controls.Find("Button4", True)(0).Enabled)
        Dim lDatabase As Database = Prepare("webSaleSource")
        mForm.createDataSourceView(lDatabase, lDatabase.DataSources.GetByName("webSaleSource"), "webSaleView")
        Dim lView As DataSourceView = Stored().DataSourceViews.GetByName("webSaleView")
        Assert.Equal("webSaleSource", lView.DataSourceID)
        Assert.Equal({"Customer", "Product", "ProductName"}, _
                     lView.Schema.Tables(0).Columns.Cast(Of DataColumn)().Select(Function(aColumn) aColumn.ColumnName))
    End Sub

    <Fact> Public Sub MiningModelKeepsItsColumnsAndAlgorithm()
        Prepare("webSaleSource")
        Run("createMiningModel")
        Dim lModel As MiningModel = Stored().MiningModels.GetByName("WebSale")
        Assert.Equal("Microsoft_Association_Rules", lModel.Algorithm)
        ' Top-level columns come first, then the nested columns of column 1, Products; Content
        ' holds the upper-cased words after each name, giving "Customer LONG KEY".
        Assert.Equal({"Customer LONG KEY", "Products TABLE PREDICT", "Product TEXT KEY"}, _
                     lModel.Columns.Concat(lModel.Columns(1).Columns).Select(Function(aColumn) aColumn.Name + " " + aColumn.Content))
    End Sub

    <Fact> Public Sub TrainingKeepsEachCustomerWithTheProductsBought()
        Prepare("webSaleSource")
        Run("createMiningModel")
        Run("trainMiningModel")
        ' Values(0) is Customer and Tables(1) is the Products table, whose cases hold the product
        ' name in Values(0); customer 11000's three vSale rows become one case with three
        ' products.
        Assert.Equal({"11000: Road-150 Red, 62; Water Bottle - 30 oz.; Mountain Bottle Cage", _
                      "11001: Water Bottle - 30 oz.; Mountain Tire Tube", "11002: Road-150 Red, 62", "11003: Water Bottle - 30 oz."}, _
                     Stored().MiningModels.GetByName("WebSale").Cases.Select(Function(aCase) aCase.Values(0) + ": " + _
                        String.Join("; ", aCase.Tables(1).Select(Function(aProduct) aProduct.Values(0)))))
    End Sub

    <Fact> Public Sub MiningModelFailsWithoutItsCatalogOrWhenItExists()
        ' The fresh folder has no webSaleDB yet, so the first call fails; the third call fails on
        ' the existing model name.
        Assert.ThrowsAny(Of Exception)(Sub() Run("createMiningModel"))
        Prepare("webSaleSource")
        Run("createMiningModel")
        Assert.ThrowsAny(Of Exception)(Sub() Run("createMiningModel"))
    End Sub

    <Fact> Public Sub TrainingFailsFromAnUnknownDataSource()
        ' Creating the model reads no data source, but training reads through OPENQUERY, whose
        ' lookup of the source by name fails when only otherSource exists.
        Prepare("otherSource")
        Run("createMiningModel")
        Assert.ThrowsAny(Of Exception)(Sub() Run("trainMiningModel"))
    End Sub
End Class
