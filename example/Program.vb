''' <summary>
''' Runs the SQL Server picker once and prints each field of its result to the console.
''' </summary>
Module Program
    Sub Main()
        Dim result = CBrowseForSQLServer.BrowseForSQLServer()
        Console.WriteLine("strServerName: " & result.strServerName)
        Console.WriteLine("nLocalServer: " & result.nLocalServer)
        Console.WriteLine("bCancel: " & result.bCancel)
    End Sub
End Module
