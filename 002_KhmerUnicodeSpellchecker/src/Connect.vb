Option Strict Off
Option Explicit On

Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

<GuidAttribute("66CFB858-6F33-4147-8C52-CADEEC2DF076"), ProgIdAttribute("KhmerUnicodeSpellchecker.Connect")> _
Public Class Connect
	Implements Extensibility.IDTExtensibility2
	
	''' <summary>
	''' WithEvents is what lets MyButton_Click receive the button's Click. The field is set in
	''' OnStartupComplete and cleared in OnBeginShutdown.
	''' </summary>
	Private WithEvents MyButton As CommandBarButton
	
	''' <summary>
	''' Held as Object under Option Strict Off, so members such as CommandBars, ActiveExplorer and
	''' name are resolved at run time for whichever host loaded the add-in.
	''' </summary>
	Private applicationObject As Object
	Private addInInstance As Object
	
	'called when the add-in is unloading
	Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
		' If MyButton is Nothing or already deleted, the error is skipped rather than raised out
		' of shutdown.
		On Error Resume Next
		'remove the command bar button
		MyButton.Delete()
		MyButton = Nothing
	End Sub
	
	Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
	End Sub
	
	'called when the add-in is loading
	Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
		' Any failing step, such as a missing "Standard" bar, is silently skipped, so the button
		' may just not appear.
		On Error Resume Next
		'Obtain reference to the CommandBars collection object.
		Dim cmdBars As CommandBars = applicationObject.CommandBars
		If cmdBars Is Nothing Then
			' Fallback for a host object that has no CommandBars of its own: take them from its
			' active explorer window.
			cmdBars = applicationObject.ActiveExplorer.CommandBars
		End If
		
		Dim cmdBar As CommandBar
		
		cmdBar = cmdBars.Item("Standard")
		' Looks up an existing control by its caption, so loading the add-in again reuses that
		' button instead of adding a second one. If the lookup raises an error, the assignment is
		' skipped and the Nothing test decides whether to add a new button.
		MyButton = cmdBar.Controls.Item("Spell Checker")
		If MyButton Is Nothing Then
			MyButton = cmdBar.Controls.Add(MsoControlType.msoControlButton)
			With MyButton
				.Caption = "Spell Checker"
				.Style = MsoButtonStyle.msoButtonCaption
				.Tag = "Spell Checker"
				'assign an icon
				.FaceId = 5
				'assign the action
				.OnAction = "!<KhmerUnicodeSpellchecker.Connect>"
				
				.Visible = True
			End With
		End If
		' Only the local references are released; the button itself stays reachable through
		' MyButton.
		cmdBar = Nothing
		cmdBars = Nothing
	End Sub
	
	'receives notification that the Add-In is being unloaded
	Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
		On Error Resume Next
		'only fire if the host application is not shutting down
		If Not (RemoveMode = ext_DisconnectMode.ext_dm_HostShutdown) Then
			OnBeginShutdown(custom)
		End If
		applicationObject = Nothing
	End Sub
	
	'receives notification when the Add-In is connected to the application
	Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
		applicationObject = application
		addInInstance = addInInst
		
		' At startup the host calls OnStartupComplete itself after loading. When the add-in is
		' connected later, that call never comes, so it is made here to create the button.
		If Not connectMode = ext_ConnectMode.ext_cm_Startup Then
			OnStartupComplete(custom)
		End If
	End Sub
	
    'The Add-In has a reference to the CommandBarButton object
    'through the MyButton field. Use the "WithEvents" keyword when the
    'field is declared to catch the object's events.
    'The object's events as defined in the VBA help file are:
    '
    'Sub Click (Ctrl As CommandBarButton, CancelDefault As Boolean)
    '
    'where:
    '
    'Ctrl     The object of the current button in the current toolbar.
    'CancelDefault   Set this to True if you want to change the default action.
    Private Sub MyButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles MyButton.Click
        ' Shell passes the host's current directory to the launched tool. This line changes that
        ' directory for the whole host process.
        System.IO.Directory.SetCurrentDirectory("C:\Program Files\Common Files\Microsoft Shared\MSInfo\TALRITEC Tools\UniSpellchecker")
        ' Picks the tool by the host's name property. Any name other than these three launches
        ' nothing.
        If applicationObject.name = "Microsoft Word" Then
            Shell("C:\Program Files\Common Files\Microsoft Shared\MSInfo\TALRITEC Tools\UniSpellchecker\Wordspellchecker.exe", AppWinStyle.NormalFocus)
        ElseIf applicationObject.name = "Microsoft Excel" Then
            Shell("C:\Program Files\Common Files\Microsoft Shared\MSInfo\TALRITEC Tools\UniSpellchecker\Excelspellchecker.exe", AppWinStyle.NormalFocus)
        ElseIf applicationObject.name = "Microsoft PowerPoint" Then
            Shell("C:\Program Files\Common Files\Microsoft Shared\MSInfo\TALRITEC Tools\UniSpellchecker\PowerPointspellchecker.exe", AppWinStyle.NormalFocus)
        End If
    End Sub
End Class
