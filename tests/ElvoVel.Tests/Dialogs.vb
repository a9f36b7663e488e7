' Answers the modal windows (MsgBox, InputBox) that the form opens while a test runs: each
' answer is a DialogResult name, or "=text" to type text into an InputBox and press OK.
Friend Class Dialogs
    Implements IDisposable

    Private ReadOnly Answers As Queue(Of String)
    Private ReadOnly Done As New HashSet(Of Form)
    Public ReadOnly Seen As New List(Of String)
    Private WithEvents Clock As New Timer With {.Interval = 100}

    Public Sub New(ByVal ParamArray replies() As String)
        Answers = New Queue(Of String)(replies)
        Clock.Start()
    End Sub

    Private Shared Function Texts(ByVal control As Control) As String
        Dim result As String = control.Text
        For Each child As Control In control.Controls
            result &= " " & Texts(child)
        Next
        Return result
    End Function

    Private Shared Function Boxes(ByVal control As Control) As IEnumerable(Of TextBox)
        Dim result As New List(Of TextBox)
        If TypeOf control Is TextBox Then result.Add(DirectCast(control, TextBox))
        For Each child As Control In control.Controls
            result.AddRange(Boxes(child))
        Next
        Return result
    End Function

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf window Is ElvoVel.Form1 OrElse Not window.Visible OrElse Done.Contains(window) Then Continue For
            Done.Add(window)
            Seen.Add(Texts(window))
            Dim answer As String = If(Answers.Count > 0, Answers.Dequeue(), "Cancel")
            If answer.StartsWith("=") Then
                For Each box As TextBox In Boxes(window)
                    box.Text = answer.Substring(1)
                Next
                answer = "OK"
            End If
            window.DialogResult = CType([Enum].Parse(GetType(DialogResult), answer), DialogResult)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Stop()
    End Sub
End Class
