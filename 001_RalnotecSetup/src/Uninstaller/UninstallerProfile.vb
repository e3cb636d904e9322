' Keeps a named, ordered list of uninstall actions and moves it between memory, an encrypted file
' and execution. Load decrypts uninstall.iss from the startup folder, parses it and rebuilds each
' action through UninstallerAction.FromXmlElement. SaveAsXml writes the list back in the same
' element layout, encrypted. Execute schedules the uninstaller's own files for deletion on reboot,
' then runs the actions in list order while advancing the form's progress bar.
Imports Ralnotec.Setup.Helpers
Imports Ralnotec.Setup.Ui.Forms
Imports System.Xml
Imports System.IO

Namespace Uninstaller
    Public Class UninstallerProfile
        Private m_Actions As New List(Of Actions.UninstallerAction)

        Public Sub New()
            MyBase.New()
            Name = ""
        End Sub

        Public Property Name As String
        Private ReadOnly Property Actions As List(Of Actions.UninstallerAction)
            Get
                Return m_Actions
            End Get
        End Property

        Public Sub ClearActions()
            Actions.Clear()
        End Sub

        Public Sub AddAction(ByVal pAction As Actions.UninstallerAction)
            ' Inserting at the front means actions run in reverse order of adding. For example,
            ' adding A then B gives the order B, A. Load appends instead, so a save-then-load
            ' keeps the stored order.
            Actions.Insert(0, pAction)
        End Sub

#Region "Load"

        Public Sub Load()
            Dim pXmlDoc As XmlDocument = New XmlDocument()
            Dim pRootElement As XmlElement = Nothing
            Dim pElement As XmlElement = Nothing
            Dim pActionElement As XmlElement = Nothing
            Dim FileContent As String

            ' Without a resolver, the parser does not fetch external resources such as DTDs.
            pXmlDoc.XmlResolver = Nothing
            FileContent = SetupHelper.DecryptString(File.ReadAllText(SetupHelper.GetStartupPath + "uninstall.iss"))
            pXmlDoc.LoadXml(FileContent)

            ' SaveAsXml writes no XML declaration, so the root element is the first child node.
            pRootElement = pXmlDoc.ChildNodes(0)
            Name = pRootElement.GetAttribute("Name")

            ' Clearing first makes a repeated Load replace the list rather than add to it.
            ClearActions()
            For Each pChildNode As XmlNode In pRootElement.ChildNodes
                If pChildNode.NodeType <> XmlNodeType.Element Then Continue For

                pElement = pChildNode
                ' Only the Actions element is read. Other child elements are ignored.
                Select Case pElement.Name
                    Case "Actions"
                        For Each pActionNode As XmlNode In pElement.ChildNodes
                            If pActionNode.NodeType <> XmlNodeType.Element Then Continue For
                            pActionElement = pActionNode
                            Actions.Add(Ralnotec.Setup.Uninstaller.Actions.UninstallerAction.FromXmlElement(pActionElement))
                        Next
                End Select
            Next
        End Sub

        Public Sub SaveAsXml(ByVal pFilePath As String)
            Dim pXmlDoc As XmlDocument = New XmlDocument()
            Dim pRootElement As XmlElement = pXmlDoc.CreateElement("UninstallationProfile")
            Dim pActionsElement As XmlElement = pXmlDoc.CreateElement("Actions")
            pRootElement.SetAttribute("Name", Name)
            pRootElement.AppendChild(pActionsElement)
            pXmlDoc.AppendChild(pRootElement)

            For Each pAction As Actions.UninstallerAction In Actions
                pActionsElement.AppendChild(pAction.GetXmlElement(pXmlDoc))
            Next
            ' Encrypted to match the DecryptString call in Load.
            File.WriteAllText(pFilePath, SetupHelper.EncryptString(pXmlDoc.OuterXml))
        End Sub
#End Region

#Region "Execution"

        Public Function Execute(ByVal pForm As MainForm) As Boolean
            Dim pResult As Boolean = True
            With pForm
                .StepU_ProgressBar.Value = 0
                ' With Maximum equal to the action count, the bar fills only when every action
                ' finishes without throwing.
                .StepU_ProgressBar.Maximum = Actions.Count
            End With

            SetupHelper.DeleteFileOnReboot(SetupHelper.UninstallPath + "uninstall.iss", True)
            SetupHelper.DeleteFileOnReboot(SetupHelper.UninstallPath + "DotNetZip.dll", True)
            SetupHelper.DeleteFileOnReboot(SetupHelper.UninstallPath + "Interop.Shell32.dll", True)
            SetupHelper.DeleteFileOnReboot(SetupHelper.UninstallPath + "Interop.IWshRuntimeLibrary.dll", True)
            SetupHelper.DeleteFileOnReboot(SetupHelper.UninstallPath + "Uninstall.exe", True)

            For Each pAction As Actions.UninstallerAction In Actions
                Try
                    ' A False result returns immediately, so the startup folder is never scheduled
                    ' for deletion. A thrown exception is recorded instead, and the loop continues
                    ' without advancing the bar.
                    If pAction.Execute(pForm) = False Then Return False
                    pForm.StepU_ProgressBar.Value += 1
                    ' Lets the form repaint and respond between actions.
                    Application.DoEvents()
                Catch ex As Exception
                    SetupHelper.LastException = ex
                    pResult = False
                End Try
            Next
            ' Only reached when no action returned False.
            SetupHelper.DeleteDirectoryOnReboot(SetupHelper.GetStartupPath, False)

            Return pResult
        End Function

#End Region

    End Class
End Namespace
