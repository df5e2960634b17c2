' Stand-in for the Windows shell's COM object Shell.Application: NameSpace(18), the Network
' folder, holds one item for each computer of the stand-in network (see StubNetwork.vb).
<ProgId("Shell.Application")>
Public Class ShellApplication
    Public Function [NameSpace](folder As Object) As ShellFolder
        If CInt(folder) <> 18 Then Return Nothing
        Return New ShellFolder
    End Function
End Class

Public Class ShellFolder
    Public Function Items() As List(Of ShellItem)
        Return Entries().Select(Function(entry) entry.Split("\"c)(0)).Distinct(StringComparer.OrdinalIgnoreCase).Select(Function(name) New ShellItem With {.Name = name}).ToList()
    End Function
End Class

Public Class ShellItem
    Public Property Name As String
End Class
