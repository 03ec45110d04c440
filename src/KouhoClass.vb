' Holds a grid cell and the direction codes 0 to 3 shuffled, each drawn at random from a shrinking
' list and removed once taken.
Namespace MazeMaker
Public Class KouhoClass

    Public x, y As Integer
    Public Line As New List(Of Integer)

    Public Sub New()
        Dim r As Integer
        Dim i As Integer

        Dim tmpl As New List(Of Integer)
        tmpl.Add(0)
        tmpl.Add(1)
        tmpl.Add(2)
        tmpl.Add(3)

        For i = 0 To tmpl.Count - 1
            r = Int(Rnd() * tmpl.Count())
            Line.Add(tmpl.Item(r))
            tmpl.RemoveAt(r)
        Next

    End Sub


End Class
End Namespace
