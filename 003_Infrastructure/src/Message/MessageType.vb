' Byte message severities: error jumps to 99, and email stands apart at 100.
Namespace Message
    Public Enum MessageType As Byte
        MTInfo = 0
        MTWarning = 1
        MTError = 99
        ' email type
        MTEmail = 100
    End Enum
End Namespace
