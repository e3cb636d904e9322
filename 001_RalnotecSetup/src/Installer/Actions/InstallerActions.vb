' Installer steps that are each built from one XML element's attributes and run by a caller
' through a shared interface. Execute returns True to go on or False to report failure,
' ExecuteRollback undoes the step, and GetCaption and GetLogTitle supply the status text and the
' log line. Paths are resolved through Helpers.SetupHelper.ReplaceVariables when the step runs,
' not when it is parsed. The copy and create-directory steps add matching delete steps to
' SetupHelper.UninstallerProfile. They also set an instance flag that their rollback checks, so
' rollback only acts on the same instance after Execute succeeded.
Imports System.Windows.Forms
Imports System.Xml

Namespace Installer.Actions

	''' <summary>
	''' Execute does no work and always returns True, and rollback is empty, so this class itself
	''' supplies only a caption and a log title.
	''' </summary>
	Public Class AbortAction
		Inherits InstallerAction

		Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
			Return True
		End Function

		Public Overrides Sub ExecuteRollback(pForm As Ui.Forms.MainForm)

		End Sub

		Friend Overrides Function GetCaption() As String
			Return "Aborting installation."
		End Function

		Friend Overrides Function GetLogTitle() As String
			Return "ABORT"
		End Function

	End Class

	''' <summary>
	''' Stores the Variable and Value attributes for other code to read through the Friend
	''' properties. Execute does nothing with them. XmlElement.GetAttribute returns an empty string
	''' for a missing attribute, so both fields are then "".
	''' </summary>
	Public Class BeginConditionAction
		Inherits InstallerAction

		Private m_VariableName As String = ""
		Private m_Value As String = ""

		Friend ReadOnly Property VariableName As String
			Get
				Return m_VariableName
			End Get
		End Property

		Friend ReadOnly Property Value As String
			Get
				Return m_Value
			End Get
		End Property

		Public Sub New(pXmlElement As XmlElement)

			With pXmlElement

				m_VariableName = .GetAttribute("Variable")
				m_Value = .GetAttribute("Value")

			End With

		End Sub

		Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean
			Return True
		End Function

		Public Overrides Sub ExecuteRollback(pForm As Ui.Forms.MainForm)

		End Sub

		Friend Overrides Function GetCaption() As String
			Return "Beginning conditional execution"
		End Function

		Friend Overrides Function GetLogTitle() As String
			Return "BEGINCONDITION: " & _
				"VariableName=" & VariableName & ", " & _
				"Value=" & Value
		End Function

	End Class

	Public Class CheckDiskSpaceAction
		Inherits InstallerAction

		Public Property RequiredDiskSpace As Long = 0

		Public Property DriveLetter As String = ""

		Public Sub New(pXmlElement As XmlElement)

			With pXmlElement

				' The size is in bytes, as the MB conversion below shows. A missing attribute
				' yields "", and CLng then throws, so the element must carry this attribute.
				RequiredDiskSpace = CLng(.GetAttribute("RequiredDiskSpace"))

				DriveLetter = .GetAttribute("DriveLetter")

			End With

		End Sub

		Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean

			Dim iDriveLetter As String

			iDriveLetter = Helpers.SetupHelper.ReplaceVariables(DriveLetter)

			' DriveLetter is resolved first so that a placeholder can name the target drive; a
			' value that is not a valid drive makes DriveInfo throw.
			With New IO.DriveInfo(iDriveLetter)

				If .AvailableFreeSpace < RequiredDiskSpace Then

					' CInt rounds to nearest-even, so 1572864 bytes (1.5 MB) shows as 2 MB. Both
					' figures are rounded this way, so the message can show equal numbers when
					' space is short by less than a megabyte.
					MessageBox.Show(
						"There's not enough free space on drive '" & (iDriveLetter) & "'!" & vbNewLine & vbNewLine &
						"Required: " & CStr(CInt(RequiredDiskSpace / 1024 / 1024)) & " MB" & vbNewLine &
						"Available: " & CStr(CInt(.AvailableFreeSpace / 1024 / 1024)) & " MB",
						"Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)

					' False is the only failure result any of these steps returns.
					Return False

				End If

			End With

			Return True

		End Function

		Public Overrides Sub ExecuteRollback(pForm As Ui.Forms.MainForm)

		End Sub

		Friend Overrides Function GetCaption() As String
			Return "Checking Disk Space"
		End Function

		Friend Overrides Function GetLogTitle() As String
			Return "CHECKDISKSPACE: " & _
				"DriveLetter=" & DriveLetter & ", " & _
				"RequiredDiskSpace=" & RequiredDiskSpace.ToString
		End Function

	End Class

	Public Class ConfirmText
		Inherits InstallerAction

		Private m_FilePath As String = ""
		Private m_Text As String = ""

		Private ReadOnly Property FilePath As String
			Get
				Return m_FilePath
			End Get
		End Property

		Private ReadOnly Property Text As String
			Get
				Return m_Text
			End Get
		End Property

		Public Sub New(pXmlElement As XmlElement)

			With pXmlElement

				m_FilePath = .GetAttribute("FilePath")

				m_Text = .GetAttribute("Text")

			End With

		End Sub

		Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean

			' The inline Text attribute is the default, and a non-empty FilePath replaces it with
			' that file's whole content.
			Dim iText As String = Text

			With New Ui.Forms.ConfirmTextForm

				If FilePath.Length > 0 Then

					iText = System.IO.File.ReadAllText(Helpers.SetupHelper.ReplaceVariables(FilePath))

				End If

				.ConfirmationTextField.Text = iText

				.ShowDialog()
				' A form shown with ShowDialog is not disposed when it closes, so it is disposed
				' here. The dialog's result is ignored, and Execute returns True however the form
				' was closed.
				.Dispose()

			End With

			Return True

		End Function

		Public Overrides Sub ExecuteRollback(pForm As Ui.Forms.MainForm)

		End Sub

		Friend Overrides Function GetCaption() As String
			Return "Waiting for Confirmation"
		End Function

		Friend Overrides Function GetLogTitle() As String
			Return "CONFIRMTEXT"
		End Function

	End Class

	Public Class CopyFileAction
		Inherits InstallerAction

		Private m_FromFileName As String = ""
		Private m_ToFileName As String = ""
		Private m_SuppressUninstall As Boolean = False

		Private ReadOnly Property FromFileName As String
			Get
				Return m_FromFileName
			End Get
		End Property

		Private ReadOnly Property ToFileName As String
			Get
				Return m_ToFileName
			End Get
		End Property

		Private Property WasCopied As Boolean = False

		Public Sub New(pXmlElement As XmlElement)

			With pXmlElement

				m_FromFileName = .GetAttribute("FromFileName")

				m_ToFileName = .GetAttribute("ToFileName")

				If .HasAttribute("SuppressUninstall") Then

					' Convert.ToBoolean accepts "True" or "False" in any letter case and throws
					' FormatException for other text.
					m_SuppressUninstall = Convert.ToBoolean(.GetAttribute("SuppressUninstall"))

				End If

			End With

		End Sub

		Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean

			Dim iFromFileName As String
			Dim iToFileName As String
			Dim iDeleteFileAction As Uninstaller.Actions.DeleteFileAction = Nothing

			iFromFileName = Helpers.SetupHelper.ReplaceVariables(FromFileName)

			iToFileName = Helpers.SetupHelper.ReplaceVariables(ToFileName)

			' Overwrite is on, so an existing target is replaced. Rollback later deletes the file
			' rather than restoring the replaced one.
			IO.File.Copy(iFromFileName, iToFileName, True)

			' The flag is set only after Copy returns, so a failed copy leaves any existing target
			' untouched on rollback.
			WasCopied = True

			' Unless SuppressUninstall is set, the copy records a delete step so that uninstall
			' removes the installed file.
			iDeleteFileAction = New Uninstaller.Actions.DeleteFileAction

			iDeleteFileAction.FilePath = iToFileName

			If Not m_SuppressUninstall Then Helpers.SetupHelper.UninstallerProfile.AddAction(iDeleteFileAction)

			Return True

		End Function

		Public Overrides Sub ExecuteRollback(pForm As Ui.Forms.MainForm)

			Dim iToFileName As String

			iToFileName = Helpers.SetupHelper.ReplaceVariables(ToFileName)

			If WasCopied AndAlso IO.File.Exists(iToFileName) Then

				IO.File.Delete(iToFileName)

			End If

		End Sub

		Friend Overrides Function GetCaption() As String
			Return "Copying '" & (Helpers.SetupHelper.ReplaceVariables(FromFileName)) & "' to '" & (Helpers.SetupHelper.ReplaceVariables(ToFileName)) & "'"
		End Function

		Friend Overrides Function GetLogTitle() As String
			' Unlike the caption, the log title keeps both paths unresolved, with their
			' placeholders.
			Return "COPYFILE: " & _
				"From=" & FromFileName & ", " & _
				"To=" & ToFileName
		End Function

	End Class

	Public Class CreateDirectoryAction
		Inherits InstallerAction

		Private m_DirectoryPath As String = ""

		Private ReadOnly Property DirectoryPath As String
			Get
				Return m_DirectoryPath
			End Get
		End Property

		Private Property WasCreated As Boolean = False

		Public Sub New(pXmlElement As XmlElement)

			With pXmlElement

				m_DirectoryPath = .GetAttribute("DirectoryPath")

			End With

		End Sub

		Public Overrides Function Execute(pForm As Ui.Forms.MainForm) As Boolean

			Dim iDirectoryPath As String
			Dim iDeleteDirectoryAction As Uninstaller.Actions.DeleteDirectoryAction = Nothing

			iDirectoryPath = Helpers.SetupHelper.ReplaceVariables(DirectoryPath)

			' An existing directory is neither created nor recorded for uninstall, and WasCreated
			' stays False. Uninstall and rollback therefore only touch directories this step made.
			If Not IO.Directory.Exists(iDirectoryPath) Then

				IO.Directory.CreateDirectory(iDirectoryPath)

				WasCreated = True

				iDeleteDirectoryAction = New Uninstaller.Actions.DeleteDirectoryAction

				iDeleteDirectoryAction.DirectoryPath = iDirectoryPath

				Helpers.SetupHelper.UninstallerProfile.AddAction(iDeleteDirectoryAction)

			End If

			Return True

		End Function

		Public Overrides Sub ExecuteRollback(pForm As Ui.Forms.MainForm)

			Dim iDirectoryPath As String

			iDirectoryPath = Helpers.SetupHelper.ReplaceVariables(DirectoryPath)

			' Only a directory that Execute created is removed.
			' The delete is not recursive, so a directory that still has content falls back to
			' removal at reboot and sets the reboot flag.
			If WasCreated Then Helpers.SetupHelper.DeleteDirectoryOnReboot(iDirectoryPath)

		End Sub

		Friend Overrides Function GetCaption() As String
			Return "Create Directory '" & (Helpers.SetupHelper.ReplaceVariables(DirectoryPath)) & "'"
		End Function

		Friend Overrides Function GetLogTitle() As String
			Return "CREATEDIRECTORY: " & _
				"DirectoryPath=" & DirectoryPath
		End Function

	End Class

End Namespace
