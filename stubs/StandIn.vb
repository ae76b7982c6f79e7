' Shared by the stand-ins in stubs/ for SQL Server (OleDb.vb) and Analysis Services
' (AnalysisServices.vb, AdomdClient.vb): where their data files lie and which server names
' mean this machine.
Public Module StandIn
    ' The catalogs and Analysis databases are kept here; tests point it at a temporary folder.
    Public Property DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    ' A connection string whose Data Source names this machine, as the OleDb and ADOMD.NET
    ' stand-ins take it.
    Friend Function ParseConnectionString(ByVal aConnectionString As String) As DbConnectionStringBuilder
        Dim lBuilder As New DbConnectionStringBuilder With {.ConnectionString = aConnectionString}
        CheckThisMachine(CStr(lBuilder("Data Source")))
        Return lBuilder
    End Function

    Friend Sub CheckThisMachine(ByVal aServerName As String)
        If Not {"localhost", "127.0.0.1", ".", "(local)", Environment.MachineName}.Contains( _
                aServerName, StringComparer.OrdinalIgnoreCase) Then
            Throw New InvalidOperationException("A connection cannot be made to " + aServerName + _
                ": the stand-in server serves this machine only.")
        End If
    End Sub
End Module
