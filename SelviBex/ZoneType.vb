''' <summary>
''' Byte-sized zone categories, numbered from zero in declared order.
''' </summary>
Public Enum ZoneType As Byte
    Normal
    Pits
    Pit_Exit
    Safety
End Enum
