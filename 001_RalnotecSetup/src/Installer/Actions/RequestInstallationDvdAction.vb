' Asks the user for a named installation DVD and finds the drive holding it by looking for a
' recognition file on every CD-ROM drive. The root of the matching drive is stored in the shared
' "DvdDrive" setup variable for later actions. With DisplayMessage on, which is the default when
' the attribute is absent, the prompt repeats until the disc is found or the user cancels. With it
' off, a single silent scan decides success.
Imports System.IO
Imports System.Xml
Imports Ralnotec.Setup.Ui.Forms
Imports Ralnotec.Setup.Helpers

Namespace Installer.Actions
    ''' <summary>
    ''' Requests an installation DVD and sets the DvdDrive.
    ''' </summary>
    Public Class RequestInstallationDvdAction
        Inherits InstallerAction
        Public Sub New(ByVal pXmlElement As XmlElement)
            With pXmlElement
                m_Name = .GetAttribute("Name")
                m_RecognizeFile = .GetAttribute("RecognizeFileName")
                ' DisplayMessage is optional and keeps its default of True when the attribute is
                ' missing.
                If .HasAttribute("DisplayMessage") Then m_DisplayMessage = Convert.ToBoolean(.GetAttribute("DisplayMessage"))
            End With
        End Sub

        Private m_Name As String = ""
        Private ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Private m_RecognizeFile As String = ""
        Private ReadOnly Property RecognizeFile As String
            Get
                Return m_RecognizeFile
            End Get
        End Property

        Private m_DisplayMessage As Boolean = True
        Private ReadOnly Property DisplayMessage As Boolean
            Get
                Return m_DisplayMessage
            End Get
        End Property

        ''' <summary>
        ''' Execute.
        ''' </summary>
        Public Overrides Function Execute(ByVal pForm As MainForm) As Boolean
            If DisplayMessage Then
                ' Any answer other than OK, including closing the box, ends the action with False.
                If MessageBox.Show("Please insert the following installation DVD '" & Name & "'!", "Insert medium!", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If

                For Each LDrive As DriveInfo In DriveInfo.GetDrives
                    ' Only CD-ROM drives are checked, and RecognizeFile is appended to the drive
                    ' root as returned by SetupHelper.GetPath to form the tested path.
                    If LDrive.DriveType = DriveType.CDRom AndAlso File.Exists(SetupHelper.GetPath(LDrive.RootDirectory.FullName) & RecognizeFile) Then
                        SetupHelper.Variable("DvdDrive") = LDrive.RootDirectory.FullName
                        Return True
                    End If
                Next

                ' Calling Execute again shows the prompt anew, so the retry loop ends only when a
                ' drive matches or the user cancels; each retry adds a stack frame.
                Return Me.Execute(pForm)
            Else
                For Each LDrive As DriveInfo In DriveInfo.GetDrives
                    If LDrive.DriveType = DriveType.CDRom AndAlso File.Exists(SetupHelper.GetPath(LDrive.RootDirectory.FullName) & RecognizeFile) Then
                        SetupHelper.Variable("DvdDrive") = LDrive.RootDirectory.FullName
                        Return True
                    End If
                Next

                ' In silent mode a missing disc is reported as failure without asking the user.
                Return False
            End If
        End Function

        ''' <summary>
        ''' ExecuteRollback.
        ''' </summary>
        Public Overrides Sub ExecuteRollback(ByVal pForm As MainForm)
        End Sub

        ''' <summary>
        ''' GetCaption.
        ''' </summary>
        Friend Overrides Function GetCaption() As String
            Return "Requesting DVD '" & Name & "'"
        End Function

        ''' <summary>
        ''' GetLogTitle.
        ''' </summary>
        Friend Overrides Function GetLogTitle() As String
            Return "REQUESTINGDVD: Name=" & Name
        End Function
    End Class
End Namespace
