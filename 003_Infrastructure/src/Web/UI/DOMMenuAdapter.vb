' Turns a MenuItem tree into JavaScript for a domMenu script. PrintOptions writes a
' domMenu_settings.setItem call from the options given to SetOption. PrintMenu walks the tree
' recursively and appends one nested domMenu_Hash per authorized entry to a shared string, with
' PrintItem producing the opening of each entry. The root item, ItemID 0, opens a
' domMenu_data.setItem call named after MenuName and is the only one that closes it with ");".
' PermissionList decides which leaf items get a link, and AppRoot is put in front of every item
' URL.
Imports System.Text

Namespace Web.UI
Public Class DOMMenuAdapter
  Implements IMenuAdapter

  Private m_MenuName As String = "GLOBAL"
  Private m_Options As New Hashtable()
  Private m_AppRoot As String
  Private m_FuncList As ArrayList

  Public Sub New(ByVal sName As String)
    MyBase.New()
    MenuName = sName
  End Sub

  Public Property MenuName() As String
    Get
      Return m_MenuName
    End Get
    Set(ByVal Value As String)
      ' VB compares Nothing as equal to an empty string, so both are ignored and the name stays
      ' "GLOBAL".
      If Value <> String.Empty Then m_MenuName = Value
    End Set
  End Property

  Public Property AppRoot() As String
    Get
      Return m_AppRoot
    End Get
    Set(ByVal Value As String)
      m_AppRoot = Value
    End Set
  End Property

  Public Property PermissionList() As ArrayList
    Get
      Return m_FuncList
    End Get
    Set(ByVal Value As ArrayList)
      m_FuncList = Value
    End Set
  End Property

  Public Sub SetOption(ByVal sOptName As String, ByVal sOptValue As Object)
    ' Hashtable.Add throws an ArgumentException if the option name was already set.
    m_Options.Add(sOptName, sOptValue)
  End Sub

  Public Function PrintOptions() As String
    Dim str As New StringBuilder
    Dim val As Object
    Dim iEnum As IEnumerator

    If m_Options.Count > 0 Then
      str.Append("domMenu_settings.setItem('")
      str.Append(m_MenuName)
      str.Append("', new domMenu_Hash(")

      iEnum = m_Options.Keys.GetEnumerator
      While iEnum.MoveNext
        val = m_Options.Item(iEnum.Current)
        ' A comma is added unless the text still ends with the opening "(", so every pair after
        ' the first, which ends with a newline, gets one.
        If String.Compare(Right(str.ToString, 1), "(") <> 0 Then str.Append(",")
        str.Append("'")
        str.Append(iEnum.Current)
        str.Append("',")

        ' Strings are wrapped in single quotes, Booleans become true or false, and any other value
        ' is appended through its string form.
        If TypeOf (val) Is String Then
          'string
          str.Append("'")
          str.Append(val)
          str.Append("'")

        ElseIf TypeOf (val) Is Boolean Then
          'boolean
          If CType(val, Boolean) Then
            str.Append("true")
          Else
            str.Append("false")
          End If

        Else
          'others
          str.Append(val)

        End If

        str.Append(ControlChars.NewLine)

      End While

      str.Append("));")

    End If
    Return str.ToString
  End Function

  Public Function PrintMenu(ByRef oItem As MenuItem, ByRef sReturn As String) As Boolean Implements IMenuAdapter.PrintMenu
    Dim str As String = String.Empty
    Dim iCount As Integer

    If sReturn = Nothing Then sReturn = String.Empty
    If oItem.Authorized Then
      If oItem.ItemType = MenuItem.MenuItemType.Item Then
        ' With no permission list, every leaf is printed in full. With a list, a leaf whose
        ' FunctionID is not in it is printed with its label only and no uri.
        If m_FuncList Is Nothing OrElse m_FuncList.Count = 0 Then
          str = PrintItem(oItem) + ")"

        ElseIf m_FuncList.Contains(oItem.FunctionID) Then
          str = PrintItem(oItem) + ")"

        Else
          str = PrintItem(oItem, True) + ")"

        End If
      End If

      If oItem.ItemType = MenuItem.MenuItemType.Menu Then
        str = PrintItem(oItem)
        ' Authorized children are numbered 1, 2, 3 in order, and each number becomes the first
        ' argument of that child's entry.
        iCount = 1
        Dim c As MenuItem
        For Each c In oItem.SubItems
          If c.Authorized Then
            If str <> String.Empty And _
                Right(str, 1) <> "(" And _
                Right(str, 1) <> "," Then
              str += ","
            End If
            c.ItemSeq = iCount
            ' The child appends its own text to str, which is passed by reference.
            PrintMenu(c, str)
            iCount += 1
          End If
        Next
        str += ")"

      End If

      ' separate from the previous entry so the generated JavaScript compiles
      If str <> String.Empty AndAlso _
        sReturn <> String.Empty AndAlso _
        Right(sReturn, 1) <> "(" AndAlso _
        Right(sReturn, 1) <> "," Then
        str = "," + str
      End If

      If str <> String.Empty Then
        ' A root with one authorized leaf "A" ends as domMenu_data.setItem('GLOBAL', new
        ' domMenu_Hash(1, new domMenu_Hash('contents', 'A','uri', '<AppRoot><URL>','statusText',
        ' 'A')));
        If oItem.ItemID = 0 Then str += ");"
      End If

    End If

    ' An unauthorized item leaves sReturn unchanged; the function returns True in every case.
    sReturn += str
    Return True
  End Function

  Private Function PrintItem(ByRef oItem As MenuItem, Optional ByVal blankItem As Boolean = False) As String
    Dim str As New StringBuilder

    If blankItem Then
      str.Append(oItem.ItemSeq)
      str.Append(", new domMenu_Hash('contents','")
      str.Append(JsString(oItem.Label)) : str.Append("'")

    ElseIf oItem.ItemID <> 0 Then
      str.Append(oItem.ItemSeq)
      str.Append(", new domMenu_Hash(")
      str.Append("'contents', '") : str.Append(JsString(oItem.Label)) : str.Append("',")
      str.Append("'uri', '") : str.Append(JsString(m_AppRoot)) : str.Append(JsString(oItem.URL)) : str.Append("',")
      str.Append("'statusText', '") : str.Append(JsString(oItem.Label)) : str.Append("'")

    Else
      str.Append("domMenu_data.setItem('")
      str.Append(m_MenuName)
      str.Append("', new domMenu_Hash(")

    End If

    Return str.ToString
  End Function

  Private Shared Function JsString(ByVal s As String) As String
    If s Is Nothing Then Return String.Empty
    ' Backslashes are doubled before quotes are escaped, so the backslashes added in front of
    ' quotes are not doubled again.
    Return s.Replace("\", "\\").Replace("'", "\'")
  End Function

End Class
End Namespace
