Namespace Global.Server_Application
    ''' <summary>
    ''' Where the retention module is opened from, passed to ClsRecordMgt.New: Client reads the
    ''' connection from the user's registry (HKCU), Server from the machine's (HKLM ...\DVSB\Server).
    ''' 003 (RootNamespace Server_Application) passes FORMTYPE.Server.
    ''' </summary>
    Public Enum FORMTYPE
        Client = 2
        Server = 3
    End Enum
End Namespace
