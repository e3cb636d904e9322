' Stand-in for the Windows Script Host's COM library (Interop.IWshRuntimeLibrary.dll), which Mono
' cannot load: only the members the setup calls. Save writes the shortcut as a small text file at
' its path.

Public Class WshShell

    Public Function CreateShortcut(ByVal PathLink As String) As Object
        Return New WshShortcut(PathLink)
    End Function

End Class

Public Class WshShortcut

    Private ReadOnly m_FullName As String

    Friend Sub New(ByVal pFullName As String)
        m_FullName = pFullName
    End Sub

    Public Property TargetPath As String = ""
    Public Property Description As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property IconLocation As String = ""

    Public Sub Save()
        IO.File.WriteAllLines(m_FullName, {"Target=" & TargetPath, "Description=" & Description, "WorkingDirectory=" & WorkingDirectory, "Icon=" & IconLocation})
    End Sub

End Class
