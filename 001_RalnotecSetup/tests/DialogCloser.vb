''' <summary>
''' Answers the modal dialogs that a test's call opens, on a timer tick of the test's own thread:
''' a form with an OkBtn or AcceptBtn is accepted, any other (message boxes, the error log) is
''' closed. The captions of all are recorded in order.
''' </summary>
Public Class DialogCloser
    Implements IDisposable

    Private WithEvents m_Timer As New Timer With {.Interval = 50}
    Private ReadOnly m_Ignored As Form()

    Public ReadOnly Property Captions As New List(Of String)

    Public Sub New(ParamArray pIgnored As Form())
        m_Ignored = pIgnored
        m_Timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each iForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If m_Ignored.Contains(iForm) OrElse Not iForm.Visible Then Continue For

            Captions.Add(iForm.Text)

            Dim iAccept = iForm.Controls.Find("OkBtn", True).Concat(iForm.Controls.Find("AcceptBtn", True)).OfType(Of Button)().FirstOrDefault()

            If iAccept Is Nothing Then iForm.Close() Else iAccept.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub

End Class
