Namespace Common.DataGridCellxCellEnable
''' <summary>
''' Passed to CheckCellEnabled handlers, which set EnableValue to decide whether the cell is
''' enabled.
''' </summary>
Public Class DataGridEnableEventArgs
    Inherits EventArgs

    Private _column As Integer
    Private _row As Integer
    Private _enablevalue As Boolean

#Region " Constructor "
    Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal val As Boolean)
        _row = row
        _column = col
        ' This is the starting answer; it stays as given unless a handler overrides it.
        _enablevalue = val ' by default
    End Sub
#End Region

#Region " Properties "
    Property Column() As Integer
        Get
            Return Me._column
        End Get
        Set(ByVal Value As Integer)
            Me._column = Value
        End Set
    End Property

    Property Row() As Integer
        Get
            Return Me._row
        End Get
        Set(ByVal Value As Integer)
            Me._row = Value
        End Set
    End Property

    Property EnableValue() As Boolean
        Get
            Return Me._enablevalue
        End Get
        Set(ByVal Value As Boolean)
            Me._enablevalue = Value
        End Set
    End Property
#End Region

End Class
End Namespace
