' Defines the Long and Short display formats, stored as the integers 0 and 1.
Namespace DateTimePickerControl
Public Enum DateTimePickerFormat As Integer
    [Long] = 0
    [Short] = 1
End Enum
End Namespace
