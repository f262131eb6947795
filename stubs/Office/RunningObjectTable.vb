' Stand-in for the running-object table that GetObject reads on Windows: Mono has none, so
' Microsoft.VisualBasic's GetObject(, "Word.Application") fails there. Being in the global
' namespace, this module's GetObject is found before Microsoft.VisualBasic's.
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Module RunningObjectTable
    ''' <summary>
    ''' The running stand-in application whose ProgId is Class; an application runs while the
    ''' environment variable that names its file is set. Raises the error that GetObject raises
    ''' when none is running.
    ''' </summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        For Each type As Type In GetType(RunningObjectTable).Assembly.GetTypes()
            Dim progId = CType(Attribute.GetCustomAttribute(type, GetType(ProgIdAttribute)), ProgIdAttribute)
            If progId IsNot Nothing AndAlso String.Equals(progId.Value, [Class], StringComparison.OrdinalIgnoreCase) Then
                Dim application As Object = type.GetMethod("Running", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)
                If application IsNot Nothing Then Return application
            End If
        Next
        Throw New Exception("Cannot create ActiveX component.")
    End Function
End Module
