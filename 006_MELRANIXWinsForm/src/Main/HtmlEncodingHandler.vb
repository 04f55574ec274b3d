' Maps an integer index to a .NET Encoding through two default indexers: one offers HTML character
' sets including Big5 and GB2312, the other offers import encodings including big-endian UTF-16.
' Callers pass one class's setCharSet value as an Integer.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text

Namespace Main
Public Class HtmlEncodingHandler
#Region "Enumeration Setup"
    Enum setCharSet
        [Defaults]
        AscII
        Big5
        GB2312
        UniCodes
        UTF7
        UTF8
    End Enum
#End Region

    Default Public ReadOnly Property Item(ByVal index As Integer) As Encoding
        Get
            ' An index matching no case leaves this Nothing, so index 7 returns Nothing.
            Dim c As Encoding = Nothing
            Select Case index
                Case setCharSet.Defaults
                    c = Encoding.Default
                Case setCharSet.AscII
                    c = Encoding.ASCII
                Case setCharSet.Big5
                    ' Looked up by name on every access, and this throws if the runtime has no
                    ' such code page available.
                    c = Encoding.GetEncoding("BIG5")
                Case setCharSet.GB2312
                    c = Encoding.GetEncoding("GB2312")
                Case setCharSet.UniCodes
                    c = Encoding.Unicode
                Case setCharSet.UTF7
                    c = Encoding.UTF7
                Case setCharSet.UTF8
                    c = Encoding.UTF8
            End Select
            Return c
        End Get
    End Property
End Class

Public Class ImportEncodingHandler
#Region "Enumeration Setup"
    ''' <summary>
    ''' The numbering differs from HtmlEncodingHandler.setCharSet: 4 means UTF8 here but UTF7 there.
    ''' </summary>
    Enum setCharSet
        [Defaults]
        AscII
        UniCodes
        UniCodeBigEndian
        UTF8
    End Enum
#End Region

    Default Public ReadOnly Property Item(ByVal index As Integer) As Encoding
        Get
            Select Case index
                Case setCharSet.Defaults
                    Return Encoding.Default
                Case setCharSet.AscII
                    Return Encoding.ASCII
                Case setCharSet.UniCodes
                    Return Encoding.Unicode
                Case setCharSet.UTF8
                    Return Encoding.UTF8
                Case setCharSet.UniCodeBigEndian
                    Return Encoding.BigEndianUnicode
                ' Unknown indexes such as -1 or 9 fall back to the system default rather than
                ' Nothing.
                Case Else
                    Return Encoding.Default
            End Select
        End Get
    End Property
End Class
End Namespace
