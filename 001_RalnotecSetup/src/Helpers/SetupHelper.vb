' Holds the shared state and utilities of the setup program. It keeps a name-to-value variable
' table used to expand %name% placeholders, the scenery configuration and uninstaller profile, a
' log list and the last download exception. LoadConfiguration fills InstallerKey and UpdatePath
' from a file. If a file or directory cannot be deleted right away, the deletion helpers schedule
' it for the next reboot through MoveFileEx and record that a reboot is needed. Other helpers
' create shortcuts through the Shell or WSH COM objects, download files, reboot through WMI, shift
' characters by one code unit and order scenery areas by layer.
Option Explicit On

Imports IWshRuntimeLibrary
Imports Ralnotec.Setup.Configurations
Imports Ralnotec.Setup.Uninstaller

Namespace Helpers

	Public Class SetupHelper

		''' <summary>
		''' Accessed only through the Variable property, which returns an empty string for a missing
		''' key and adds or overwrites on assignment; keys use the default case-sensitive comparer.
		''' </summary>
		Private Shared m_Variables As New Dictionary(Of String, String)

		Private Shared m_SceneryConfiguration As New SceneryConfiguration

		Friend Shared HadError As Boolean = False

		Private Shared m_LogMessages As New List(Of String)

		Private Shared m_UninstallerProfile As New UninstallerProfile

		''' <summary>
		''' Inside this class, only DeleteFileOnReboot and DeleteDirectoryOnReboot set this, because
		''' the property setter is private.
		''' </summary>
		Private Shared m_UninstallNeedsReboot As Boolean = False

		''' <summary>
		''' With DelayUntilReboot and no new name, MoveFileEx registers the path for deletion at the
		''' next system start instead of moving it.
		''' </summary>
		<System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Unicode, SetLastError:=True)> _
		Private Shared Function MoveFileEx(ByVal lpExistingFileName As String, ByVal lpNewFileName As String,
										   ByVal dwFlags As MoveFileFlags) As Boolean
		End Function

		Public Shared Property InstallerKey As String = ""

		Public Shared Property UpdatePath As String = ""

		Private Shared ReadOnly Property Variables As Dictionary(Of String, String)
			Get
				Return m_Variables
			End Get
		End Property

		Friend Shared Property Variable(pName As String) As String
			Get
				If Not Variables.ContainsKey(pName) Then Return ""

				Return Variables(pName)
			End Get
			Set(ByVal value As String)

				If Variables.ContainsKey(pName) Then

					Variables(pName) = value

				Else

					Variables.Add(pName, value)

				End If

			End Set
		End Property

		Friend Shared Property SuppressUninstall As Boolean = False

		Public Shared ReadOnly Property SceneryConfiguration As SceneryConfiguration
			Get
				Return m_SceneryConfiguration
			End Get
		End Property

		Public Shared ReadOnly Property UninstallerProfile As UninstallerProfile
			Get
				Return m_UninstallerProfile
			End Get
		End Property

		Public Shared Property UninstallPath As String = ""

		Public Shared Property UninstallNeedsReboot As Boolean
			Get
				Return m_UninstallNeedsReboot
			End Get
			Private Set(ByVal value As Boolean)
				m_UninstallNeedsReboot = value
			End Set
		End Property

		Public Shared Property LastException As Exception = Nothing

		Public Shared ReadOnly Property LogMessages() As List(Of String)
			Get
				Return m_LogMessages
			End Get
		End Property

		''' <summary>
		''' A missing file leaves both properties unchanged. A file with fewer than two lines throws
		''' an index exception once one of the first two reads runs past the end.
		''' </summary>
		Public Shared Sub LoadConfiguration(pFileName As String)

			If Not IO.File.Exists(pFileName) Then

				Exit Sub

			End If

			Dim iLines As String() = IO.File.ReadAllLines(pFileName)

			InstallerKey = iLines(0)

			UpdatePath = iLines(1)

		End Sub

		''' <summary>
		''' Any exception from the immediate delete, such as a locked file or denied access, leads
		''' to scheduling by MoveFileEx, whose return value is ignored. Passing False schedules the
		''' delete without flagging UninstallNeedsReboot.
		''' </summary>
		Friend Shared Sub DeleteFileOnReboot(pPath As String, Optional pMarkUninstallReboot As Boolean = True)

			Try

				IO.File.Delete(pPath)

			Catch ex As Exception

				MoveFileEx(pPath, Nothing, MoveFileFlags.DelayUntilReboot)

				If pMarkUninstallReboot Then

					UninstallNeedsReboot = True

				End If

			End Try

		End Sub

		''' <summary>
		''' Directory.Delete without the recursive flag throws on a non-empty directory, so such a
		''' directory is also sent to the reboot-time path.
		''' </summary>
		Friend Shared Sub DeleteDirectoryOnReboot(pPath As String, Optional pMarkUninstallReboot As Boolean = True)

			Try

				IO.Directory.Delete(pPath)

			Catch ex As Exception

				MoveFileEx(pPath, Nothing, MoveFileFlags.DelayUntilReboot)

				If pMarkUninstallReboot Then

					UninstallNeedsReboot = True

				End If

			End Try

		End Sub

		Friend Shared Function GetFileName(pPath As String, Optional pIncludeExtension As Boolean = True) As String

			If pIncludeExtension Then

				Return IO.Path.GetFileName(pPath)

			Else

				Return IO.Path.GetFileNameWithoutExtension(pPath)

			End If

		End Function

		''' <summary>
		''' Ensures one trailing backslash, so "C:\Temp" becomes "C:\Temp\" and "C:\Temp\" is
		''' returned as is.
		''' </summary>
		Friend Shared Function GetPath(pPath As String) As String

			If pPath.EndsWith("\") Then

				Return pPath

			Else

				Return pPath & ("\")

			End If

		End Function

		Friend Shared Function GetStartupPath() As String

			Return GetPath(Application.StartupPath)

		End Function

		''' <summary>
		''' A key that contains "Custom_" has every occurrence of it removed before matching, so key
		''' "Custom_Dir" with value "D:\X" replaces "%Dir%" with "D:\X". Keys are applied one after
		''' another, so a value inserted by one key can still be expanded by a key visited later.
		''' </summary>
		Friend Shared Function ReplaceVariables(pString As String) As String

			Dim iResult As String = pString
			Dim iVariableKey As String = String.Empty

			For Each iVariable In Variables

				iVariableKey = iVariable.Key

				If iVariableKey.Contains("Custom_") Then

					iVariableKey = iVariableKey.Replace("Custom_", String.Empty)

				End If

				iResult = iResult.Replace("%" & (iVariableKey) & "%", iVariable.Value)

			Next

			Return iResult

		End Function

		''' <summary>
		''' Splits at the last backslash, so "HKEY_CURRENT_USER\Software\X\Path" reads value "Path"
		''' under key "HKEY_CURRENT_USER\Software\X". A path without a backslash makes Substring
		''' throw. The result is False when GetValue yields Nothing.
		''' </summary>
		Public Shared Function ReadRegistryKey(pKey As String, ByRef pValue As String) As Boolean

			Dim iKey = pKey.Substring(0, pKey.LastIndexOf("\"))

			Dim iValue = pKey.Substring(pKey.LastIndexOf("\") + 1)

			pValue = CStr(My.Computer.Registry.GetValue(iKey, iValue, Nothing))

			If pValue Is Nothing Then

				Return False

			Else

				Return True

			End If

		End Function

		''' <summary>
		''' An empty file is written at pFile first so the folder has an item there to obtain a link
		''' object from, which is then filled and saved. pFile must contain a backslash.
		''' </summary>
		Public Shared Sub CreateShortcut(pFile As String, pTargetFile As String, Optional pArguments As String = "", Optional pDescription As String = "", Optional pWorkingDirectory As String = "")

			Dim iShell As New Shell32.Shell
			Dim iFolder As Shell32.Folder
			Dim iShellLink As Shell32.ShellLinkObject

			Dim iPath As String

			Dim iFileName As String

			iPath = pFile.Substring(0, pFile.LastIndexOf("\"))

			iFileName = pFile.Substring(pFile.LastIndexOf("\") + 1)

			If IO.File.Exists(pFile) Then

				IO.File.Delete(pFile)

			End If

			IO.File.WriteAllText(pFile, "")

			iFolder = iShell.NameSpace(iPath)

			iShellLink = CType(iFolder.Items.Item(iFileName).GetLink, Shell32.ShellLinkObject)

			With iShellLink

				.Arguments = pArguments

				.Description = pDescription

				.WorkingDirectory = pWorkingDirectory

				.Path = pTargetFile

				.Save()

			End With

		End Sub

		Public Shared Sub CreateShortcutWsh(pFile As String, pTargetFile As String, Optional pArguments As String = "", Optional pDescription As String = "", Optional pWorkingDirectory As String = "")

			Dim iShell As New WshShell

			Dim iShortCut As WshShortcut = Nothing

			If IO.File.Exists(pFile) Then

				IO.File.Delete(pFile)

			End If

			' The earlier delete means the shortcut is built from scratch rather than loaded from
			' an existing file.
			iShortCut = CType(iShell.CreateShortcut(pFile), WshShortcut)

			With iShortCut

				.TargetPath = pTargetFile

				.Description = pDescription

				.WorkingDirectory = pWorkingDirectory

				' ",0" selects the first icon resource of the target file.
				.IconLocation = pTargetFile & ",0"

				.Save()

			End With

		End Sub

		''' <summary>
		''' Credentials are set only when a user name is given; otherwise the WebClient defaults
		''' apply. LastException is overwritten on failure and left as it was on success.
		''' </summary>
		Public Shared Function DownloadFile(pUrl As String, pFileName As String, Optional pUserName As String = "", Optional pPassword As String = "", Optional pDomain As String = "") As Boolean

			Dim iWebClient As Net.WebClient

			Try

				iWebClient = New Net.WebClient

				If pUserName.Length > 0 Then

					With iWebClient

						.UseDefaultCredentials = False
						.Credentials = New Net.NetworkCredential(pUserName, pPassword, pDomain)

					End With

				End If

				iWebClient.DownloadFile(pUrl, pFileName)

			Catch ex As Exception

				LastException = ex

				Return False

			End Try

			Return True

		End Function

		Public Shared Sub Reboot()

			Dim iObject As System.Object = Nothing

			' The moniker requests impersonation with the Debug and Shutdown privileges; the
			' shutdown call below then runs on each returned operating system instance.
			iObject = GetObject("Winmgmts:{impersonationLevel=impersonate,(Debug,Shutdown)}")

			For Each iOS In iObject.InstancesOf("Win32_OperatingSystem")

				' The flags add up to 6. iObject is reused to hold the call's return value.
				iObject = iOS.Win32Shutdown(&H2 + &H4, 0)

			Next

		End Sub

		''' <summary>
		''' Adds one to each UTF-16 code unit, so "abc" becomes "bcd"; DecryptString subtracts one
		''' to restore it. A character U+FFFF would give 65536, which ChrW rejects. DoEvents
		''' processes pending window messages after each character.
		''' </summary>
		Public Shared Function EncryptString(pData As String) As String

			Dim iStringBuilder As New Text.StringBuilder

			For Each iChar In pData

				iStringBuilder.Append(ChrW(AscW(iChar) + 1))

				Application.DoEvents()

			Next

			Return iStringBuilder.ToString

		End Function

		Public Shared Function DecryptString(pEncryptedData As String) As String

			Dim iStringBuilder As New Text.StringBuilder

			For Each iChar In pEncryptedData

				iStringBuilder.Append(ChrW(AscW(iChar) - 1))

			Next

			Return iStringBuilder.ToString

		End Function

		''' <summary>
		''' Selection sort by ascending Layer that works on a copy, so pList stays unchanged.
		''' GetMinimumArea keeps the first of equal layers, so layers 3, 1, 3 come out as 1, then
		''' the first 3, then the second 3.
		''' </summary>
		Public Shared Function SortAreaList(pList As List(Of SceneryConfigurationArea)) As List(Of SceneryConfigurationArea)

			Dim iWork As New List(Of SceneryConfigurationArea)
			Dim iResult As New List(Of SceneryConfigurationArea)
			Dim iArea As SceneryConfigurationArea = Nothing

			iWork.AddRange(pList)

			Do While iWork.Count > 0

				iArea = GetMinimumArea(iWork)

				iWork.Remove(iArea)

				iResult.Add(iArea)

			Loop

			Return iResult

		End Function

		''' <summary>
		''' Returns Nothing for an empty list. The strict less-than keeps the earliest item among
		''' equal layers.
		''' </summary>
		Private Shared Function GetMinimumArea(pList As List(Of SceneryConfigurationArea)) As SceneryConfigurationArea

			Dim iCurrentLayer = Integer.MaxValue
			Dim iResult As SceneryConfigurationArea = Nothing

			For Each iItem In pList

				If iItem.Layer < iCurrentLayer Then

					iCurrentLayer = iItem.Layer

					iResult = iItem

				End If

			Next

			Return iResult

		End Function

		''' <summary>
		''' The values match the Win32 MoveFileEx flag constants; this class passes only
		''' DelayUntilReboot.
		''' </summary>
		<Flags()>
		Private Enum MoveFileFlags As Int32

			None = &H0

			ReplaceExisting = &H1

			CopyAllowed = &H2

			DelayUntilReboot = &H4

			WriteThrough = &H8

			CreateHardlink = &H10

			FailIfNotTrackable = &H20

		End Enum

	End Class

End Namespace
