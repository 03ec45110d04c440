' Hosts the maze editor window: an 832 by 624 bitmap shown in PictureBox1 with a Graphics object g
' over it, and one MakerClass instance that all the handlers drive. Most button handlers first
' change the maker or a public flag on the form (BackGraundStatus, TrueLineChangeStatus) and then
' call DrawBlocks. The mouse handlers call the maker and then refresh PictureBox1. Maze files are
' plain text, one value per line: SaveMaze_Click writes them and LoadMaze_Click reads them back in
' the same field order. Pictures can be saved as JPEG or sent to a one-page print preview.
Namespace MazeMaker
Public Class Form1
    Dim maker As MakerClass
    Public g As Graphics
    Public BackGraundImage As Image
    Public BackGraundImage2 As Image
    ''' <summary>
    ''' This is 0 until a background file is loaded, then 1 or 2. BackGroundChange_Click only swaps
    ''' 1 and 2, so with no image loaded it stays 0.
    ''' </summary>
    Public BackGraundStatus As Integer
    ''' <summary>
    ''' TrueLineChange_Click toggles this between 0 and 1, and Initialize_Click resets it to 0.
    ''' </summary>
    Public TrueLineChangeStatus As Integer
    Public Cdir As String

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Randomize()
        ' Randomize above seeds the VB Rnd generator from the system timer, so each run gets a
        ' different Rnd sequence. The form is sized to hold the 832 by 624 picture box.
        Me.Width = 865
        Me.Height = 710

        PictureBox1.Width = 832
        PictureBox1.Height = 624
        PictureBox1.Image = New Bitmap(832, 624)
        ' g draws into this bitmap rather than onto the control, so drawn content persists and
        ' PictureBox1.Refresh only has to repaint it.
        g = Graphics.FromImage(PictureBox1.Image)

        maker = New MakerClass()
        ' The directory is captured once at startup, so the help path built from it does not
        ' follow later changes of the working directory.
        Cdir = My.Computer.FileSystem.CurrentDirectory
    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid is initialized before the first draw, the same order Initialize_Click uses.
        maker.Initialize()
        maker.DrawBlocks()
    End Sub

    Private Sub Initialize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Initialize.Click
        TrueLineChangeStatus = 0
        maker.Initialize()
        maker.DrawBlocks()
    End Sub

    Private Sub MakeMaze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakeMaze.Click
        maker.MakeMaze()
        maker.DrawBlocks()
    End Sub


    Private Sub PictureBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        ' A right-button click passes the mouse event to WallLine; the refresh makes the result
        ' appear at once.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            maker.WallLine(e)
            PictureBox1.Refresh()
        End If
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' Left-button drags pass each mouse position to EditAnsLine, and the right button does
        ' nothing here. The picture is refreshed on every move, whatever button is held.
        If e.Button = Windows.Forms.MouseButtons.Right Then
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            maker.EditAnsLine(e)
        End If
        PictureBox1.Refresh()
    End Sub

    Private Sub BackGround_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackGround.Click
        OpenFileDialog1.InitialDirectory = ".\data"
        Dim res As DialogResult = OpenFileDialog1.ShowDialog()
        If res = DialogResult.OK Then
            Dim myfile As String = OpenFileDialog1.FileName
            ' The previous image is disposed before it is replaced, since Image.FromFile keeps its
            ' file open until disposal.
            If BackGraundImage IsNot Nothing Then BackGraundImage.Dispose()
            BackGraundImage = Image.FromFile(myfile)
            BackGraundStatus = 1
        End If
        ' This redraw runs even when the dialog is cancelled.
        maker.DrawBlocks()
    End Sub

    Private Sub TrueLineChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrueLineChange.Click
        If TrueLineChangeStatus = 1 Then
            TrueLineChangeStatus = 0
        Else
            TrueLineChangeStatus = 1
        End If
        maker.DrawBlocks()
    End Sub


    Private Sub BackGroundChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackGroundChange.Click
        If BackGraundStatus = 1 Then
            BackGraundStatus = 2
        ElseIf BackGraundStatus = 2 Then
            BackGraundStatus = 1
        End If
        maker.DrawBlocks()
    End Sub


    Private Sub PrintPicure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPicure.Click

        PrintDocument1.DefaultPageSettings.Landscape = Not PrintDocument1.DefaultPageSettings.Landscape
        PrintDocument1.DefaultPageSettings.Landscape = True
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Coordinates are in the printer page's default hundredths of an inch, so the bitmap
        ' starts 0.1 inch from the corner.
        e.Graphics.DrawImage(PictureBox1.Image, 10, 10)
        Using captionFont As New Font("MS UI Gothic", 12)
            e.Graphics.DrawString("By MazeMaker (Taro Yamada)", captionFont, Brushes.Black, 600, 700)
        End Using
        ' Setting this to False limits the job to a single page.
        e.HasMorePages = False
    End Sub


   
    Private Sub LoadMaze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadMaze.Click
        ' The file is read into a fresh grid, so a load that fails leaves the current maze as it was.
        Dim current As MakerClass = maker
        Try
            OpenFileDialog1.InitialDirectory = ".\maze"
            Dim res As DialogResult = OpenFileDialog1.ShowDialog()
            If res = DialogResult.OK Then
                Dim filename As String = OpenFileDialog1.FileName
                ' Exiting here, inside the Try, leaves the current maze untouched.
                If Not IO.File.Exists(filename) Then Exit Sub
                Using sr As New IO.StreamReader(filename, System.Text.Encoding.Default)
                maker = New MakerClass()
                maker.Initialize()
                ' The loop order (i outer, j inner) and the five fields per block must match
                ' SaveMaze_Click. For example, a grid with XMAX and YMAX of 1 has 4 blocks, which
                ' take 4 × 5 = 20 lines, followed by five more lines for ox, oy, nx, ny and start.
                For i As Integer = 0 To MakerClass.XMAX
                    For j As Integer = 0 To MakerClass.YMAX
                        ' Each string is converted implicitly to the field's type; text that fails
                        ' to convert, or a missing line, throws, and the Catch says so.
                        maker.Block(i, j).status = sr.ReadLine()
                        maker.Block(i, j).TopLine = sr.ReadLine()
                        maker.Block(i, j).BottomLine = sr.ReadLine()
                        maker.Block(i, j).LeftLine = sr.ReadLine()
                        maker.Block(i, j).RightLine = sr.ReadLine()
                
                    Next
                Next
                maker.ox = sr.ReadLine()
                maker.oy = sr.ReadLine()
                maker.nx = sr.ReadLine()
                maker.ny = sr.ReadLine()
                maker.start = sr.ReadLine()

                End Using
            End If
            ' This also runs after a cancelled dialog, redrawing the unchanged maze.
            maker.DrawBlocks()

        Catch ex As Exception
            ' An exception thrown by DrawBlocks on the newly loaded maze also lands here, so the
            ' previous maker comes back in that case too.
            maker = current
            MsgBox("迷路ファイル" + OpenFileDialog1.FileName + "を読み込めません")
        End Try
    End Sub

    Private Sub SaveMaze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveMaze.Click
        SaveFileDialog1.InitialDirectory = ".\maze"
        SaveFileDialog1.FileName = "sample.maz"
        SaveFileDialog1.Filter = "迷路ファイル|*.maz|すべてのファイル|*.*"

        Dim res As DialogResult = SaveFileDialog1.ShowDialog()
        If res = DialogResult.OK Then

            ' A StreamWriter given only a path overwrites any existing file and writes UTF-8.
            Dim sw As New IO.StreamWriter(SaveFileDialog1.FileName)
            For i As Integer = 0 To MakerClass.XMAX
                For j As Integer = 0 To MakerClass.YMAX
                    ' The field order here defines the file layout that LoadMaze_Click reads back
                    ' line by line.
                    sw.WriteLine(maker.Block(i, j).status)
                    sw.WriteLine(maker.Block(i, j).TopLine)
                    sw.WriteLine(maker.Block(i, j).BottomLine)
                    sw.WriteLine(maker.Block(i, j).LeftLine)
                    sw.WriteLine(maker.Block(i, j).RightLine)
                Next
            Next
            sw.WriteLine(maker.ox)
            sw.WriteLine(maker.oy)
            sw.WriteLine(maker.nx)
            sw.WriteLine(maker.ny)
            sw.WriteLine(maker.start)
            sw.Close()
        End If

    End Sub

    Private Sub SavePicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavePicture.Click

        SaveFileDialog1.InitialDirectory = ".\pic"
        SaveFileDialog1.FileName = "maze.jpg"


        SaveFileDialog1.Filter = "画像ファイル|*.jpg|すべてのファイル|*.*"

        Dim res As DialogResult = SaveFileDialog1.ShowDialog()
        If res = DialogResult.OK Then
            ' The bitmap is saved as JPEG whatever extension the chosen file name has.
            PictureBox1.Image.Save(SaveFileDialog1.FileName, Imaging.ImageFormat.Jpeg)
        End If


    End Sub

    Private Sub Version_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.Click
        title.Show()
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        Dim prc As New System.Diagnostics.Process()
        Try
            prc.StartInfo.FileName = Cdir + "\help\index.htm"
            ' If the page cannot be opened, Start throws, and the Catch reports the full path that
            ' was tried.
            prc.Start()
        Catch ex As Exception
            MsgBox("ヘルプファイル" + prc.StartInfo.FileName + "が見つかりません")
        End Try

    End Sub

End Class
End Namespace
