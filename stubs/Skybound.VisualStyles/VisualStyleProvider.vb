' Stand-in for Skybound.VisualStyles.VisualStyleProvider (Skybound VisualStyles library): a plain component with
' the members the forms of 001 and 006 call. Visual styles are switched on for the whole application by
' EnableVisualStyles; the per-control setting is accepted and kept.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Skybound.VisualStyles

    Public Class VisualStyleProvider
        Inherits Component

        Private ReadOnly m_support As New Hashtable

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetVisualStyleSupport(ByVal control As Control, ByVal value As Boolean)
            m_support(control) = value
        End Sub

        Public Shared Sub EnableVisualStyles()
            Application.EnableVisualStyles()
        End Sub

    End Class

End Namespace
