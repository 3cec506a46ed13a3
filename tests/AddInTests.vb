' Tests the add-in against the example host. Each test creates the add-in by ProgId and connects
' it through Connected, then reads the captions of the Standard bar's buttons through Captions.
' After an after-start-up connection the button is there at once. After a start-up connection it
' appears only once OnStartupComplete is called, and disconnecting takes it away again.
Imports Extensibility
Imports OfficeHost

Public Class AddInTests

    ''' <summary>
    ''' One empty array is passed as the custom argument of every call, and no test reads it back.
    ''' </summary>
    Private ReadOnly custom As Array = New Object() {}

    ''' <summary>Creates the add-in by its ProgId, as Office does, and connects it to the host.</summary>
    Private Function Connected(ByVal host As HostApplication, ByVal mode As ext_ConnectMode) As IDTExtensibility2
        Connected = CreateObject("Wordwrap.Connect")
        Connected.OnConnection(host, mode, Nothing, custom)
    End Function

    Private Function Captions(ByVal host As HostApplication) As IEnumerable(Of String)
        Return host.CommandBars("Standard").Controls.Select(Function(button) button.Caption)
    End Function

    <Fact>
    Public Sub TheButtonAppearsOnceTheHostHasStarted()
        Dim late As New HostApplication("Microsoft Word")
        Connected(late, ext_ConnectMode.ext_cm_AfterStartup)
        Assert.Equal({"Khmer Word Wrap"}, Captions(late))

        Dim starting As New HostApplication("Microsoft PowerPoint")
        ' The instance is kept so that OnStartupComplete reaches the same add-in that was
        ' connected in Startup mode.
        Dim addIn As IDTExtensibility2 = Connected(starting, ext_ConnectMode.ext_cm_Startup)
        Assert.Empty(Captions(starting))
        addIn.OnStartupComplete(custom)
        Assert.Equal({"Khmer Word Wrap"}, Captions(starting))
    End Sub

    <Fact>
    Public Sub DisconnectingRemovesTheButton()
        Dim host As New HostApplication("Microsoft Word")
        Connected(host, ext_ConnectMode.ext_cm_AfterStartup).OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, custom)
        Assert.Empty(Captions(host))
    End Sub

End Class
