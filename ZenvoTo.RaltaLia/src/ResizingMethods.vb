''' <summary>
''' A new variable defaults to Both (0), which allows resizing both rows and columns. None is 3.
''' </summary>
Public Enum ResizingMethods
    Both = 0        'サイズ調整可
    Rows = 1        '行サイズ調整可
    Columns = 2     '列サイズ調整可
    None = 3        'サイズ調整不能
End Enum
