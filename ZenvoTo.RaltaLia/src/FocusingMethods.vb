''' <summary>
''' None is 0, so an unassigned variable of this type means no focusing.
''' </summary>
Public Enum FocusingMethods
    None = 0          'セレクションを行わない
    ByAlone = 1       '独立したSetをフォーカス
    ByRange = 2       'Cell範囲をフォーカス
    ByRow = 3   'Row範囲をフォーカス
    ByCol = 4   'Col範囲をフォーカス
    ByRowAlone = 5    '離れた1行Setをフォーカス
    ByColAlone = 6    '離れた1列Setをフォーカス
End Enum
