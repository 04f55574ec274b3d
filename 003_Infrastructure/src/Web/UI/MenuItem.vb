' Describes one node of the menu tree: either a Menu holding other nodes or an Item with a URL and
' function ID. A Menu's authorization is derived from its descendants. Print hands the node to an
' IMenuAdapter, which builds the output text. Most setters ignore values they don't accept and
' keep the old value.
Namespace Web.UI
Public Class MenuItem
  Public Enum MenuItemType
    Menu
    Item
  End Enum

  Protected iItemId As Integer = 1
  Protected oSubItems As New ArrayList
  ''' <summary>
  ''' Defaults to Menu, the enum's first value, so a new node is a Menu until ItemType is set.
  ''' </summary>
  Protected iItemType As MenuItemType
  Protected sLabel As String = "New Menu Item"
  Protected iOrderSeq As Integer = 0
  Protected iItemSeq As Integer = 0
  Protected sUrl As String
  Protected sFuncId As String
  Protected bAuthorized As Boolean = True

  Public Property ItemID() As Integer
    Get
      Return iItemId
    End Get
    Set(ByVal Value As Integer)
      iItemId = Value
    End Set
  End Property

  Public Property SubItems() As MenuItem()
    Get
      Dim ct As Integer
      ' The getter copies the children into a new array, so changes to that array don't reach the
      ' node; with no children it returns an empty array.
      Dim m(oSubItems.Count - 1) As MenuItem

      For ct = 0 To oSubItems.Count - 1
        m(ct) = oSubItems(ct)
      Next

      Return m
    End Get
    Set(ByVal m() As MenuItem)
      ' Nothing is ignored; any other array replaces all children.
      If Not m Is Nothing Then
        oSubItems.Clear()

        Dim a As MenuItem
        For Each a In m
          oSubItems.Add(a)
        Next

      End If
    End Set
  End Property

  Public Property ItemType() As MenuItemType
    Get
      Return iItemType
    End Get
    Set(ByVal t As MenuItemType)
      If t = MenuItemType.Menu Or _
        t = MenuItemType.Item Then
        iItemType = t
      Else
        ' do nothing.
      End If
    End Set
  End Property

  Public Property Label() As String
    Get
      Return sLabel
    End Get
    Set(ByVal Value As String)
      ' Empty or Nothing is ignored here and in URL, so neither can be cleared once set.
      If Value <> String.Empty Then
        sLabel = Value
      Else
        ' do nothing.
      End If
    End Set
  End Property

  Public Property URL() As String
    Get
      Return sUrl
    End Get
    Set(ByVal Value As String)
      If Value <> String.Empty Then
        sUrl = Value
      Else
        ' do nothing.
      End If
    End Set
  End Property

  Public Property OrderSeq() As Integer
    Get
      Return iOrderSeq
    End Get
    Set(ByVal Value As Integer)
      iOrderSeq = Value
    End Set
  End Property

  Public Property FunctionID() As String
    Get
      Return sFuncId
    End Get
    Set(ByVal s As String)
      If Not s Is Nothing Then
        sFuncId = s.Trim()
      End If
    End Set
  End Property

  Public Property Authorized() As Boolean
    Get
      ' A Menu is authorized when any descendant Item is, found recursively, so a Menu with no
      ' children is never authorized.
      If iItemType = MenuItemType.Menu Then
        Dim noChildAuthorized As Boolean = True
        For Each m As MenuItem In oSubItems
          If m.Authorized() Then
            noChildAuthorized = False
            Exit For
          End If
        Next

        Return Not noChildAuthorized

      Else
        Return bAuthorized

      End If
    End Get
    Set(ByVal Value As Boolean)
      ' The type is checked at the time of the call: set ItemType to Item first, or the value is
      ' ignored on the default Menu type.
      If ItemType = MenuItemType.Item Then
        bAuthorized = Value
      Else
        ' do nothing.
      End If
    End Set
  End Property

  Public Property ItemSeq() As Integer
    Get
      Return iItemSeq
    End Get
    Set(ByVal Value As Integer)
      ' Zero and negative values are ignored.
      If Value > 0 Then iItemSeq = Value
    End Set
  End Property

  Public Function Print(ByVal oPrinter As IMenuAdapter) As String
    Dim s As String = ""
    oPrinter.PrintMenu(Me, s)
    Return s
  End Function
End Class
End Namespace
