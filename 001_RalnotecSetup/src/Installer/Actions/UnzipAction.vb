' Extracts a zip archive with the Ionic.Zip library into a target folder, overwriting existing
' files. It records each extracted file and every folder on each file's path, so both install
' rollback and uninstall can remove them. Execute advances the small progress bar on the main form
' one step per archive entry. Extraction errors are logged and set SetupHelper.HadError instead of
' propagating. Whatever was recorded up to that point is still turned into uninstaller delete
' actions in the Finally block, and ExecuteRollback deletes the recorded files and schedules the
' recorded folders for deletion on reboot.
Imports System.IO
Imports System.Xml
Imports Ionic.Zip
Imports Ralnotec.Setup.Uninstaller.Actions
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Entzippt eine Datei.
    ''' </summary>
    Public Class UnzipAction
        Inherits InstallerAction
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                m_ZipFileName = .GetAttribute("ZipFileName")
                ' GetPath is applied once here, while variables in the path are only replaced
                ' during Execute.
                m_ToPath = SetupHelper.GetPath(.GetAttribute("ToPath"))
            End With
        End Sub

        Private m_ZipFileName As String = ""
        Private ReadOnly Property ZipFileName As String
            Get
                Return m_ZipFileName
            End Get
        End Property

        Private m_ToPath As String = ""
        Private ReadOnly Property ToPath As String
            Get
                Return m_ToPath
            End Get
        End Property

        ''' <summary>
        ''' Full paths of files written by Execute; read both by ExecuteRollback and when building
        ''' the uninstaller actions.
        ''' </summary>
        Private m_CreatedFiles As New List(Of String)
        Private ReadOnly Property CreatedFiles As List(Of String)
            Get
                Return m_CreatedFiles
            End Get
        End Property

        ''' <summary>
        ''' Folders are kept in insertion order, parent before child, because each file path is
        ''' walked from its top folder downwards.
        ''' </summary>
        Private m_CreatedDirectories As New List(Of String)
        Private ReadOnly Property CreatedDirectories As List(Of String)
            Get
                Return m_CreatedDirectories
            End Get
        End Property

        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim LZipFile As Ionic.Zip.ZipFile = Nothing
            Try
                LZipFile = New Ionic.Zip.ZipFile(SetupHelper.ReplaceVariables(ZipFileName))
                Dim LToPath As String = SetupHelper.ReplaceVariables(ToPath)
                Dim LFileName As String = ""
                Dim LDirectoryName As String = ""
                Dim LDirectoryNames() As String = Nothing

                'Move the small progress bar to 0:
                With pForm.Step3_SmallProgressBar
                    .Value = 0
                    ' Maximum is the entry count with directory entries included, matching one bar
                    ' step for every entry of the loop.
                    .Maximum = LZipFile.Entries.Count
                End With

                'Alle Dateien entzippen und löschen:
                For Each LZipEntry As Ionic.Zip.ZipEntry In LZipFile.Entries
                    LZipEntry.Extract(LToPath, ExtractExistingFileAction.OverwriteSilently)
                    If LZipEntry.IsDirectory = False Then
                        ' Entry names use forward slashes, so "a/b/c.txt" becomes "a\b\c.txt"; the
                        ' full path is LToPath concatenated directly with that name.
                        LFileName = LZipEntry.FileName.Replace("/", "\")
                        CreatedFiles.Add(LToPath & LFileName)

                        'Alle im Verzeichnis existierende Ordner zurückverfolgen:
                        LDirectoryName = ""
                        LDirectoryNames = LFileName.Split("\"c)
                        ' The last split element is the file name, so only folder parts are
                        ' walked: for "a\b\c.txt" the loop records LToPath & "a" and LToPath &
                        ' "a\b", skipping any already recorded.
                        For i As Integer = 0 To LDirectoryNames.Length - 2
                            If LDirectoryName.Length > 0 Then LDirectoryName &= "\"
                            LDirectoryName &= LDirectoryNames(i)

                            'Ordner noch nicht bekannt? Als gelöschtes Verzeichnis hinzufügen:
                            If CreatedDirectories.Contains(LToPath & LDirectoryName) = False Then CreatedDirectories.Add(LToPath & LDirectoryName)
                        Next
                    End If

                    'Update the small progress bar:
                    pForm.Step3_SmallProgressBar.Value += 1
                    ' DoEvents lets the form repaint the progress bar between entries of a long
                    ' extraction.
                    Application.DoEvents()
                Next
            Catch ex As Exception
                'Fehler?
                SetupHelper.LogMessages.Add(ex.GetType.Name & " - " & ex.Message & vbNewLine & ex.StackTrace)
                ' The error is not rethrown and Execute still returns True, so the action list
                ' goes on while HadError carries the failure.
                SetupHelper.HadError = True
            Finally
                If LZipFile IsNot Nothing Then LZipFile.Dispose()
                'Deinstallationsaktionen erstellen:
                Dim LDeleteDirectoryAction As DeleteDirectoryAction = Nothing
                Dim LDeleteFileAction As Uninstaller.Actions.DeleteFileAction = Nothing

                'Es müssen zunächst alle vom Programm erstellten Verzeichnisse gelöscht werden:
                For Each LDirectory As String In CreatedDirectories
                    LDeleteDirectoryAction = New DeleteDirectoryAction
                    LDeleteDirectoryAction.DirectoryPath = LDirectory

                    'Deinstallationsaktion in Liste einfügen
                    SetupHelper.UninstallerProfile.AddAction(LDeleteDirectoryAction)
                Next

                'Dann müssen alle vom Programm erstellen Dateien wieder gelöscht werden:
                For Each LFile As String In CreatedFiles
                    LDeleteFileAction = New Uninstaller.Actions.DeleteFileAction
                    LDeleteFileAction.FilePath = LFile

                    'Deinstallationsaktion in Liste einfügen
                    SetupHelper.UninstallerProfile.AddAction(LDeleteFileAction)
                Next
            End Try

            'True zurückgeben:
            Return True
        End Function

        ''' <summary>
        ''' ExecuteRollback.
        ''' </summary>
        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)
            Dim LFileName As String = ""
            Dim LCurrentFolder As String = ""

            'Datei du nur gerade erstellt hast und schmeiß sie weg.
            For Each LEntry As String In CreatedFiles
                LFileName = LEntry.Replace("/", "\")
                File.Delete(LFileName)
            Next

            'Entzippte Ordner löschen:
            For i As Integer = CreatedDirectories.Count - 1 To 0 Step -1
                LCurrentFolder = CreatedDirectories(i)
                ' Folder removal is handed to SetupHelper.DeleteDirectoryOnReboot with its second
                ' argument set to True.
                SetupHelper.DeleteDirectoryOnReboot(LCurrentFolder, True)
            Next
        End Sub

        ''' <summary>
        ''' GetCaption.
        ''' </summary>
        Friend Overrides Function GetCaption() As String
            Return "Installing '" & SetupHelper.ReplaceVariables(ZipFileName) & "'"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            Return "UNZIPPING: ZipFileName=" & ZipFileName & ", ToPath=" & ToPath
        End Function
    End Class
End Namespace
