''' <summary>
''' Order lifecycle states: orders start placed and move to shipped or cancelled.
''' </summary>
Public Enum OrderStatus
    placed = 0
    shipped = 1
    cancelled = 2
End Enum
