' Stand-in for the Extensibility type library: the interface that a COM add-in implements, so that
' the host (Excel) can connect and disconnect it.
Namespace Extensibility

    Public Enum ext_ConnectMode
        ext_cm_Startup
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown
    End Enum

    Public Interface IDTExtensibility2
        Sub OnConnection(Application As Object, ConnectMode As ext_ConnectMode, AddInInst As Object, ByRef custom As Array)
        Sub OnDisconnection(RemoveMode As ext_DisconnectMode, ByRef custom As Array)
        Sub OnAddInsUpdate(ByRef custom As Array)
        Sub OnStartupComplete(ByRef custom As Array)
        Sub OnBeginShutdown(ByRef custom As Array)
    End Interface

End Namespace
