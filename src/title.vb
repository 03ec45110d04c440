' Hides the title form whenever the form is clicked.
Namespace MazeMaker
Public NotInheritable Class title

    Private Sub title_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Me.Hide()
    End Sub
End Class
End Namespace
