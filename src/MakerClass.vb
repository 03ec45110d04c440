' Holds a 64 by 48 grid of blocks and builds a maze on it in stages: Initialize sets each block's
' coordinates, walls the outer ring and marks the rest Unknown; mouse handlers let the user lay a
' solution path from a wall cell (EditAnsLine) and toggle walls (WallLine); MakeMaze then grows
' passages from the path's cells into Unknown blocks. The Kouho list links the stages, since
' EditAnsLine fills it and MakeMaze empties it. Initialize must run before editing, because it
' clears the path state and the list.
Namespace MazeMaker
Public Class MakerClass

    ''' <summary>
    ''' These are the highest indices, not sizes: VB array bounds are inclusive, so Block has 64
    ''' columns (0 to 63) and 48 rows (0 to 47).
    ''' </summary>
    Public Const XMAX As Integer = 63
    Public Const YMAX As Integer = 47

    ''' <summary>
    ''' True once EditAnsLine has placed the first path cell; while False, a click only starts a
    ''' path on a Wall block.
    ''' </summary>
    Public start As Boolean

    ''' <summary>
    ''' ox, oy hold the cell accepted on the previous mouse event and nx, ny the current one;
    ''' EditAnsLine compares them to allow only single orthogonal steps.
    ''' </summary>
    Public ox, oy, nx, ny As Integer

    Public Block(XMAX, YMAX) As BlockClass

    ''' <summary>
    ''' Cells MakeMaze may grow from; EditAnsLine adds interior path cells, RoundCheck adds each
    ''' newly carved cell and removes a cell once all four directions are tried.
    ''' </summary>
    Public Kouho As New List(Of KouhoClass)
    ''' <summary>
    ''' Used only to convert mouse coordinates to grid indices through DrawToPos.
    ''' </summary>
    Dim ForFuncBlock As New BlockClass

    ''' <summary>
    ''' ブロッククラスの生成
    ''' </summary>
    Public Sub New()
        ' The declared array starts with every slot Nothing, so each block is created here once
        ' and reused by every later Initialize.
        For x As Integer = 0 To XMAX
            For y As Integer = 0 To YMAX
                Block(x, y) = New BlockClass
            Next
        Next
    End Sub

    ''' <summary>
    ''' 作成に必要な変数の初期化
    ''' </summary>
    Public Sub Initialize()
        For x As Integer = 0 To XMAX
            For y As Integer = 0 To YMAX
                Block(x, y).x = x
                Block(x, y).y = y
                Block(x, y).Initialize()  '線情報の初期化
                'ブロックの状態を初期化　外壁を黒　その他を未調査
                If y = 0 Or y = YMAX Or x = 0 Or x = XMAX Then
                    Block(x, y).status = BlockStatus.Wall
                Else
                    Block(x, y).status = BlockStatus.Unknown
                End If
            Next
        Next
        start = False
        Kouho.Clear()
    End Sub

    ''' <summary>
    ''' 迷路を描画する
    ''' </summary>
    Public Sub DrawBlocks()
        Dim x, y As Integer

        '---------------------------------------------
        '画面のクリア
        Form1.g.Clear(Color.White)

        '---------------------------------------------
        '背景画像の描画
        If Form1.BackGraundStatus = 1 Then
            Dim cm As New Imaging.ColorMatrix()
            Dim ia = New Imaging.ImageAttributes()

            Dim drawingRect As New Rectangle(0, 0, Form1.PictureBox1.Width, Form1.PictureBox1.Height)


            '透明度Matrix33を変更することによって描画したい写真の透明度を調節する
            cm.Matrix00 = 1.0F
            cm.Matrix11 = 1.0F
            cm.Matrix22 = 1.0F
            ' An opaque pixel (alpha 255) is drawn with alpha 153, while the colour channels stay
            ' scaled by 1.0.
            cm.Matrix33 = 0.6F
            cm.Matrix44 = 1.0F

            ia.SetColorMatrix(cm)

            Form1.g.DrawImage(Form1.BackGraundImage, drawingRect, 0, 0, Form1.BackGraundImage.Width, Form1.BackGraundImage.Height, GraphicsUnit.Pixel, ia)
            ia.Dispose()

            '背景の情報
            If Form1.BackGraundImage2 IsNot Nothing Then Form1.BackGraundImage2.Dispose()
            ' Disposing first keeps only one clone held in BackGraundImage2 at a time.
            Form1.BackGraundImage2 = Form1.PictureBox1.Image.Clone

        End If

        '---------------------------------------------
        '各ブロックの描画
        For x = 0 To XMAX
            For y = 0 To YMAX
                ' Blocks are drawn after the background so they sit on top of it.
                Block(x, y).draw()
            Next
        Next

        Form1.Refresh()

    End Sub


    ''' <summary>
    ''' パスラインの編集を行う
    ''' </summary>
    Public Sub EditAnsLine(ByVal _e As System.Windows.Forms.MouseEventArgs)

        nx = ForFuncBlock.DrawToPos(_e.X)
        ny = ForFuncBlock.DrawToPos(_e.Y)
        '座標ガ範囲外にでている場合は修正する
        If nx > XMAX Then nx = XMAX
        If ny > YMAX Then ny = YMAX

        ' A move continuing a path is accepted only when it differs from the last cell, is one
        ' orthogonal step away and leaves a Start cell; anything else is ignored until the mouse
        ' reaches a valid cell.
        If start Then   '始まっている場合

            '前の場所と同じ場所ならリターン
            If ox = nx And oy = ny Then Exit Sub
            '斜めでないかをチェック
            If Not ox = nx And Not oy = ny Then Exit Sub
            'ブロックを１区画だけ移動するかをチェック
            If (nx > ox And Not ox + 1 = nx) Or _
            (nx < ox And Not ox = nx + 1) Or _
            (ny > oy And Not oy + 1 = ny) Or _
            (ny < oy And Not oy = ny + 1) Then Exit Sub

            If Not Block(ox, oy).status = BlockStatus.Start Then Exit Sub
            '戻る状態しかチェックしていない
            If Block(nx, ny).status = BlockStatus.Start Then
                If nx > ox Then
                    '戻る場合の把握
                    If Block(nx, ny).LeftLine Then Exit Sub
                ElseIf nx < ox Then
                    If Block(nx, ny).RightLine Then Exit Sub
                ElseIf ny > oy Then
                    If Block(nx, ny).TopLine Then Exit Sub
                ElseIf ny < oy Then
                    If Block(nx, ny).BottomLine Then Exit Sub
                End If
            End If
        Else
            ' The first cell of a path must be a Wall, such as an outer ring block or one set by
            ' WallLine.
            If Not Block(nx, ny).status = BlockStatus.Wall Then Exit Sub
        End If

        ' A new cell becomes Start with all four sides closed (True), then only the side shared
        ' with the previous cell is opened.
        If Not Block(nx, ny).status = BlockStatus.Start Then
            Block(nx, ny).status = BlockStatus.Start
            '新しい方向の壁を消す
            Block(nx, ny).LeftLine = True
            Block(nx, ny).RightLine = True
            Block(nx, ny).TopLine = True
            Block(nx, ny).BottomLine = True

            If start Then

                ' Example: moving up from (5,4) to (5,3) gives oy > ny, so the new cell's bottom
                ' and the old cell's top are opened, joining the two.
                If oy > ny Then
                    Block(nx, ny).BottomLine = False
                    Block(ox, oy).TopLine = False
                ElseIf oy < ny Then
                    Block(nx, ny).TopLine = False
                    Block(ox, oy).BottomLine = False
                End If

                If ox > nx Then
                    Block(nx, ny).RightLine = False
                    Block(ox, oy).LeftLine = False
                ElseIf ox < nx Then
                    Block(nx, ny).LeftLine = False
                    Block(ox, oy).RightLine = False
                End If
            End If


            '候補にいれない場所
            If nx = 0 Or _
             nx = XMAX Or _
             ny = 0 Or _
             ny = YMAX Then

            Else
                ' Only interior cells become candidates, so RoundCheck's lookups at x ± 1 and y ±
                ' 1 stay inside the array.
                Dim fk As New KouhoClass
                fk.x = nx
                fk.y = ny
                Kouho.Add(fk)
            End If


            start = True
        Else
            ' Stepping back undoes the old cell: it reverts to Wall on the outer ring, otherwise
            ' to None, which MakeMaze never carves into because RoundCheck only enters Unknown
            ' blocks.
            If ox = 0 Or ox = XMAX Or oy = 0 Or oy = YMAX Then
                Block(ox, oy).status = BlockStatus.Wall
            Else
                Block(ox, oy).status = BlockStatus.None
            End If
            Block(ox, oy).LeftLine = True
            Block(ox, oy).RightLine = True
            Block(ox, oy).TopLine = True
            Block(ox, oy).BottomLine = True
            ' The cell stepped back to closes its side toward it, so it cannot pass for a step back later.
            If nx > ox Then Block(nx, ny).LeftLine = True
            If nx < ox Then Block(nx, ny).RightLine = True
            If ny > oy Then Block(nx, ny).TopLine = True
            If ny < oy Then Block(nx, ny).BottomLine = True
            ' The cell left behind is no longer a candidate to grow the maze from.
            Kouho.RemoveAll(Function(k) k.x = ox And k.y = oy)
        End If
        '2つの変更する部分を描画
        Block(nx, ny).draw()
        Block(ox, oy).draw()

        ' The current cell becomes the reference for the next mouse event; rejected moves exit
        ' earlier and leave ox, oy unchanged.
        ox = nx
        oy = ny

    End Sub


    ''' <summary>
    ''' 壁の編集を行う
    ''' </summary>
    Public Sub WallLine(ByVal _e As System.Windows.Forms.MouseEventArgs)
        Dim x, y As Integer

        '座標を得る
        x = ForFuncBlock.DrawToPos(_e.X)
        y = ForFuncBlock.DrawToPos(_e.Y)
        '座標ガ範囲外にでている場合は修正する
        If x > XMAX Then x = XMAX
        If y > YMAX Then y = YMAX

        '壁とそれ以外を入れ替える
        If Block(x, y).status = BlockStatus.Wall Then
            ' A toggled block is never Unknown, so MakeMaze leaves it uncarved, and a Wall can
            ' start a path in EditAnsLine.
            Block(x, y).status = BlockStatus.None
        Else
            Block(x, y).status = BlockStatus.Wall
        End If

        ' All four sides are closed whichever way the block toggled, discarding any passage it
        ' had.
        Block(x, y).LeftLine = True
        Block(x, y).RightLine = True
        Block(x, y).TopLine = True
        Block(x, y).BottomLine = True

        '描画
        Block(x, y).draw()

    End Sub

    ''' <summary>
    ''' Runs until no candidates are left; each RoundCheck call removes one direction, and new
    ''' candidates only come from Unknown blocks, which turn into Path, so the loop ends. With no
    ''' path drawn the list is empty and nothing is carved.
    ''' </summary>
    Public Sub MakeMaze()
        Dim num As Integer
        Do While Not Kouho.Count = 0
            ' Two times in three the newest candidate is extended, giving long corridors;
            ' otherwise an older one starts a branch. Example: with 5 candidates, Int(Rnd() * 4)
            ' gives 0 to 3, never the last index 4; with 1 candidate it gives 0.
            If Int(Rnd() * 3) = 0 Then
                num = Int(Rnd() * (Kouho.Count - 1))
            Else
                num = Kouho.Count - 1
            End If
            RoundCheck(num)
        Loop
    End Sub

    ''' <summary>
    ''' Tries one untried direction of candidate _i, picked at random from its Line; if the
    ''' neighbour is Unknown it becomes Path, joins Kouho and the shared sides of both blocks are
    ''' opened. The direction is removed either way, so each candidate is tried at most four times.
    ''' </summary>
    Public Sub RoundCheck(ByVal _i As Integer)
        Dim lx, ly As Integer
        Dim r As Integer
        r = Int(Rnd() * Kouho(_i).Line.Count)
        ' Direction codes: 0 is left (x - 1), 1 right (x + 1), 2 down (y + 1), any other up (y -
        ' 1).
        Select Case Kouho(_i).Line.Item(r)
            Case 0
                lx = Kouho(_i).x - 1
                ly = Kouho(_i).y
                If Block(lx, ly).status = BlockStatus.Unknown Then
                    Dim tmpQuene As New KouhoClass
                    tmpQuene.x = lx
                    tmpQuene.y = ly

                    Kouho.Add(tmpQuene)
                    ' Marking the block Path at once keeps any other candidate from carving into
                    ' it, so each carved block is entered by one passage.
                    Block(lx, ly).status = BlockStatus.Path

                    Block(Kouho(_i).x, Kouho(_i).y).LeftLine = False
                    Block(lx, ly).RightLine = False
                    Kouho(_i).Line.RemoveAt(r)
                Else
                    Kouho(_i).Line.RemoveAt(r)
                End If
            Case 1
                lx = Kouho(_i).x + 1
                ly = Kouho(_i).y
                If Block(lx, ly).status = BlockStatus.Unknown Then
                    Dim tmpQuene As New KouhoClass
                    tmpQuene.x = lx
                    tmpQuene.y = ly

                    Kouho.Add(tmpQuene)
                    Block(lx, ly).status = BlockStatus.Path

                    Block(Kouho(_i).x, Kouho(_i).y).RightLine = False
                    Block(lx, ly).LeftLine = False
                    Kouho(_i).Line.RemoveAt(r)
                Else
                    Kouho(_i).Line.RemoveAt(r)
                End If
            Case 2
                lx = Kouho(_i).x
                ly = Kouho(_i).y + 1
                If Block(lx, ly).status = BlockStatus.Unknown Then
                    Dim tmpQuene As New KouhoClass
                    tmpQuene.x = lx
                    tmpQuene.y = ly

                    Kouho.Add(tmpQuene)
                    Block(lx, ly).status = BlockStatus.Path

                    Block(Kouho(_i).x, Kouho(_i).y).BottomLine = False
                    Block(lx, ly).TopLine = False
                    Kouho(_i).Line.RemoveAt(r)
                Else
                    Kouho(_i).Line.RemoveAt(r)
                End If
            Case Else
                lx = Kouho(_i).x
                ly = Kouho(_i).y - 1
                If Block(lx, ly).status = BlockStatus.Unknown Then
                    Dim tmpQuene As New KouhoClass
                    tmpQuene.x = lx
                    tmpQuene.y = ly

                    Kouho.Add(tmpQuene)
                    Block(lx, ly).status = BlockStatus.Path

                    Block(Kouho(_i).x, Kouho(_i).y).TopLine = False
                    Block(lx, ly).BottomLine = False
                    Kouho(_i).Line.RemoveAt(r)
                Else
                    Kouho(_i).Line.RemoveAt(r)
                End If
        End Select


        ' Kouho.Add only appends, so _i still names the same candidate here; it is dropped once
        ' its four directions are used up.
        If Kouho(_i).Line.Count = 0 Then Kouho.RemoveAt(_i)
    End Sub


End Class
End Namespace
