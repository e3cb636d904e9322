' Renames one file during installation, guarded by settings from its XML element. Paths are
' resolved through SetupHelper.ReplaceVariables each time they are used. The move is skipped when
' the source is absent, when a named condition file is missing, or when the target already exists.
' A successful move sets HasRenamed and queues an uninstaller rename with the two paths swapped,
' so uninstalling moves the file back. ExecuteRollback uses the same flag to undo the move if
' installation is rolled back.
Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Renames a file.
    ''' </summary>
    Public Class RenameFileAction
        Inherits InstallerAction
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                m_FromFileName = .GetAttribute("FromFileName")
                m_ToFileName = .GetAttribute("ToFileName")
                ' CBool has no HasAttribute guard here, so this attribute must be present as
                ' boolean text.
                m_ThrowExceptionWhenFileNotFound = CBool(.GetAttribute("ThrowExceptionWhenFileNotFound"))
                ' An empty RenameIfFileExists turns off the condition check in Execute.
                m_RenameIfFileExists = .GetAttribute("RenameIfFileExists")
            End With
        End Sub

        Private m_FromFileName As String = ""
        Private ReadOnly Property FromFileName As String
            Get
                Return m_FromFileName
            End Get
        End Property

        Private m_ToFileName As String = ""
        Private ReadOnly Property ToFileName As String
            Get
                Return m_ToFileName
            End Get
        End Property

        Private m_ThrowExceptionWhenFileNotFound As Boolean = False
        Private ReadOnly Property ThrowExceptionWhenFileNotFound As Boolean
            Get
                Return m_ThrowExceptionWhenFileNotFound
            End Get
        End Property

        Private m_RenameIfFileExists As String = ""
        Private ReadOnly Property RenameIfFileExists As String
            Get
                Return m_RenameIfFileExists
            End Get
        End Property

        ''' <summary>
        ''' Set only after File.Move succeeds, so rollback moves a file back only when this action
        ''' renamed it.
        ''' </summary>
        Private Property HasRenamed As Boolean = False

        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            Dim LUninstallerRenameAction As Ralnotec.Setup.Uninstaller.Actions.RenameFileAction = Nothing

            'Variablen ersetzen:
            Dim LFromFileName As String = SetupHelper.ReplaceVariables(FromFileName)
            Dim LToFileName As String = SetupHelper.ReplaceVariables(ToFileName)

            'Wenn die Quelldatei nicht existiert, dann Exception werfen oder OK zurückgeben:
            If Not File.Exists(LFromFileName) Then
                ' Without the flag a missing source counts as success, and nothing is queued for
                ' uninstall.
                If ThrowExceptionWhenFileNotFound Then Throw New Exception("Die Datei '" & LFromFileName & "' wurde nicht gefunden!")
                Return True
            End If

            'Wenn die Datei existiert oder die zu löschende Datei nicht existiert, dann OK zurückgeben:
            If RenameIfFileExists.Length > 0 AndAlso Not File.Exists(SetupHelper.ReplaceVariables(RenameIfFileExists)) Then
                ' The rename runs only if the condition file exists: with RenameIfFileExists set
                ' to "x.cfg" and no such file, Execute returns True without touching anything.
                Return True
            End If

            ' An existing target is left alone and counts as success, so File.Move is never asked
            ' to overwrite it.
            If File.Exists(LToFileName) Then Return True

            'Datei umbenennen:
            File.Move(LFromFileName, LToFileName)
            HasRenamed = True

            'Deinstallationsaktion einfügen:
            LUninstallerRenameAction = New Ralnotec.Setup.Uninstaller.Actions.RenameFileAction
            ' Swapping From and To makes the uninstaller move the renamed file back to its source
            ' path.
            LUninstallerRenameAction.FromFileName = LToFileName
            LUninstallerRenameAction.ToFileName = LFromFileName
            SetupHelper.UninstallerProfile.AddAction(LUninstallerRenameAction)

            'True zurückgeben:
            Return True
        End Function

        ''' <summary>
        ''' ExecuteRollback.
        ''' </summary>
        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)
            'Variablen ersetzen:
            Dim LFromFileName As String = SetupHelper.ReplaceVariables(FromFileName)
            Dim LToFileName As String = SetupHelper.ReplaceVariables(ToFileName)

            'Falls die Datei umbenannt wurde, dann Zurückbenennung durchführen:
            If HasRenamed AndAlso File.Exists(LToFileName) Then
                File.Move(LToFileName, LFromFileName)
            End If
        End Sub

        ''' <summary>
        ''' GetCaption.
        ''' </summary>
        Friend Overrides Function GetCaption() As String
            Return "Renaming '" & SetupHelper.ReplaceVariables(FromFileName) & "' to '" & SetupHelper.ReplaceVariables(ToFileName) & "'"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            Return "RENAMEFILE: From=" & FromFileName & ", To=" & ToFileName
        End Function
    End Class
End Namespace
