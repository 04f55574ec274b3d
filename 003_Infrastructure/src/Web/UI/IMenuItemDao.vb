Namespace Web.UI
    ''' <summary>
    ''' The IMenuItemDao interface declares the
    ''' retrieval operations for objects of type MenuItem.
    ''' </summary>
    Public Interface IMenuItemDao
        ''' <summary>
        ''' Returns an array of menus that are on the top level
        ''' and available for the specified user.
        ''' </summary>
        Function GetRootMenu(ByVal userId As String) As MenuItem()

        ''' <summary>
        ''' Returns an array of menus that are direct child
        ''' of the specified parent via iMenuId and
        ''' available for the specified user via userId.
        ''' </summary>
        Function GetSubMenu(ByVal iMenuId As Integer, _
                               ByVal userId As String) As MenuItem()


        ''' <summary>
        ''' Returns an array of menu function ids starting from
        ''' the top menu down to the menu with the specified
        ''' function id.
        ''' </summary>
        ''' <param name="funcId">
        ''' - Function ID of the function from which to return
        ''' its menu path.
        ''' </param>
        ''' <returns>
        ''' If the function ID is not found, 
        ''' Nothing will be returned; otherwise an array containing
        ''' the function ID path.
        ''' </returns>
        Function GetMenuItemPath(ByVal funcId As String) As String()

        ''' <summary>
        ''' Each element is keyed by the function ID.
        ''' And the corresponding value is a joined path formed
        ''' by the function ID's of all the parent functions.
        ''' For example, an element is (f1, m1/m2/f1), 
        ''' in this example f1 is the key, and m1/m2/f1 is the value
        ''' where the path separator is '/' in this example.
        ''' </summary>
        ''' <param name="separator">
        ''' - Path separator that is used to form the parent joined
        ''' path.
        ''' </param>
        Function GetMenuItemPaths(ByVal separator As String) As Hashtable

        ''' <summary>
        ''' Closes the database connection and performs additional 
        ''' cleanup.
        ''' Call to this method is ignored if the database connection
        ''' is already closed.
        ''' </summary>
        Sub Close()
    End Interface
End Namespace
