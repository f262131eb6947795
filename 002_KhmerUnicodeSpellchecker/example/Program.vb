Imports Extensibility
Imports Microsoft.Office.Core

''' <summary>
''' Does what an Office host does with the add-in: connects it after start-up, shows the Standard
''' bar, clicks the add-in's button, and disconnects it as a user would.
''' </summary>
Module Program
    Sub Main()
        Dim hosts() As Object = {New Microsoft.Office.Interop.Word.Application(),
                                 New Microsoft.Office.Interop.Excel.Application(),
                                 New Microsoft.Office.Interop.PowerPoint.Application()}
        For Each host As Object In hosts
            Console.WriteLine(host.Name)
            Dim addIn As IDTExtensibility2 = CreateObject("KhmerUnicodeSpellchecker.Connect")
            addIn.OnConnection(host, ext_ConnectMode.ext_cm_AfterStartup, Nothing, Nothing)
            Console.WriteLine("  Standard bar: " & Captions(host))
            Try
                host.CommandBars.Item("Standard").Controls.Item("Spell Checker").Execute()
                Console.WriteLine("  Click: done")
            Catch ex As Exception
                Console.WriteLine("  Click: " & ex.Message)
            End Try
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, Nothing)
            Console.WriteLine("  Standard bar: " & Captions(host))
        Next
    End Sub

    Private Function Captions(ByVal host As Object) As String
        Dim bar As CommandBar = host.CommandBars.Item("Standard")
        Return "[" & String.Join(", ", bar.Controls.Cast(Of CommandBarButton)().Select(Function(b) b.Caption)) & "]"
    End Function
End Module
