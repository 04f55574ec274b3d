' Byte codes for database vendors: zero means default, and the rest count up from one.
Namespace Data
    Public Enum DBVendor As Byte
        DefaultDbmsVendor = 0
        Oracle = 1
        MSSQL
        DB2
        Sybase
        Infomix
        PostgreSQL
        MySQL
        Access
    End Enum
End Namespace
