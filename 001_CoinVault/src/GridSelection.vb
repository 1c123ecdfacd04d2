''' <summary>
''' Selection mode of DataGridEx: one cell, or the whole row.
''' </summary>
Public Enum GridSelection
    Cell
    Row
End Enum
