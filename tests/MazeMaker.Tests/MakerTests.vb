''' <summary>
''' The jobs, run through MakerClass and the Form1 default instance that it draws on, as the
''' program joins them; saving and opening a file go through the form's menu and its dialogs.
''' Needs a display (Xvfb).
''' </summary>
Public Class MakerTests
    ''' <summary>
    ''' Every test uses the same default form instance, so each one draws onto the picture box that
    ''' the earlier tests left behind.
    ''' </summary>
    Private ReadOnly form As Form1 = My.MyProject.Forms.Form1
    ''' <summary>
    ''' xUnit builds a new test object for each test, so each test gets a fresh MakerClass.
    ''' </summary>
    Private ReadOnly maker As New MakerClass()

    ''' <summary>
    ''' Runs before each test. It shows the form and then initializes the maker, so every test
    ''' begins with the new grid drawn on a visible form.
    ''' </summary>
    Public Sub New()
        form.Show()
        maker.Initialize()
    End Sub

    ''' <summary>A mouse event with the given button over the centre of cell (x, y).</summary>
    Private Shared Function At(x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left) As MouseEventArgs
        ' The 6-pixel offset moves the point off the cell's top-left corner and into the cell.
        ' Pixel samples the same spot.
        Return New MouseEventArgs(button, 0, x * BlockClass.BLOCKSIZE + 6, y * BlockClass.BLOCKSIZE + 6, 0)
    End Function

    ''' <summary>
    ''' Takes cells as x, y pairs. Each pair becomes one EditAnsLine call, in order, so Drag(0, 5,
    ''' 1, 5) moves over (0, 5) and then (1, 5).
    ''' </summary>
    Private Sub Drag(ParamArray cells As Integer())
        For i As Integer = 0 To cells.Length - 1 Step 2
            maker.EditAnsLine(At(cells(i), cells(i + 1)))
        Next
    End Sub

    ''' <summary>Clicks the menu item and confirms each dialog and message box that it shows; returns their count.</summary>
    Private Function Confirming(item As ToolStripMenuItem) As Integer
        Dim shown As Integer = 0
        ' The timer ticks while PerformClick is still blocked in a modal dialog. Each tick counts
        ' one dialog and presses the accept button of the most recently opened form.
        Dim keys As New Timer With {.Interval = 500}
        AddHandler keys.Tick, Sub()
                                  shown += 1
                                  Application.OpenForms(Application.OpenForms.Count - 1).AcceptButton.PerformClick()
                              End Sub
        keys.Start()
        item.PerformClick()
        ' Stopping the timer once PerformClick returns keeps later ticks from clicking the main
        ' form.
        keys.Stop()
        Return shown
    End Function

    Private Function Pixel(x As Integer, y As Integer) As Integer
        Return CType(form.PictureBox1.Image, Bitmap).GetPixel(x * BlockClass.BLOCKSIZE + 6, y * BlockClass.BLOCKSIZE + 6).ToArgb()
    End Function

    <Fact>
    Public Sub StartShowsTheGridWithABlackOuterWall()
        ' The outer ring of cells is black and the first inner cell is white.
        Assert.Equal(Color.Black.ToArgb(), Pixel(0, 0))
        Assert.Equal(Color.Black.ToArgb(), Pixel(MakerClass.XMAX, MakerClass.YMAX))
        Assert.Equal(Color.White.ToArgb(), Pixel(1, 1))
        Assert.Equal(BlockStatus.Wall, CType(maker.Block(0, 20).status, BlockStatus))
        Assert.Equal(BlockStatus.Unknown, CType(maker.Block(1, 20).status, BlockStatus))
    End Sub

    <Fact>
    Public Sub InitializeClearsThePathAndItsCandidates()
        ' The path starts at the wall cell (0, 5) and runs right.
        Drag(0, 5, 1, 5, 2, 5)
        maker.Initialize()
        Assert.Equal(BlockStatus.Wall, CType(maker.Block(0, 5).status, BlockStatus))
        Assert.Equal(BlockStatus.Unknown, CType(maker.Block(2, 5).status, BlockStatus))
        ' True here means the left side of (2, 5) is closed again after Initialize.
        Assert.True(maker.Block(2, 5).LeftLine)
        maker.MakeMaze()
        ' If (3, 5) is still unknown after MakeMaze, no candidate was left over from the cleared
        ' path to grow from.
        Assert.Equal(BlockStatus.Unknown, CType(maker.Block(3, 5).status, BlockStatus))
    End Sub

    <Fact>
    Public Sub AnswerPathStartsOnTheWallAndMovesOneCellAtATime()
        ' (5, 5) is not a wall cell, so a path cannot start there.
        Drag(5, 5)
        Assert.Equal(BlockStatus.Unknown, CType(maker.Block(5, 5).status, BlockStatus))
        Drag(0, 5, 1, 5, 2, 5)
        Assert.Equal(BlockStatus.Start, CType(maker.Block(2, 5).status, BlockStatus))
        ' A step closes neither side of the shared edge, while the new head keeps its far side
        ' closed.
        Assert.False(maker.Block(1, 5).RightLine)
        Assert.False(maker.Block(2, 5).LeftLine)
        Assert.True(maker.Block(2, 5).RightLine)
        ' (3, 6) is diagonal to the head at (2, 5) and (4, 5) is two cells away, so both moves are
        ' refused.
        Drag(3, 6)
        Drag(4, 5)
        Assert.Equal(BlockStatus.Unknown, CType(maker.Block(3, 6).status, BlockStatus))
        Assert.Equal(BlockStatus.Unknown, CType(maker.Block(4, 5).status, BlockStatus))
        Assert.Equal(Color.Blue.ToArgb(), Pixel(2, 5))
    End Sub

    <Fact>
    Public Sub SteppingBackErasesTheCellAndItsCandidate()
        ' Going back to (1, 5) undoes the step into (2, 5). That cell returns to None, its left
        ' side closes, and it leaves the candidates.
        Drag(0, 5, 1, 5, 2, 5, 1, 5)
        Assert.Equal(BlockStatus.None, CType(maker.Block(2, 5).status, BlockStatus))
        Assert.True(maker.Block(2, 5).LeftLine)
        Assert.DoesNotContain(maker.Kouho, Function(k) k.x = 2 And k.y = 5)
        ' A path cell whose facing side is closed cannot be entered again.
        Drag(1, 6, 2, 6, 2, 5, 1, 5)
        ' (1, 5) is not the cell before the head (2, 5), so the last move does nothing and both
        ' cells stay on the path.
        Assert.Equal(BlockStatus.Start, CType(maker.Block(2, 6).status, BlockStatus))
        Assert.Equal(BlockStatus.Start, CType(maker.Block(2, 5).status, BlockStatus))
    End Sub

    <Fact>
    Public Sub RightClickTogglesAWall()
        ' The first right-click makes the cell a wall and the second clears it back to None.
        maker.WallLine(At(10, 3, MouseButtons.Right))
        Assert.Equal(BlockStatus.Wall, CType(maker.Block(10, 3).status, BlockStatus))
        Assert.Equal(Color.Black.ToArgb(), Pixel(10, 3))
        maker.WallLine(At(10, 3, MouseButtons.Right))
        Assert.Equal(BlockStatus.None, CType(maker.Block(10, 3).status, BlockStatus))
        Assert.Equal(Color.White.ToArgb(), Pixel(10, 3))
    End Sub

    <Fact>
    Public Sub MakeMazeJoinsEveryCellToThePath()
        ' (3, 5) is entered and then stepped back from, so the head ends at (2, 5).
        Drag(0, 5, 1, 5, 2, 5, 3, 5, 2, 5)
        maker.MakeMaze()
        Dim seen(MakerClass.XMAX, MakerClass.YMAX) As Boolean
        Dim todo As New Stack(Of Point)
        todo.Push(New Point(1, 5))
        ' The flood fill starts on the path and crosses only edges that are open on both
        ' neighbouring cells.
        While todo.Count > 0
            Dim p As Point = todo.Pop()
            If seen(p.X, p.Y) Then Continue While
            seen(p.X, p.Y) = True
            Dim b As BlockClass = maker.Block(p.X, p.Y)
            If Not b.LeftLine AndAlso Not maker.Block(p.X - 1, p.Y).RightLine Then todo.Push(New Point(p.X - 1, p.Y))
            If Not b.RightLine AndAlso Not maker.Block(p.X + 1, p.Y).LeftLine Then todo.Push(New Point(p.X + 1, p.Y))
            If Not b.TopLine AndAlso Not maker.Block(p.X, p.Y - 1).BottomLine Then todo.Push(New Point(p.X, p.Y - 1))
            If Not b.BottomLine AndAlso Not maker.Block(p.X, p.Y + 1).TopLine Then todo.Push(New Point(p.X, p.Y + 1))
        End While
        For x As Integer = 0 To MakerClass.XMAX
            For y As Integer = 0 To MakerClass.YMAX
                ' MakeMaze leaves no cell unknown, and the fill must reach every cell that becomes
                ' a stray path.
                Assert.NotEqual(BlockStatus.Unknown, CType(maker.Block(x, y).status, BlockStatus))
                If maker.Block(x, y).status = BlockStatus.Path Then Assert.True(seen(x, y), "unreachable " & x & "," & y)
            Next
        Next
    End Sub

    <Fact>
    Public Sub SolutionDisplayToggleHidesAndShowsThePath()
        Drag(0, 5, 1, 5)
        form.TrueLineChange.PerformClick()
        ' The menu toggle only changes how the path is shown, so DrawBlocks repaints before the
        ' pixel is read.
        maker.DrawBlocks()
        Assert.Equal(Color.White.ToArgb(), Pixel(1, 5))
        form.TrueLineChange.PerformClick()
        maker.DrawBlocks()
        Assert.Equal(Color.Blue.ToArgb(), Pixel(1, 5))
    End Sub

    <Fact>
    Public Sub OpeningABadFileSaysSoAndKeepsTheMaze()
        ' The first 31 columns of cells are walls, then a line that is not a number.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "bad.maz")
        Dim lines As New List(Of String)
        For i As Integer = 0 To 31 * 48 - 1
            ' Each cell takes five lines: a status, then four side flags.
            lines.AddRange({"9", "True", "True", "True", "True"})
        Next
        lines.Add("X")
        IO.File.WriteAllLines(file, lines)
        form.OpenFileDialog1.FileName = file
        ' The open dialog, then the message box.
        Assert.Equal(2, Confirming(form.LoadMaze))
        ' Clicking the toggle twice redraws the grid. (1, 1) stays white even though the file
        ' marks it as a wall, so nothing was loaded.
        form.TrueLineChange.PerformClick()
        form.TrueLineChange.PerformClick()
        Assert.Equal(Color.White.ToArgb(), Pixel(1, 1))
    End Sub

    <Fact>
    Public Sub SavedMazeOpensWithEachCellInPlace()
        ' The form's grid is saved, cell (1, 2) is made a wall in the file, and the file is opened.
        Assert.Equal(1, Confirming(form.SaveMaze))
        Dim file As String = form.SaveFileDialog1.FileName
        Dim lines As String() = IO.File.ReadAllLines(file)
        ' Each of the 64 × 48 cells takes five lines, and five more lines follow them.
        Assert.Equal(64 * 48 * 5 + 5, lines.Length)
        lines((1 * 48 + 2) * 5) = "9"
        IO.File.WriteAllLines(file, lines)
        form.OpenFileDialog1.FileName = file
        ' Only the open dialog appears, so the edited file loads without an error message.
        Assert.Equal(1, Confirming(form.LoadMaze))
        IO.File.Delete(file)
        Assert.Equal(Color.Black.ToArgb(), Pixel(1, 2))
        ' (2, 1) stays white, which shows x and y were not swapped on load.
        Assert.Equal(Color.White.ToArgb(), Pixel(2, 1))
    End Sub
End Class
