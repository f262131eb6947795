' Connects the add-in's Connect to a Word made in each test, as Office does after start-up, and
' reads the captions of the buttons on its "Standard" command bar. The tests check that one
' caption-style "Spell Checker" button appears, that a second connection leaves one button rather
' than two, and that the button is removed on disconnection except when the host shuts down.
Imports Extensibility
Imports KhmerUnicodeSpellchecker
Imports Microsoft.Office.Core

''' <summary>
''' Part 002, the add-in, connected to a stand-in Word as Office connects it after start-up.
''' </summary>
Public Class AddinTests
    ''' <summary>
    ''' Made with the public constructor, so it opens no document and needs no WORD_DOCUMENT; xUnit
    ''' builds a new test-class instance per test, so each test has its own command bars.
    ''' </summary>
    Private ReadOnly word As New Microsoft.Office.Interop.Word.Application()

    Private Function Captions() As String()
        Return word.CommandBars.Item("Standard").Controls.Cast(Of CommandBarButton)().Select(Function(b) b.Caption).ToArray()
    End Function

    Private Function Connected() As Connect
        Dim addIn As New Connect()
        addIn.OnConnection(word, ext_ConnectMode.ext_cm_AfterStartup, Nothing, Nothing)
        Return addIn
    End Function

    <Fact> Public Sub ConnectingAddsOneButtonAndAgainReusesIt()
        Connected()
        Assert.Equal({"Spell Checker"}, Captions())
        Assert.Equal(MsoButtonStyle.msoButtonCaption, word.CommandBars.Item("Standard").Controls.Item("Spell Checker").Style)
        Connected()
        Assert.Equal({"Spell Checker"}, Captions())
    End Sub

    <Fact> Public Sub DisconnectingRemovesTheButtonButHostShutdownLeavesIt()
        Connected().OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
        Assert.Equal({"Spell Checker"}, Captions())
        ' The button kept by the host-shutdown disconnection is still on the bar when this second
        ' add-in connects, and this disconnection leaves no button at all.
        Connected().OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, Nothing)
        Assert.Empty(Captions())
    End Sub
End Class
