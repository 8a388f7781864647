''' <summary>
''' Edit is 0, so an unassigned Mode field starts out as Edit.
''' </summary>
Public Enum Mode
    Edit = 0
    Add
End Enum
