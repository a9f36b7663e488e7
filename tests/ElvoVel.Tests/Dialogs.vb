' Answers the modal windows (MsgBox, InputBox) that the form opens while a test runs: each
' answer is a DialogResult name, or "=text" to type text into an InputBox and press OK.
Friend Class Dialogs
    Implements IDisposable

    Private ReadOnly Answers As Queue(Of String)
    Private ReadOnly Done As New HashSet(Of Form)
    Private ReadOnly Shown As New Dictionary(Of Form, Date)
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>How long a window stays open before it is answered.</summary>
    Public Property Delay As TimeSpan = TimeSpan.Zero
    Private WithEvents Clock As New Timer With {.Interval = 100}

    Public Sub New(ByVal ParamArray replies() As String)
        Answers = New Queue(Of String)(replies)
        Clock.Start()
    End Sub

    ''' <summary>The texts a window shows; Mono's message box keeps its message in a field of its own.</summary>
    Private Shared Function Texts(ByVal control As Control) As String
        Dim result As String = control.Text
        For Each field As Reflection.FieldInfo In control.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            If field.FieldType Is GetType(String) Then result &= " " & CStr(field.GetValue(control))
        Next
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
            If Not Shown.ContainsKey(window) Then Shown(window) = Now
            If Now - Shown(window) < Delay Then Continue For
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

Friend Module Forms

    ''' <summary>A shown Form1, so that Form1_Load has run.</summary>
    Friend Function Open() As ElvoVel.Form1
        Dim form As New ElvoVel.Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>A shown Form1 in mode 1 with the given class selected and output folder.</summary>
    Friend Function OpenClass(ByVal cls As Integer, ByVal output As String) As ElvoVel.Form1
        Dim form As ElvoVel.Form1 = Open()
        form.CmbClass.SelectedIndex = cls
        form.LOut.Text = output
        Return form
    End Function

    ''' <summary>Closes the form, answering its close question with OK.</summary>
    Friend Sub Shut(ByVal form As ElvoVel.Form1)
        Using answers As New Dialogs("OK")
            form.Close()
            Application.DoEvents()
        End Using
    End Sub

    ''' <summary>Raises a control's event as a user's click does: raiser is "OnClick" or "OnDoubleClick".</summary>
    Friend Sub Raise(ByVal control As Control, ByVal raiser As String)
        GetType(Control).GetMethod(raiser, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub
End Module

Friend Module Explorer

    ''' <summary>Waits up to five seconds for the explorer stand-in to be asked to open text.</summary>
    Friend Function Opened(ByVal text As String) As Boolean
        For i As Integer = 1 To 50
            If File.ReadAllText(Program.ExplorerLog).Contains(text) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function
End Module
