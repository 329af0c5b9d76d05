''' <summary>
''' Five wallpaper placements, from Original (0) to Tile (4).
''' </summary>
Public Enum WallPaperPositions
    Original = 0
    Center = 1
    CenterAdjust = 2
    Stretch = 3
    Tile = 4
End Enum
