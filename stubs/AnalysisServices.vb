' Stand-in for AMO (Microsoft.AnalysisServices) talking to an Analysis Services server on this
' machine. The server's databases are files in StandIn.DataFolder: <database>/database.xml holds
' a database with its data sources and data source views, <database>/<model>.model.xml
' a mining model (see AdomdClient.vb). Only the members that the program calls, and those that
' the ADOMD.NET stand-in shares.
Namespace Global.Microsoft.AnalysisServices
    Public Class Server
        Public ReadOnly Property Databases As New NamedComponentCollection(Of Database)(Nothing)

        ' Reads the databases that earlier runs sent to the server.
        Public Sub Connect(ByVal aServerName As String)
            InitWebSale.StandIn.CheckThisMachine(aServerName)
            For Each lFolder As DirectoryInfo In Directory.CreateDirectory(InitWebSale.StandIn.DataFolder).GetDirectories()
                Databases.Add(Database.Load(lFolder.Name))
            Next
        End Sub
    End Class

    Public MustInherit Class NamedComponent
        Public Property Name As String
        Public Property ID As String
        <XmlIgnore()> Public Property Parent As NamedComponent

        ' Sends the object to the server: a minor object is kept in its database's file.
        Public Overridable Sub Update()
            Parent.Update()
        End Sub

        Friend Shared Function Read(Of T)(ByVal aFile As String) As T
            Using lStream As FileStream = File.OpenRead(aFile)
                Return CType(New XmlSerializer(GetType(T)).Deserialize(lStream), T)
            End Using
        End Function

        Protected Sub Write(ByVal aFile As String)
            Directory.CreateDirectory(Path.GetDirectoryName(aFile))
            Using lStream As FileStream = File.Create(aFile)
                Call New XmlSerializer(Me.GetType()).Serialize(lStream, Me)
            End Using
        End Sub
    End Class

    Public Class NamedComponentCollection(Of T As NamedComponent)
        Inherits Collection(Of T)
        Private ReadOnly mOwner As NamedComponent

        Public Sub New(ByVal aOwner As NamedComponent)
            mOwner = aOwner
        End Sub

        Public Function ContainsName(ByVal aName As String) As Boolean
            Return Find(aName) IsNot Nothing
        End Function

        Public Function GetByName(ByVal aName As String) As T
            If Not ContainsName(aName) Then Throw New ArgumentException("The object " + aName + " does not exist.")
            Return Find(aName)
        End Function

        Private Function Find(ByVal aName As String) As T
            Return Me.FirstOrDefault(Function(aItem) String.Equals(aItem.Name, aName, StringComparison.OrdinalIgnoreCase))
        End Function

        Protected Overrides Sub InsertItem(ByVal aIndex As Integer, ByVal aItem As T)
            aItem.Parent = mOwner
            MyBase.InsertItem(aIndex, aItem)
        End Sub
    End Class

    Public Class Database
        Inherits NamedComponent
        Public ReadOnly Property DataSources As NamedComponentCollection(Of DataSource)
        Public ReadOnly Property DataSourceViews As NamedComponentCollection(Of DataSourceView)
        ' Kept in files of their own, which the ADOMD.NET stand-in writes.
        <XmlIgnore()> Public ReadOnly Property MiningModels As NamedComponentCollection(Of MiningModel)

        Public Sub New()
            DataSources = New NamedComponentCollection(Of DataSource)(Me)
            DataSourceViews = New NamedComponentCollection(Of DataSourceView)(Me)
            MiningModels = New NamedComponentCollection(Of MiningModel)(Me)
        End Sub

        Public Sub New(ByVal aName As String)
            Me.New()
            Name = aName
            ID = aName
        End Sub

        Friend Shared Function FolderOf(ByVal aName As String) As String
            Return Path.Combine(InitWebSale.StandIn.DataFolder, aName)
        End Function

        Public Overrides Sub Update()
            Write(Path.Combine(FolderOf(Name), "database.xml"))
        End Sub

        Friend Shared Function Load(ByVal aName As String) As Database
            Dim lFile As String = Path.Combine(FolderOf(aName), "database.xml")
            If Not File.Exists(lFile) Then
                Throw New InvalidOperationException("The database " + aName + " does not exist on the server.")
            End If
            Dim lDatabase As Database = Read(Of Database)(lFile)
            For Each lModelFile As String In Directory.GetFiles(FolderOf(aName), "*.model.xml")
                lDatabase.MiningModels.Add(Read(Of MiningModel)(lModelFile))
            Next
            Return lDatabase
        End Function
    End Class

    <XmlInclude(GetType(RelationalDataSource))> _
    Public MustInherit Class DataSource
        Inherits NamedComponent
        Public Property ConnectionString As String
    End Class

    Public Class RelationalDataSource
        Inherits DataSource

        Public Sub New()
        End Sub

        Public Sub New(ByVal aName As String, ByVal aID As String)
            Name = aName
            ID = aID
        End Sub
    End Class

    Public Class DataSourceView
        Inherits NamedComponent
        Public Property DataSourceID As String
        Public Property Schema As DataSet

        Public Sub New()
        End Sub

        Public Sub New(ByVal aName As String)
            Name = aName
            ID = aName
        End Sub
    End Class

    ' A mining model made by DMX CREATE MINING MODEL and trained by INSERT INTO.
    Public Class MiningModel
        Inherits NamedComponent
        Public Property Algorithm As String
        Public Property Columns As New List(Of MiningModelColumn)
        Public Property Cases As New List(Of MiningCase)

        Public Overrides Sub Update()
            Write(Path.Combine(Database.FolderOf(Parent.Name), Name + ".model.xml"))
        End Sub
    End Class

    ' Content holds the column's type and flags as written, such as "LONG KEY"; a nested table
    ' holds its columns.
    Public Class MiningModelColumn
        Public Property Name As String
        Public Property Content As String
        Public Property Columns As New List(Of MiningModelColumn)
    End Class

    ' One value per column of the model, in its order: Values for plain columns, Tables for
    ' nested tables, whose rows are cases of their own.
    Public Class MiningCase
        Public Property Values As New List(Of String)
        Public Property Tables As New List(Of List(Of MiningCase))
    End Class

    Public NotInheritable Class Utils
        ' Characters that an object ID can't hold become underscores; an ID has at most 100.
        Public Shared Function GetSyntacticallyValidID(ByVal aName As String, ByVal aType As Type) As String
            Dim lID As String = Regex.Replace(aName, "[.,;'`:/\\*|?""&%$!+=()\[\]{}<>\p{C}]", "_")
            Return lID.Substring(0, Math.Min(lID.Length, 100))
        End Function
    End Class
End Namespace
