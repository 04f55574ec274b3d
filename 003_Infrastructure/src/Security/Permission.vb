' Byte permission values are powers of two, so they can be combined with Or.
Namespace Security
    Public Enum Permission As Byte
        PERNone = 0
        PERView = 1
        PERCreate = 2
        PEREdit = 4
        PERDelete = 8
    End Enum
End Namespace
