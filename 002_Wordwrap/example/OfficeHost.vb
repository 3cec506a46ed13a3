' Example: the Office host's part, played for the add-in and no more. It creates the add-in by its
' ProgId as Office does, hands it a host application named on the command line ("Microsoft Word"
' or "Microsoft PowerPoint"), connects it after start-up, clicks its button and disconnects it,
' printing what happens.
Imports Extensibility
Imports Microsoft.Office.Core

''' <summary>The host application object that the add-in reads: its name and command bars.</summary>
Public Class HostApplication

    Public ReadOnly Name As String
    Public ReadOnly CommandBars As New CommandBars("Standard")

    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub

End Class

Module OfficeHost

    Sub Main(ByVal args() As String)
        Dim application As New HostApplication(If(args.Length > 0, args(0), "Microsoft Word"))
        Dim addIn As IDTExtensibility2 = CreateObject("Wordwrap.Connect")
        Dim custom As Array = New Object() {}
        Dim standard As CommandBar = application.CommandBars("Standard")
        addIn.OnConnection(application, ext_ConnectMode.ext_cm_AfterStartup, Nothing, custom)
        Console.WriteLine(application.Name & " shows the add-in's button: " & standard.Controls(0).Caption)
        Try
            standard.Controls(0).Execute()
        Catch ex As Exception
            Console.WriteLine("Clicking it raised: " & ex.Message)
        End Try
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, custom)
        Console.WriteLine("Buttons on the Standard bar after disconnection: " & standard.Controls.Count)
    End Sub

End Module
