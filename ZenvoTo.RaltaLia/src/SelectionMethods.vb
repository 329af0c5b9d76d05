''' <summary>
''' A new variable defaults to NotUse (0); each higher value allows more whole-range selection.
''' </summary>
Public Enum SelectionMethods
    NotUse = 0             '行又は列全体の選択は行わない
    ByRowByColumn = 1   '行と列の選択可
    WithSelectAll = 2   '全部を選択する場合を追加
End Enum
