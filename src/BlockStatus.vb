Namespace MazeMaker
''' <summary>
''' ブロックの状態。BlockClass.status に整数のまま入り、.maz ファイルにもその値で保存される。
''' </summary>
Public Enum BlockStatus
    None = 0      '空き(白または背景画像)
    Unknown = 1   '未調査
    Path = 2      '迷い道
    Start = 3     '正解道(青)
    Wall = 9      '壁(黒)
End Enum
End Namespace
