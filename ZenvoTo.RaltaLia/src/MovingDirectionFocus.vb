''' <summary>
''' 最後のセルでのEnterキーを押したときのフォーカス移動方向を示す
''' </summary>
Public Enum MovingDirectionFocus
    ''' <summary>
    ''' A new variable defaults to none (0). That member name is lowercase, so refer to it exactly
    ''' as spelled.
    ''' </summary>
    none = 0  '移動しない
    Right = 1   '右に移動
    RightCr = 2 '折り返し
    RightCrLf = 3 '折り返し+改行
    Down = 4   '下に移動
    DownCr = 5  '折り返し
    DownCrLf = 6 '折り返し＋改行
End Enum
