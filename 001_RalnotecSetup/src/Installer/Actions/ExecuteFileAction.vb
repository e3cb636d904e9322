' Runs a program given by file name and arguments, both resolved through ReplaceVariables, and
' waits for it to finish before returning. Success means only that the file existed and was
' started; the exit code is not checked. Nothing goes to the uninstaller profile, and rollback is
' empty.
Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions

    Public Class ExecuteFileAction
        Inherits InstallerAction

#Region "Properties"

        Private m_FileName As String = ""
        Private m_Arguments As String = ""
        Private m_ShowWindow As Boolean = False

#Region "Scope"

        Private ReadOnly Property FileName() As String
            Get
                Return (Me.m_FileName)
            End Get
        End Property

        Private ReadOnly Property Arguments() As String
            Get
                Return (Me.m_Arguments)
            End Get
        End Property

        Private ReadOnly Property ShowWindow() As Boolean
            Get
                Return (Me.m_ShowWindow)
            End Get
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Constructors"

        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                Me.m_FileName = .GetAttribute("FileName")
                Me.m_Arguments = .GetAttribute("Arguments")
                ' Convert.ToBoolean accepts only "True" or "False" in any letter case, so a
                ' missing or different ShowWindow value throws a FormatException while the action
                ' is being constructed.
                Me.m_ShowWindow = Convert.ToBoolean(.GetAttribute("ShowWindow"))
            End With
        End Sub

#End Region

#Region "Install"

        Public Overrides Function Execute(ByVal pForm As Ui.Forms.MainForm) As Boolean
            Dim resolvedFileName As String = SetupHelper.ReplaceVariables(Me.FileName)
            Dim resolvedArguments As String = SetupHelper.ReplaceVariables(Me.Arguments)

            Dim startedProcess As Process = Nothing
            Dim processInfo As New ProcessStartInfo()

            With processInfo
                .FileName = resolvedFileName
                .Arguments = resolvedArguments

                ' A hidden run asks for both a hidden window style and no new window.
                If (Me.ShowWindow = False) Then
                    .WindowStyle = ProcessWindowStyle.Hidden
                    .CreateNoWindow = True
                Else
                    .WindowStyle = ProcessWindowStyle.Normal
                    .CreateNoWindow = False
                End If
            End With

            ' The existence check runs against the resolved name. When the file is missing,
            ' Execute returns False without starting anything.
            If (File.Exists(resolvedFileName)) Then
                startedProcess = Process.Start(processInfo)

                ' WaitForExit blocks the setup until the program ends, so a program that never
                ' exits holds up the install. The Process object is disposed afterwards.
                startedProcess.WaitForExit()
                startedProcess.Dispose()

                Return True
            Else
                Return False
            End If
        End Function

        Public Overrides Sub ExecuteRollback(ByVal pForm As Ui.Forms.MainForm)

        End Sub

#End Region

#End Region

#Region "Protected and Friend Functions"

#Region "Install"

        Friend Overrides Function GetCaption() As String
            Return "Executing '" & SetupHelper.ReplaceVariables(Me.FileName) & "'"
        End Function

        Friend Overrides Function GetLogTitle() As String
            Return "EXECUTEFILE: FileName=" & Me.FileName & ", Arguments=" & Me.Arguments
        End Function

#End Region

#End Region

    End Class

End Namespace
