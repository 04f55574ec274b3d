Option Strict On
Imports System
Imports Infrastructure.Data

Namespace Campaign.Entity
    ''' <summary>
    ''' Typed collection of campaign records. The base is given the CampaignRO type, and each
    ''' property below only casts what the base returns.
    ''' </summary>
    <Serializable> _
    Public Class CampaignTO
        Inherits TableObject

        Public Sub New()
            MyBase.New(GetType(MELRANIX.App.Campaign.Entity.CampaignRO))
        End Sub

        Default Public Overloads ReadOnly Property Record(ByVal idx As Integer) As CampaignRO
            Get
                Return CType(MyBase.Record(idx), CampaignRO)
            End Get
        End Property

        Public Overloads ReadOnly Property Cursor() As CampaignRO
            Get
                Return CType(MyBase.Cursor, CampaignRO)
            End Get
        End Property

        ''' <summary>
        ''' Indexes only active records. CampaignHandler loops it from 0 to ActiveRecordCount - 1.
        ''' </summary>
        Public Overloads ReadOnly Property ActiveRecord(ByVal idx As Integer) As CampaignRO
            Get
                Return CType(MyBase.ActiveRecord(idx), CampaignRO)
            End Get
        End Property

    End Class 'CampaignTO

End Namespace
