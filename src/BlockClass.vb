' Represents one maze cell with a grid position, a status and four wall flags, and paints it onto
' the shared Form1 graphics surface. Setting x or y also caches that cell's pixel corner, which
' draw relies on, while DrawToPos maps pixels back to a grid index.
Namespace MazeMaker
Public Class BlockClass
    ''' <summary>
    ''' Cell edge length in pixels, used for both grid-to-pixel and pixel-to-grid conversion.
    ''' </summary>
    Public Const BLOCKSIZE As Integer = 13
    Public status As Integer
    Private PosX As Integer
    Private PosY As Integer
    Private DrawX As Integer
    Private DrawY As Integer
    Public LeftLine As Boolean
    Public RightLine As Boolean
    Public TopLine As Boolean
    Public BottomLine As Boolean
    ''' <summary>
    ''' New cells start fully walled with Unknown status; DrawX and DrawY stay 0 until x and y are
    ''' assigned.
    ''' </summary>
    Sub New()
        Call Initialize()
    End Sub
    Public Property x()
        Get
            Return PosX
        End Get
        Set(ByVal value)
            PosX = value
            DrawX = PosX * BLOCKSIZE
        End Set
    End Property
    Public Property y()
        Get
            Return PosY
        End Get
        Set(ByVal value)
            PosY = value
            DrawY = PosY * BLOCKSIZE
        End Set
    End Property
    Public Sub Initialize()
        LeftLine = True
        RightLine = True
        TopLine = True
        BottomLine = True
        status = BlockStatus.Unknown
    End Sub
    ''' <summary>
    ''' Inverse of the x and y setters: pixel 40 gives cell 3, whose corner is at 39.
    ''' </summary>
    Public Function DrawToPos(ByVal _Draw As Integer) As Integer

        ' Integer division floors non-negative pixels, e.g. 20 \ 13 = 1 and 13 \ 13 = 1.
        Dim _POS As Integer = _Draw \ BLOCKSIZE
        ' Points past the left or top edge give 0 or less, and become 0.
        If _POS < 0 Then _POS = 0

        Return _POS
    End Function
    ''' <summary>
    ''' Fills first, by status: None copies the matching rectangle of BackGraundImage2 when
    ''' BackGraundStatus is 1 and is white otherwise, Wall is black, and Start is blue only while
    ''' TrueLineChangeStatus is 0.
    ''' </summary>
    Public Sub draw()
        If status = BlockStatus.None Then
            If Form1.BackGraundStatus = 1 Then
                Form1.g.DrawImage(Form1.BackGraundImage2, New Rectangle(DrawX, DrawY, BLOCKSIZE, BLOCKSIZE), New Rectangle(DrawX, DrawY, BLOCKSIZE, BLOCKSIZE), GraphicsUnit.Pixel)
            Else
                Form1.g.FillRectangle(Brushes.White, DrawX, DrawY, BLOCKSIZE, BLOCKSIZE)
            End If
        End If
        If status = BlockStatus.Wall Then Form1.g.FillRectangle(Brushes.Black, DrawX, DrawY, BLOCKSIZE, BLOCKSIZE)
        If status = BlockStatus.Start Then If Form1.TrueLineChangeStatus = 0 Then Form1.g.FillRectangle(Brushes.Blue, DrawX, DrawY, BLOCKSIZE, BLOCKSIZE)

        ' Walls that are present draw black; on the Start cell a missing wall draws blue, matching
        ' its fill. Right and bottom edges lie on the neighbouring cell's left and top edges, so
        ' adjacent cells share lines.
        If LeftLine Then
            Form1.g.DrawLine(Pens.Black, DrawX, DrawY, DrawX, DrawY + BLOCKSIZE)
        Else
            If status = BlockStatus.Start Then If Form1.TrueLineChangeStatus = 0 Then Form1.g.DrawLine(Pens.Blue, DrawX, DrawY, DrawX, DrawY + BLOCKSIZE)
        End If
        If RightLine Then
            Form1.g.DrawLine(Pens.Black, DrawX + BLOCKSIZE, DrawY, DrawX + BLOCKSIZE, DrawY + BLOCKSIZE)
        Else
            If status = BlockStatus.Start Then If Form1.TrueLineChangeStatus = 0 Then Form1.g.DrawLine(Pens.Blue, DrawX + BLOCKSIZE, DrawY, DrawX + BLOCKSIZE, DrawY + BLOCKSIZE)
        End If
        If TopLine Then
            Form1.g.DrawLine(Pens.Black, DrawX, DrawY, DrawX + BLOCKSIZE, DrawY)
        Else
            If status = BlockStatus.Start Then If Form1.TrueLineChangeStatus = 0 Then Form1.g.DrawLine(Pens.Blue, DrawX, DrawY, DrawX + BLOCKSIZE, DrawY)
        End If
        If BottomLine Then
            Form1.g.DrawLine(Pens.Black, DrawX, DrawY + BLOCKSIZE, DrawX + BLOCKSIZE, DrawY + BLOCKSIZE)
        Else
            If status = BlockStatus.Start Then If Form1.TrueLineChangeStatus = 0 Then Form1.g.DrawLine(Pens.Blue, DrawX, DrawY + BLOCKSIZE, DrawX + BLOCKSIZE, DrawY + BLOCKSIZE)
        End If
    End Sub
End Class
End Namespace
