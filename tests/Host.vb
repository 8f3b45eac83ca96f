Imports Xunit

' The tests share the library's global state (defs) and the database, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host program: this project is an executable whose App.config holds what the host's
''' .config holds, and it becomes the entry assembly of the test domain so that the library's
''' settings are read from that .config, as in the host.
''' </summary>
Public Module Program

    Sub Main()
    End Sub

    Private started As Boolean

    ''' <summary>The host's start-up, once a run: InitLengowData with the host's connection string.</summary>
    Public Sub StartHost()
        If started Then Return
        AppDomain.CurrentDomain.ExecuteAssembly(GetType(Program).Assembly.Location)
        defs.InitLengowData(Syvoza.slConnect.gDBConfigMgr.cxString)
        started = True
    End Sub

    Public Function NewId() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

End Module
