Public Module General
    ''' <summary>The skin that the forms apply to their LookAndFeel.</summary>
    Public g_strSkinName As String = "DevExpress Style"

    ''' <summary>The SQL Server instance that the product installs.</summary>
    Public g_DBInstanceName As String = "ESTOCKCARD"

    ''' <summary>
    ''' The key under HKEY_LOCAL_MACHINE whose InstalledInstances value lists the installed instances.
    ''' </summary>
    Public Function GetSQLServerRegistryPath() As String
        Return "SOFTWARE\Microsoft\Microsoft SQL Server"
    End Function
End Module
