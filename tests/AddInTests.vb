Imports Extensibility
Imports OfficeHost

Public Class AddInTests

    Private ReadOnly custom As Array = New Object() {}

    Private Function Captions(ByVal host As HostApplication) As IEnumerable(Of String)
        Return host.CommandBars("Standard").Controls.Select(Function(button) button.Caption)
    End Function

    <Fact>
    Public Sub TheButtonAppearsOnceTheHostHasStarted()
        Dim late As New HostApplication("Microsoft Word")
        Dim addIn As IDTExtensibility2 = CreateObject("Wordwrap.Connect")
        addIn.OnConnection(late, ext_ConnectMode.ext_cm_AfterStartup, Nothing, custom)
        Assert.Equal({"Khmer Word Wrap"}, Captions(late))

        Dim starting As New HostApplication("Microsoft PowerPoint")
        addIn = CreateObject("Wordwrap.Connect")
        addIn.OnConnection(starting, ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        Assert.Empty(Captions(starting))
        addIn.OnStartupComplete(custom)
        Assert.Equal({"Khmer Word Wrap"}, Captions(starting))
    End Sub

    <Fact>
    Public Sub DisconnectingRemovesTheButton()
        Dim host As New HostApplication("Microsoft Word")
        Dim addIn As IDTExtensibility2 = CreateObject("Wordwrap.Connect")
        addIn.OnConnection(host, ext_ConnectMode.ext_cm_AfterStartup, Nothing, custom)
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, custom)
        Assert.Empty(Captions(host))
    End Sub

End Class
