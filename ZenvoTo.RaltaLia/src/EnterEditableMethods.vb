''' <summary>
''' Three choices, 0 to 2, for when a cell is brought into editing.
''' </summary>
Public Enum EnterEditableMethods
    EnterEditableByFocus = 0    'Focusになれば、即編集状態に移行する
    EnterEditableByDoubleClick = 1  'ダブルクリックしないと編集状態に移行しない
    EnterEditableByDoubleClickAndDirect = 2
End Enum
