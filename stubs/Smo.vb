' Stand-in for SQL Server Management Objects' network search: it sends nothing over any network
' and gives one row for each COMPUTER\INSTANCE entry of the stand-in network (see StubNetwork.vb).
Namespace Microsoft.SqlServer.Management.Smo
    Public Class SmoApplication
        ''' <summary>Columns Name (COMPUTER\INSTANCE), Server and Instance; localOnly keeps this machine's.</summary>
        Public Shared Function EnumAvailableSqlServers(localOnly As Boolean) As DataTable
            Dim table As New DataTable
            table.Columns.Add("Name")
            table.Columns.Add("Server")
            table.Columns.Add("Instance")
            For Each entry In Entries()
                Dim parts = entry.Split("\"c)
                If parts.Length = 2 AndAlso (Not localOnly OrElse parts(0) = Environment.MachineName) Then
                    table.Rows.Add(entry, parts(0), parts(1))
                End If
            Next
            Return table
        End Function
    End Class
End Namespace
