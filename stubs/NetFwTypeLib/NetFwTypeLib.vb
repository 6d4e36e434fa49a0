' Stands in for the interop declarations of the Windows Firewall type library (NetFwTypeLib, hnetcfg.dll)
' that 003 setupStatus.AddFireWallException uses: only the interfaces and members it calls. The COM classes
' behind them (ProgIDs HnetCfg.FwMgr, HnetCfg.FwAuthorizedApplication) exist only on Windows; here
' Type.GetTypeFromProgID finds none, so the firewall exceptions are not added (the caller logs the error).
' This file is compiled into the parts that use it (<Compile Include="..." Link="..." />).
Namespace Global.NetFwTypeLib

    Public Interface INetFwAuthorizedApplication
        Property Name As String
        Property ProcessImageFileName As String
        Property Enabled As Boolean
    End Interface

    Public Interface INetFwAuthorizedApplications
        Sub Add(ByVal app As INetFwAuthorizedApplication)
    End Interface

    Public Interface INetFwProfile
        ReadOnly Property AuthorizedApplications As INetFwAuthorizedApplications
    End Interface

    Public Interface INetFwPolicy
        ReadOnly Property CurrentProfile As INetFwProfile
    End Interface

    Public Interface INetFwMgr
        ReadOnly Property LocalPolicy As INetFwPolicy
    End Interface

End Namespace
