' The stand-in network that the Shell.Application and SMO stand-ins read: the environment
' variable STUB_NETWORK, entries separated by ";", each COMPUTER or COMPUTER\INSTANCE.
Friend Module StubNetwork
    Friend Function Entries() As String()
        Return (Environment.GetEnvironmentVariable("STUB_NETWORK") & "").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
    End Function
End Module
