''' <summary>
''' Six cell types numbered 0 to 5, with None last rather than zero.
''' </summary>
Public Enum CellTypes
    TextBox = 0
    CheckBox = 1
    DropDown = 2
    DropDownList = 3
    ProgressBar = 4
    None = 5
End Enum
