' Packs a set of named string parameters into one query string and reads it back. The QueryString
' property writes a count key followed by numbered name and value keys. The constructor that takes
' a NameValueCollection rebuilds the set from those same keys. Parameters are kept in a Hashtable,
' so the numbering follows its enumeration order, not the order in which they were added.
Namespace Web
<Serializable()> _
Public Class QueryStringParameterSet
  Public Const PARAM_SET_COUNT As String = "_QPSCOUNT"
  Public Const PARAM_SET_NAME As String = "_QPSNAME"
  Public Const PARAM_SET_VALUE As String = "_QPSVALUE"

  Protected m_Params As Hashtable

  Public Sub New()
    m_Params = New Hashtable()
  End Sub

  ''' <summary>
  ''' If the count key is missing or not a number, Integer.Parse throws, the exception is swallowed
  ''' and the set stays empty; a pair whose name or value key is missing is skipped.
  ''' </summary>
  Public Sub New(ByVal queryString As System.Collections.Specialized.NameValueCollection)
    Dim count As Integer
    Dim name As String
    Dim i As Integer
    Dim pvalue As String

    m_Params = New Hashtable()

    If Not queryString Is Nothing Then
      Try
        count = Integer.Parse(queryString(PARAM_SET_COUNT))

        For i = 0 To count - 1
          name = queryString(PARAM_SET_NAME & i)
          pvalue = queryString(PARAM_SET_VALUE & i)

          If Not (name Is Nothing) And Not (pvalue Is Nothing) Then
            m_Params(name) = pvalue
          End If
        Next
      Catch ex As Exception
        ' do nothing.
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Reading a name that was never set returns Nothing. Setting Nothing keeps the key, so Count
  ''' still includes it, but QueryString leaves it out.
  ''' </summary>
  Default Public Property Parameter(ByVal paramName As String) As String
    Get
      Return CType(m_Params(paramName), String)
    End Get
    Set(ByVal pvalue As String)
      m_Params(paramName) = pvalue
    End Set
  End Property

  Public ReadOnly Property Count() As Integer
    Get
      Return m_Params.Count
    End Get
  End Property

  Public ReadOnly Property QueryString() As String
    Get

      If m_Params.Keys.Count > 0 Then
        Dim iter As System.Collections.IEnumerator
        Dim sb As System.Text.StringBuilder
        Dim ct As Integer

        iter = m_Params.Keys.GetEnumerator()
        sb = New System.Text.StringBuilder()
        ct = 0

        While iter.MoveNext()
          Dim val As String = CType(m_Params(iter.Current), String)

          If Not val Is Nothing Then
            ' ct counts only the pairs actually written, so the indexes stay contiguous when
            ' Nothing values are skipped; {"a" → "1"} gives
            ' "_QPSCOUNT=1&_QPSNAME0=a&_QPSVALUE0=1".
            sb.Append("&" & PARAM_SET_NAME & ct)
            sb.Append("=" & System.Web.HttpUtility.UrlEncode(iter.Current))

            sb.Append("&" & PARAM_SET_VALUE & ct)
            sb.Append("=" & System.Web.HttpUtility.UrlEncode(val))

            ct = ct + 1
          End If
        End While

        sb.Insert(0, PARAM_SET_COUNT & "=" & ct)

        Return sb.ToString()

      Else
        Return Nothing

      End If
    End Get
  End Property

End Class
End Namespace
