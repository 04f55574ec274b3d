Public Class ExcelHandler

    Public Function ExcelReader() As Object

    End Function

End Class
