' Finds a directory under a root that contains every file in a semicolon-separated list, and
' stores its path in the setup variable named "Custom_" plus TargetVariableName. The first name is
' used as a recursive search pattern to collect candidate directories. Each candidate is then
' checked for all the names, and the first survivor wins. Execute returns True whether or not a
' directory is found; an empty variable means none was found.
Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions

    Public Class FindDirectoryAction
        Inherits InstallerAction

#Region "Properties"

        Private m_TargetVariableName As String = String.Empty
        Private m_RootDirectoryPath As String = String.Empty
        Private m_FileNames() As String = Nothing

#Region "Scope"

        Private ReadOnly Property TargetVariableName() As String
            Get
                Return (Me.m_TargetVariableName)
            End Get
        End Property

        Private ReadOnly Property RootDirectoryPath() As String
            Get
                Return (Me.m_RootDirectoryPath)
            End Get
        End Property

        Private ReadOnly Property FileNames() As String()
            Get
                Return (Me.m_FileNames)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Me.m_TargetVariableName = .GetAttribute("TargetVariableName")
                Me.m_RootDirectoryPath = .GetAttribute("RootDirectoryPath")

                ' An absent FileNames attribute becomes a one-element array holding an empty
                ' string.
                Me.m_FileNames = .GetAttribute("FileNames").Split(";"c)
            End With
        End Sub

#End Region

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim variableName As String = "Custom_" & Me.TargetVariableName
            Dim resolvedRootPath As String = SetupHelper.ReplaceVariables(Me.RootDirectoryPath)

            Dim foundFiles() As String = Nothing

            Dim currentDirectory As String = String.Empty

            Dim directoryPaths As New List(Of String)
            Dim notPasses As New List(Of String)

            ' Only FileNames(0) drives the search, and it is treated as a search pattern, so
            ' wildcards work there. The root must exist, or GetFiles throws.
            foundFiles = Directory.GetFiles(resolvedRootPath, Me.FileNames(0), SearchOption.AllDirectories)

            For Each foundFile As String In foundFiles
                directoryPaths.Add(Path.GetDirectoryName(foundFile))
            Next

            ' Later names are tested with File.Exists, so they are matched literally. Example:
            ' FileNames "a.exe;b.dll" with a.exe found in p and q, where only q holds b.dll,
            ' leaves q as the only candidate.
            For Each candidatePath As String In directoryPaths
                currentDirectory = candidatePath

                If Not currentDirectory.EndsWith("\") Then currentDirectory &= "\"

                For Each fileName As String In Me.FileNames
                    If Not File.Exists(currentDirectory & fileName) Then
                        ' If several matched files share a directory, it appears several times in
                        ' the list. Each failing occurrence adds one entry here and Remove drops
                        ' one per call, so all copies are removed.
                        notPasses.Add(candidatePath)

                        Exit For
                    End If
                Next
            Next

            For Each notPassPath As String In notPasses
                directoryPaths.Remove(notPassPath)
            Next

            If (directoryPaths.Count = 0) Then
                ' Searched directory wasn't found!

                SetupHelper.Variable(variableName) = String.Empty

                Return True
            Else
                ' With several survivors, the first in GetFiles order is used.
                currentDirectory = directoryPaths(0)

                ' GetDirectoryName leaves a trailing backslash only for a drive root, so "C:\" is
                ' stored as "C:".
                If currentDirectory.EndsWith("\") Then currentDirectory = currentDirectory.Substring(0, currentDirectory.Length - 1)

                SetupHelper.Variable(variableName) = currentDirectory

                Return True
            End If
        End Function

        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)

        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Searching installation files..."
        End Function

        Friend Overrides Function GetLogTitle() As String
            Return "FINDDIRECTORY: TargetVariableName=" & Me.TargetVariableName & " RootDirectory=" & Me.RootDirectoryPath
        End Function

#End Region

#End Region

    End Class

End Namespace
