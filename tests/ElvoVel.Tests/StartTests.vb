Imports ElvoVel

<TestFixture>
Public Class StartTests

    <Test>
    Public Sub StartShowsTheWindow()
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Assert.That(form.Icon, Iz.Not.Null)
        Assert.That(form.CmbMode.SelectedIndex, Iz.EqualTo(0))
        Using answers As New Dialogs("OK")
            form.Close()
            Application.DoEvents()
        End Using
    End Sub
End Class
