' Keeps an ordered list of name and value pairs, which the report manager applies by index to
' formula fields.
Namespace Common.Reporting
    Public Class RptFieldItemCollection
        Private m_items As ArrayList

        Public Sub New()
            Me.m_items = New ArrayList
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'function: add methods
        'input: item, (name, value)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public Sub Add(ByVal item As RptFieldItem)
            m_items.Add(item)
        End Sub
        Public Sub Add(ByVal name As String, ByVal value As String)
            Dim item As New RptFieldItem
            item.Name = name
            item.Value = value
            Me.Add(item)
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'function: Count
        'return: how many items
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public ReadOnly Property Count()
            Get
                ' Returned as Object because the property declares no type; SetFormulaFields uses
                ' it as an integer loop bound.
                Count = Me.m_items.Count
            End Get
        End Property
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'function: Item
        'input: item index
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Default Public Property Item(ByVal index As Integer) As RptFieldItem
            Get
                ' The cast holds because both Add overloads and the setter only store
                ' RptFieldItem; an index outside 0 to Count - 1 throws from ArrayList.
                Item = CType(m_items(index), RptFieldItem)
            End Get
            Set(ByVal Value As RptFieldItem)
                m_items(index) = Value
            End Set
        End Property
    End Class

    Public Class RptFieldItem
        ''' <summary>
        ''' Name and Value are untyped, so any object fits; the formula step assigns Value as
        ''' formula text.
        ''' </summary>
        Public Name
        Public Value
    End Class

End Namespace
