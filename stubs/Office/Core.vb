' Stand-ins for the parts of Office that host an add-in: the interface that Office calls an add-in
' through, and the command bars that its toolbar buttons live on. Only what the add-in calls.

Namespace Extensibility
    Public Enum ext_ConnectMode
        ext_cm_AfterStartup = 0
        ext_cm_Startup = 1
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown = 0
        ext_dm_UserClosed = 1
    End Enum

    ''' <summary>
    ''' What Office calls on an add-in as it loads, runs and unloads it.
    ''' </summary>
    Public Interface IDTExtensibility2
        Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As Array)
        Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As Array)
        Sub OnAddInsUpdate(ByRef custom As Array)
        Sub OnStartupComplete(ByRef custom As Array)
        Sub OnBeginShutdown(ByRef custom As Array)
    End Interface
End Namespace

Namespace Microsoft.Office.Core
    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Enum MsoButtonStyle
        msoButtonCaption = 2
    End Enum

    ''' <summary>
    ''' A host application's toolbars; it has a "Standard" bar.
    ''' </summary>
    Public Class CommandBars
        Private ReadOnly standard As New CommandBar

        ''' <summary>
        ''' The bar of that name; only "Standard" is here.
        ''' </summary>
        Public Function Item(ByVal Index As Object) As CommandBar
            If CStr(Index) <> "Standard" Then Throw New ArgumentException("No command bar " & CStr(Index))
            Return standard
        End Function
    End Class

    Public Class CommandBar
        Public ReadOnly Controls As New CommandBarControls
    End Class

    ''' <summary>
    ''' A toolbar's buttons, in order.
    ''' </summary>
    Public Class CommandBarControls
        Implements IEnumerable

        Friend ReadOnly Buttons As New List(Of CommandBarButton)

        ''' <summary>
        ''' The button with that caption; raises an error when there is none, as Office does.
        ''' </summary>
        Public Function Item(ByVal Index As Object) As CommandBarButton
            Dim found As CommandBarButton = Buttons.FirstOrDefault(Function(b) b.Caption = CStr(Index))
            If found Is Nothing Then Throw New ArgumentException("No control " & CStr(Index))
            Return found
        End Function

        Public Function Add(Optional ByVal Type As Object = MsoControlType.msoControlButton) As CommandBarButton
            Dim button As New CommandBarButton(Me)
            Buttons.Add(button)
            Return button
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Buttons.ToList().GetEnumerator()
        End Function
    End Class

    Public Class CommandBarButton
        Private ReadOnly parent As CommandBarControls
        Public Property Caption As String
        Public Property Style As MsoButtonStyle
        Public Property Tag As String
        Public Property FaceId As Integer
        Public Property OnAction As String
        Public Property Visible As Boolean

        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Friend Sub New(ByVal parent As CommandBarControls)
            Me.parent = parent
        End Sub

        Public Sub Delete()
            parent.Buttons.Remove(Me)
        End Sub

        ''' <summary>
        ''' Clicks the button.
        ''' </summary>
        Public Sub Execute()
            Dim cancelDefault As Boolean = False
            RaiseEvent Click(Me, cancelDefault)
        End Sub
    End Class
End Namespace
