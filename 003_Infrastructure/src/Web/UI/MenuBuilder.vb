' Builds the whole menu tree from an IMenuItemDao. A root with ItemID 0 and type Menu gets its
' children from GetRootMenu, and GetSubMenu recurses into each Menu-type child by its ItemID.
Namespace Web.UI
Public Class MenuBuilder

  Public Shared Function GetMenu(ByRef oDao As IMenuItemDao) As MenuItem
    Dim oRoot As New MenuItem
    Dim oItems() As MenuItem
    Dim oItem As MenuItem

    ' ItemID 0 is what makes DOMMenuAdapter open and close its setItem call at this node.
    oRoot.ItemID = 0
    oRoot.ItemType = MenuItem.MenuItemType.Menu
    oRoot.Label = "ROOT"

    oItems = oDao.GetRootMenu(Nothing)

    For Each oItem In oItems
      If oItem.ItemType = MenuItem.MenuItemType.Menu Then
        oItem.SubItems = GetSubMenu(oDao, oItem.ItemID)
      End If
    Next

    oRoot.SubItems = oItems
    Return oRoot

  End Function

  Protected Shared Function GetSubMenu(ByRef oDao As IMenuItemDao, _
                                       ByVal iMenuId As Integer) As MenuItem()
    Dim oItems() As MenuItem
    Dim oItem As MenuItem
    oItems = oDao.GetSubMenu(iMenuId, Nothing)

    For Each oItem In oItems
      If oItem.ItemType = MenuItem.MenuItemType.Menu Then
        oItem.SubItems = GetSubMenu(oDao, oItem.ItemID)
      End If
    Next

    Return oItems
  End Function

End Class
End Namespace
