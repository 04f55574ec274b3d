' Stand-in for MenuExtender.MenuExtender (a component that draws images on menu items): a plain component with
' the members 006's MainForm calls. It keeps each menu item's image index; the menus are drawn without images.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace MenuExtender

    Public Class MenuExtender
        Inherits Component

        Private ReadOnly m_imageIndex As New Hashtable
        Private m_imageList As ImageList
        Private m_font As Font
        Private m_systemFont As Boolean = True

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetImageIndex(ByVal item As MenuItem, ByVal index As Integer)
            m_imageIndex(item) = index
        End Sub

        Public Property ImageList() As ImageList
            Get
                Return m_imageList
            End Get
            Set(ByVal value As ImageList)
                m_imageList = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return m_font
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property

        Public Property SystemFont() As Boolean
            Get
                Return m_systemFont
            End Get
            Set(ByVal value As Boolean)
                m_systemFont = value
            End Set
        End Property

    End Class

End Namespace
