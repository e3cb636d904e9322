' Offers the caller-supplied Values as a list of choices. When OK is pressed with an item
' selected, it writes the chosen key into a setup variable named from VariableName and closes. The
' Shown handler wraps each pair in a ListItem and preselects the first one; the OK handler reads
' that selection back.
Imports Ralnotec.Setup.Helpers

Namespace Ui.Forms
Public Class UserSelectionForm

    ''' <summary>
    ''' Each key is what gets saved on OK, and its value is the caption the user sees.
    ''' </summary>
    Public Property Values As New Dictionary(Of String, String)


    Public Property Description As String
        Get
            Return Me.DescriptionLbl.Text
        End Get
        Set(ByVal value As String)
            Me.DescriptionLbl.Text = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return Me.TitleLbl.Text
        End Get
        Set(ByVal value As String)
            Me.TitleLbl.Text = value
        End Set
    End Property

    Public Property VariableName As String = ""

    ''' <summary>
    ''' Pairs a stored value with its caption. List controls display ToString, so the user sees
    ''' Caption while Value is what gets written.
    ''' </summary>
    Private Class ListItem
        Public Property Value As String = ""
        Public Property Caption As String = ""

        Public Sub New(ByVal pValue As String, ByVal pCaption As String)
            Value = pValue
            Caption = pCaption
        End Sub

        Public Overrides Function ToString() As String
            Return Caption
        End Function
    End Class

    '-----------------------------------------------------------------------------------------------------------------------------
    Private Sub UserSelectionForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        For Each keyValue As KeyValuePair(Of String, String) In Values
            ValueFld.Items.Add(New ListItem(keyValue.Key, keyValue.Value))
        Next
        If (ValueFld.Items.Count > 0) Then
            ValueFld.SelectedItem = ValueFld.Items(0)
        End If
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------
    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        ' This happens, for example, when Values was empty and nothing could be preselected.
        If (ValueFld.SelectedItem Is Nothing) Then
            MessageBox.Show("You have to choose an option before you continue!", "Choose an Option!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' For VariableName "Edition" and chosen key "pro", this sets the variable Custom_Edition
        ' to "pro".
        SetupHelper.Variable("Custom_" & VariableName) = DirectCast(ValueFld.SelectedItem, ListItem).Value
        Me.Close()
    End Sub
End Class
End Namespace
