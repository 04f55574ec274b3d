' Caches menu paths per function ID in a shared Hashtable. Init must run first to create the cache
' and name the DAO type. That type is created through its parameterless constructor each time a
' path is loaded.
Namespace Web.UI
Public Class MenuManager
  Private Shared m_MenuPaths As Hashtable
  Private Shared m_DaoType As Type

  Public Shared Sub Init(ByVal daoType As Type)
    m_MenuPaths = New Hashtable()
    m_DaoType = daoType
  End Sub

  Protected Shared Sub LoadMenuPathByFuncID(ByVal funcId As String)
    Dim dao As IMenuItemDao
    Dim paths As String()

    dao = CType(m_DaoType.InvokeMember(String.Empty, Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing), IMenuItemDao)
    paths = dao.GetMenuItemPath(funcId)

    ' A Nothing result is not cached, so the DAO is asked again on the next call for that ID.
    If Not paths Is Nothing Then
      SyncLock m_MenuPaths.SyncRoot
        m_MenuPaths(funcId) = paths
      End SyncLock
    End If
  End Sub

  Public Shared Function GetMeunPathByFuncID(ByVal funcId As String) As String()
    If Not m_MenuPaths.ContainsKey(funcId) Then
      LoadMenuPathByFuncID(funcId)
    End If

    If m_MenuPaths.ContainsKey(funcId) Then
      Return CType(m_MenuPaths(funcId), String())
    Else
      Return Nothing
    End If
  End Function
End Class
End Namespace
