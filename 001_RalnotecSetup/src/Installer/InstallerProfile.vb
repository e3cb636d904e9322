' Loads an installer profile from an encrypted .iss file and runs its ordered list of actions
' against MainForm's progress controls, rolling them back if one fails. The constructor reads the
' root attributes and builds the action list from the Actions element. Execute runs the actions in
' order on the UI thread and records which ones actually ran. Begin and end condition markers in
' the list gate the actions between them on a custom variable. When an action fails,
' ExecuteRollback walks back over the earlier indexes; on success, unless suppressed, the
' uninstaller profile and support files are written to the uninstall path.
Imports Ralnotec.Setup.Helpers
Imports System.Xml
Imports System.IO
Imports Ralnotec.Setup.Installer.Actions

Namespace Installer
Public Class InstallerProfile
#Region "Private Members"
    ''' <summary>
    ''' Every action parsed from the profile, in file order; each index serves as the log number and
    ''' as the rollback position.
    ''' </summary>
    Private m_Actions As New List(Of InstallerAction)
    ''' <summary>
    ''' Actions whose Execute returned True during this run; rollback only reverses entries found
    ''' here, so condition markers and gated-out actions are never undone.
    ''' </summary>
    Private m_ExecutedActions As New List(Of InstallerAction)
#End Region
#Region "Properties"
    Public Property Name As String = ""
    Public Property RequiresTargetPath As Boolean
    Public Property TargetPathRegistryKeys As String = ""
    Public Property TargetPathName As String = ""
    Public Property TargetPathValidationFile As String = ""
    ''' <summary>
    ''' Condition state is set by a BeginConditionAction and cleared by an EndConditionAction; a
    ''' second begin simply overwrites the variable and value, so conditions don't nest.
    ''' </summary>
    Public Property IsConditionActivated As Boolean = False
    Public Property ConditionVariable As String = ""
    Public Property ConditionValue As String = ""

    Private ReadOnly Property Actions As List(Of InstallerAction)
        Get
            Return m_Actions
        End Get
    End Property

    ''' <summary>
    ''' Template read from the root element; its variables are replaced in Execute.
    ''' </summary>
    Private Property UninstallPath As String = ""
#End Region

#Region "Constructor"
    Public Sub New(ByVal pProfileName As String)
        Dim xDoc As New XmlDocument()
        Dim xRoot As XmlElement = Nothing
        Dim xChild As XmlElement = Nothing
        Dim xInnerChild As XmlElement = Nothing
        Dim xSystemChange As Boolean = False
        ' With no resolver, external resources such as DTDs are not fetched while loading.
        xDoc.XmlResolver = Nothing
        ' Reads startup path & "Profiles\" & name & ".iss" and decrypts it before parsing; a
        ' missing file or invalid XML throws out of the constructor.
        xDoc.LoadXml(SetupHelper.DecryptString(File.ReadAllText(SetupHelper.GetStartupPath & "Profiles\" & pProfileName & ".iss")))
        ' The first child node must be the profile element, since it is implicitly cast to
        ' XmlElement.
        xRoot = xDoc.ChildNodes(0)
        Name = xRoot.GetAttribute("Name")
        ' VB converts the attribute text to Boolean, so "True" or "False" work, while a missing
        ' attribute ("") throws InvalidCastException.
        RequiresTargetPath = xRoot.GetAttribute("RequiresTargetPath")

        ' When no target path is required, these attributes keep their empty defaults.
        If (RequiresTargetPath)
            TargetPathRegistryKeys = xRoot.GetAttribute("TargetPathRegistryKeys")
            TargetPathName = xRoot.GetAttribute("TargetPathName")
            TargetPathValidationFile = xRoot.GetAttribute("TargetPathValidationFile")
        End If

        UninstallPath = xRoot.GetAttribute("UninstallPath")

        ' Only element children named Actions are used; several Actions elements append in
        ' document order.
        For Each xNode As XmlNode In xRoot.ChildNodes
            If (xNode.NodeType <> XmlNodeType.Element) Then
                Continue For
            End If

            xChild = CType(xNode, XmlElement)

            Select Case xChild.Name
                Case "Actions"
                    For Each xInnerNode As XmlNode In xChild.ChildNodes
                        If (xInnerNode.NodeType <> XmlNodeType.Element) Then
                            Continue For
                        End If

                        xInnerChild = CType(xInnerNode, XmlElement)
                        Actions.Add(InstallerAction.FromXmlElement(xInnerChild, xSystemChange))
                    Next
            End Select
        Next
    End Sub
#End Region

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Function Execute(ByVal pForm As Ui.Forms.MainForm) As Boolean
        Dim xUninstallPath As String
        Dim xAction As InstallerAction
        Dim xErrorLogForm As ErrorLogForm
        xUninstallPath = SetupHelper.GetPath(SetupHelper.ReplaceVariables(UninstallPath))

        xErrorLogForm = Nothing

        With pForm
            .Step3_BigProgressBar.Value = 0
            ' The maximum counts every action, markers and skipped ones included, because each one
            ' advances the bar by 1.
            .Step3_BigProgressBar.Maximum = Actions.Count
        End With

        SetupHelper.UninstallerProfile.ClearActions()

        For Each xAction In Actions
            Try
                ' Log numbers are zero-based with three digits (index 7 gives "007"), while the
                ' error dialogs use index + 1 ("#8").
                SetupHelper.LogMessages.Add("*** " & Actions.IndexOf(xAction).ToString("000") & ": " & xAction.GetLogTitle & "***")

                pForm.Step3_ProgressLabel.Text = xAction.GetCaption & "..."
                pForm.Step3_SmallProgressBar.Value = 0
                ' DoEvents lets the label and bars repaint, as this loop runs on the UI thread.
                Windows.Forms.Application.DoEvents()

                ' Markers are neither executed nor recorded; they only set the gate.
                If (TypeOf xAction Is BeginConditionAction OrElse TypeOf xAction Is EndConditionAction) Then
                    If (TypeOf xAction Is BeginConditionAction) Then
                        IsConditionActivated = True
                        ConditionVariable = CType(xAction, BeginConditionAction).VariableName
                        ConditionValue = CType(xAction, BeginConditionAction).Value
                    Else
                        IsConditionActivated = False
                    End If
                Else
                    ' With a Begin marker of VariableName "X" and Value "1", the following actions
                    ' run only if SetupHelper.Variable("Custom_X") is "1".
                    If (IsConditionActivated = False OrElse (IsConditionActivated AndAlso SetupHelper.Variable("Custom_" & ConditionVariable) = ConditionValue)) Then
                        ' An AbortAction that passes the gate ends the process at once, with no
                        ' rollback, uninstall files or error log.
                        If (TypeOf xAction Is AbortAction) Then
                            End
                        End If

                        If (Not (xAction.Execute(pForm))) Then
                            Windows.Forms.MessageBox.Show("An error occured while executing install action #" & (Actions.IndexOf(xAction) + 1).ToString() & "! Installation will be rolled back!", "Error!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                            Windows.Forms.MessageBox.Show(xAction.GetCaption & vbNewLine & "No detailed exception data!")
                            ' Rollback starts one index before the failing action, which was never
                            ' added to m_ExecutedActions.
                            ExecuteRollback(pForm, Actions.IndexOf(xAction) - 1)
                            Return False
                        End If

                        m_ExecutedActions.Add(xAction)
                    End If
                End If

                SetupHelper.LogMessages.Add("=== " & Actions.IndexOf(xAction).ToString("000") & ": " & xAction.GetLogTitle & "===")
                pForm.Step3_BigProgressBar.Value += 1
                Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                Windows.Forms.MessageBox.Show("An error occured while executing install action #" & (Actions.IndexOf(xAction) + 1).ToString() & "! Installation will be rolled back!", "Error!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Windows.Forms.MessageBox.Show(xAction.GetCaption & vbNewLine & ex.GetType.Name & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
                ' An exception takes the same rollback path after being stored in
                ' SetupHelper.LastException.
                SetupHelper.LastException = ex
                ExecuteRollback(pForm, Actions.IndexOf(xAction) - 1)
                Return False
            End Try
        Next

        ' Reached only when every step succeeded; the running assembly is copied as Uninstall.exe,
        ' overwriting existing files.
        If (Not (SetupHelper.SuppressUninstall)) Then
            pForm.Step3_ProgressLabel.Text = "Preparing Uninstall..."
            SetupHelper.UninstallerProfile.Name = Name
            SetupHelper.UninstallerProfile.SaveAsXml(xUninstallPath & "uninstall.iss")
            File.Copy(Reflection.Assembly.GetExecutingAssembly.Location, xUninstallPath & "Uninstall.exe", True)
            File.Copy(SetupHelper.GetStartupPath & "DotNetZip.dll", xUninstallPath & "DotNetZip.dll", True)
            File.Copy(SetupHelper.GetStartupPath & "Interop.Shell32.dll", xUninstallPath & "Interop.Shell32.dll", True)
            File.Copy(SetupHelper.GetStartupPath & "Interop.IWshRuntimeLibrary.dll", xUninstallPath & "Interop.IWshRuntimeLibrary.dll", True)
        End If

        ' A flagged error only shows the log dialog; Execute still returns True.
        If (SetupHelper.HadError) Then
            xErrorLogForm = New ErrorLogForm()
            xErrorLogForm.ShowDialog()
            xErrorLogForm.Dispose()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Walks back from pFromIndex to 0, rolling back the actions that were executed; skipped
    ''' ones and markers only move the bar. A failure at index 3 leaves the bar at 3, and three
    ''' steps return it to 0.
    ''' </summary>
    Public Sub ExecuteRollback(ByVal pForm As Ui.Forms.MainForm, ByVal pFromIndex As Integer)
        Dim i As Integer = pFromIndex

        ' If the failure is at index 0, pFromIndex is -1 and the loop does nothing.
        While (i >= 0)
            pForm.Step3_ProgressLabel.Text = "ROLLBACK: " & Actions(i).GetCaption & "..."
            pForm.Step3_BigProgressBar.Value -= 1
            If m_ExecutedActions.Contains(Actions(i)) Then Actions(i).ExecuteRollback(pForm)
            i -= 1
        End While
    End Sub
End Class
End Namespace
