Option Strict Off
Option Explicit On

Imports Extensibility
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Office.Core
<GuidAttribute("1328AB3D-D582-4D48-8BF8-BF70B145DA01"), ProgIdAttribute("Wordwrap.Connect")> _
Partial Public Class Connect
	Implements Extensibility.IDTExtensibility2
	
	''' <summary>
	''' Declared WithEvents so that the Handles clause on MyButton_Click receives this button's
	''' Click events.
	''' </summary>
	Private WithEvents MyButton As CommandBarButton
	''' <summary>
	''' The host is held late-bound as Object, and Option Strict Off lets the click handler read its
	''' name property at run time.
	''' </summary>
	Private applicationObject As Object
	Private addInInstance As Object
	

	Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

	End Sub

	''' <summary>
	''' Adds the button that starts the tool to the host's Standard command bar.
	''' </summary>
	Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
		MyButton = applicationObject.CommandBars("Standard").Controls.Add()
		MyButton.Caption = "Khmer Word Wrap"
	End Sub

	Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

	End Sub

	Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
		MyButton.Delete()
		MyButton = Nothing
	End Sub

	''' <summary>
	''' When the add-in is loaded after the host has started, the host does not raise
	''' OnStartupComplete, so this method calls it directly.
	''' </summary>
	Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
       
        applicationObject = application
        addInInstance = addInInst
        If connectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
            OnStartupComplete(custom)
        End If
	End Sub

    Private Sub MyButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles MyButton.Click
        ' The started tool inherits this working directory, so any relative paths it uses resolve
        ' inside its install folder.
        Directory.SetCurrentDirectory("C:\Program Files\Common Files\Microsoft Shared\MSInfo\TALRITEC Tools\UniLinebreaking")
        ' The host's name must match one of these strings exactly; any other host leaves the click
        ' doing nothing.
        If applicationObject.name = "Microsoft Word" Then
            ' Shell starts the program and returns without waiting for it, giving its window
            ' focus.
            Shell("C:\Program Files\Common Files\Microsoft Shared\MSInfo\TALRITEC Tools\UniLinebreaking\LineBreakingWord.exe", AppWinStyle.NormalFocus)
        ElseIf applicationObject.name = "Microsoft PowerPoint" Then
            Shell("C:\Program Files\Common Files\Microsoft Shared\MSInfo\TALRITEC Tools\UniLinebreaking\LineBreakingPowerPoint.exe", AppWinStyle.NormalFocus)
        End If
    End Sub


End Class
