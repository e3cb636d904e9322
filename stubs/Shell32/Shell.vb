' Stand-in for the Windows shell's COM library (Interop.Shell32.dll), which Mono cannot load: only
' the members the setup calls. A link object saves the shortcut as a small text file at its path.

Public Class Shell

    Public Function [NameSpace](ByVal vDir As Object) As Folder
        Return New Folder(CStr(vDir))
    End Function

End Class

Public Class Folder

    Private ReadOnly m_Path As String

    Friend Sub New(ByVal pPath As String)
        m_Path = pPath
    End Sub

    Public Function Items() As FolderItems
        Return New FolderItems(m_Path)
    End Function

End Class

Public Class FolderItems

    Private ReadOnly m_Path As String

    Friend Sub New(ByVal pPath As String)
        m_Path = pPath
    End Sub

    ''' <summary>
    ''' Like the shell, gives Nothing for a name that is not in the folder.
    ''' </summary>
    Public Function Item(ByVal index As Object) As FolderItem
        Dim iPath As String = m_Path & "\" & CStr(index)

        If Not IO.File.Exists(iPath) Then Return Nothing

        Return New FolderItem(iPath)
    End Function

End Class

Public Class FolderItem

    Private ReadOnly m_Path As String

    Friend Sub New(ByVal pPath As String)
        m_Path = pPath
    End Sub

    Public ReadOnly Property GetLink As Object
        Get
            Return New ShellLinkObject(m_Path)
        End Get
    End Property

End Class

Public Class ShellLinkObject

    Private ReadOnly m_LinkPath As String

    Friend Sub New(ByVal pLinkPath As String)
        m_LinkPath = pLinkPath
    End Sub

    Public Property Arguments As String = ""
    Public Property Description As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Path As String = ""

    Public Sub Save()
        IO.File.WriteAllLines(m_LinkPath, {"Target=" & Path, "Arguments=" & Arguments, "Description=" & Description, "WorkingDirectory=" & WorkingDirectory})
    End Sub

End Class
