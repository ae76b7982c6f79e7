' Stand-in for ADOMD.NET (Microsoft.AnalysisServices.AdomdClient) sending DMX to the Analysis
' Services server on this machine: the same server as the AMO stand-in (AnalysisServices.vb),
' whose database files it reads and writes. DMX is parsed: CREATE MINING MODEL keeps the
' model's columns and algorithm, INSERT INTO keeps the cases read through OPENQUERY. The
' mining algorithms are Analysis Services' engine and are not rebuilt: no rules are mined.
Namespace Global.Microsoft.AnalysisServices.AdomdClient
    ''' <summary>
    ''' Tokenizes DMX text and runs CREATE MINING MODEL or INSERT INTO against the Database that
    ''' Open loads, so Open must come before ExecuteNonQuery. Take and Peek walk one shared token
    ''' list, and Columns recurses into nested tables. ToCase fits each source row and its related
    ''' child rows to the model's columns before Update writes the model file.
    ''' </summary>
    Public Class AdomdConnection
        Private ReadOnly mConnectionString As String
        Friend Catalog As Database

        Public Sub New(ByVal aConnectionString As String)
            mConnectionString = aConnectionString
        End Sub

        Public Sub Open()
            ' Unlike ADOMD.NET, which can reach a remote server, this Open accepts only a Data
            ' Source naming this machine, and it reads the catalog's files instead of opening a
            ' session.
            Catalog = Database.Load(CStr(InitWebSale.StandIn.ParseConnectionString(mConnectionString)("Catalog")))
        End Sub

        Public Sub Close()
            Catalog = Nothing
        End Sub
    End Class

    Public Class AdomdCommand
        Public Property Connection As AdomdConnection
        Public Property CommandText As String
        Private mTokens As List(Of String)
        Private mPosition As Integer

        Public Function ExecuteNonQuery() As Integer
            mTokens = Regex.Matches(CommandText, "\[[^\]]*\]|'(?:[^']|'')*'|\w+|\S"). _
                        Cast(Of Match)().Select(Function(aMatch) aMatch.Value).ToList()
            mPosition = 0
            Select Case Peek().ToUpperInvariant()
                Case "CREATE" : CreateMiningModel(Connection.Catalog)
                Case "INSERT" : InsertInto(Connection.Catalog)
                ' Any other statement fails here, including a DMX SELECT or DROP that Analysis
                ' Services accepts.
                Case Else : Throw New NotSupportedException("DMX statement not supported: " + CommandText)
            End Select
            If mPosition < mTokens.Count Then Throw New FormatException("DMX: unexpected '" + Peek() + "'.")
            Return 0
        End Function

        ' CREATE MINING MODEL name (columns) USING algorithm
        Private Sub CreateMiningModel(ByVal aDatabase As Database)
            Take("CREATE") : Take("MINING") : Take("MODEL")
            Dim lModel As New MiningModel With {.Name = Name()}
            If aDatabase.MiningModels.ContainsName(lModel.Name) Then
                Throw New InvalidOperationException("The mining model " + lModel.Name + " already exists.")
            End If
            lModel.Columns = Columns()
            Take("USING")
            ' The algorithm name is kept as written, without the server's check that such an
            ' algorithm exists.
            lModel.Algorithm = Take()
            aDatabase.MiningModels.Add(lModel)
            lModel.Update()
        End Sub

        ' INSERT INTO model (mapping) source, where source is a rowset or
        ' SHAPE {rowset} APPEND ({rowset} RELATE column TO column) [AS alias], ...
        Private Sub InsertInto(ByVal aDatabase As Database)
            Take("INSERT") : Take("INTO")
            Dim lModel As MiningModel = aDatabase.MiningModels.GetByName(Name())
            Dim lMapping As List(Of MiningModelColumn) = Columns()
            Dim lSource As New DataSet
            If Peek().ToUpperInvariant() = "SHAPE" Then
                Take("SHAPE") : Take("{")
                Dim lMaster As DataTable = Rowset(aDatabase, lSource)
                Take("}") : Take("APPEND")
                Do
                    Take("(") : Take("{")
                    Dim lChild As DataTable = Rowset(aDatabase, lSource)
                    Take("}") : Take("RELATE")
                    Dim lParentColumn As String = Name()
                    Take("TO")
                    lSource.Relations.Add(Nothing, lMaster.Columns(lParentColumn), lChild.Columns(Name()), False)
                    Take(")")
                    If Peek().ToUpperInvariant() = "AS" Then Take() : Take()
                Loop While Peek() = "," AndAlso Take() = ","
            Else
                Rowset(aDatabase, lSource)
            End If
            lModel.Cases = lSource.Tables(0).Rows.Cast(Of DataRow)(). _
                Select(Function(aRow) ToCase(aRow, lMapping, lModel.Columns)).ToList()
            lModel.Update()
        End Sub

        ' OPENQUERY(data source, 'query'): the query runs through the data source's connection.
        Private Function Rowset(ByVal aDatabase As Database, ByVal aSource As DataSet) As DataTable
            Take("OPENQUERY") : Take("(")
            Dim lDataSource As DataSource = aDatabase.DataSources.GetByName(Name())
            Take(",")
            Dim lQuery As String = Take()
            Take(")")
            Dim lTable As DataTable = aSource.Tables.Add()
            Call New OleDbDataAdapter(New OleDbCommand(lQuery.Substring(1, lQuery.Length - 2).Replace("''", "'"), _
                New OleDbConnection(lDataSource.ConnectionString))).Fill(lTable)
            Return lTable
        End Function

        ' Each mapped column takes the next column of the source row, its own columns first, then
        ' the tables related to it; SKIP passes one by.
        Private Function ToCase(ByVal aRow As DataRow, ByVal aMapping As List(Of MiningModelColumn), _
                                ByVal aColumns As List(Of MiningModelColumn)) As MiningCase
            Dim lCase As New MiningCase
            For Each lColumn As MiningModelColumn In aColumns
                lCase.Values.Add(Nothing)
                lCase.Tables.Add(New List(Of MiningCase))
            Next
            For lSource As Integer = 0 To aMapping.Count - 1
                Dim lMapped As MiningModelColumn = aMapping(lSource)
                If lMapped.Name.ToUpperInvariant() = "SKIP" Then Continue For
                Dim lIndex As Integer = aColumns.FindIndex(Function(aColumn) String.Equals( _
                    aColumn.Name, lMapped.Name, StringComparison.OrdinalIgnoreCase))
                If lIndex < 0 Then Throw New ArgumentException("The column " + lMapped.Name + " is not in the mining model.")
                If lSource < aRow.Table.Columns.Count Then
                    lCase.Values(lIndex) = Convert.ToString(aRow(lSource), CultureInfo.InvariantCulture)
                Else
                    For Each lChild As DataRow In aRow.GetChildRows(aRow.Table.ChildRelations(lSource - aRow.Table.Columns.Count))
                        lCase.Tables(lIndex).Add(ToCase(lChild, lMapped.Columns, aColumns(lIndex).Columns))
                    Next
                End If
            Next
            Return lCase
        End Function

        ' (column, ...) where a column is: name [type and flags] [(columns)]
        Private Function Columns() As List(Of MiningModelColumn)
            Dim lColumns As New List(Of MiningModelColumn)
            Take("(")
            Do
                Dim lColumn As New MiningModelColumn With {.Name = Name()}
                Dim lWords As New List(Of String)
                Do Until ",()".Contains(Peek())
                    lWords.Add(Take().ToUpperInvariant())
                Loop
                lColumn.Content = String.Join(" ", lWords)
                If Peek() = "(" Then lColumn.Columns = Columns()
                lColumns.Add(lColumn)
            Loop While Take() = ","
            If mTokens(mPosition - 1) <> ")" Then Throw New FormatException("DMX: ')' expected.")
            Return lColumns
        End Function

        Private Function Name() As String
            Return Take().Trim("["c, "]"c)
        End Function

        Private Function Peek() As String
            Return If(mPosition < mTokens.Count, mTokens(mPosition), "")
        End Function

        Private Function Take(Optional ByVal aExpected As String = Nothing) As String
            If mPosition >= mTokens.Count OrElse (aExpected IsNot Nothing AndAlso _
                    Not String.Equals(Peek(), aExpected, StringComparison.OrdinalIgnoreCase)) Then
                Throw New FormatException("DMX: '" + If(aExpected, "more") + "' expected near '" + Peek() + "'.")
            End If
            mPosition += 1
            Return mTokens(mPosition - 1)
        End Function
    End Class
End Namespace
