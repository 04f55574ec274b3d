' Caches a DataTable together with a clean/dirty flag and a row cursor for IDataCacheObject users.
' Modify only sets the flag. IsModified reports it, but only once a table is present, and
' RecordCount treats a missing table as empty. No member of this class sets the status back to
' Clean.
Namespace Data
    <Serializable()> _
    Public Class DataCacheObject
        Implements IDataCacheObject

        Public Enum CacheStatus
            Clean
            Dirty
        End Enum

        Protected m_Status As CacheStatus = CacheStatus.Clean
        Protected m_Data As DataTable
        ''' <summary>
        ''' -1 is the starting value before any row is chosen. The setter accepts any integer and
        ''' does not check it against RecordCount.
        ''' </summary>
        Protected m_CursorIndex As Integer = -1

        Public Function IsModified() As Boolean Implements IDataCacheObject.IsModified
            ' A cache with no table always reports unmodified, even after Modify was called.
            If m_Data Is Nothing Then
                Return False
            End If
            If m_Status = CacheStatus.Dirty Then
                Return True
            End If
            Return False
        End Function

        Public Sub Modify()
            m_Status = CacheStatus.Dirty
        End Sub

        Public Property Data() As DataTable
            Get
                Return m_Data
            End Get
            Set(ByVal Value As DataTable)
                m_Data = Value
            End Set
        End Property

        Public Function ToDataTable() As DataTable Implements IDataCacheObject.ToDataTable
            Return Data
        End Function

        Public Property CursorIndex() As Integer Implements IDataCacheObject.CursorIndex
            Get
                Return m_CursorIndex
            End Get
            Set(ByVal Value As Integer)
                m_CursorIndex = Value
            End Set
        End Property

        Public ReadOnly Property RecordCount() As Integer Implements IDataCacheObject.RecordCount
            Get
                If Data Is Nothing Then
                    Return 0
                End If
                Return Data.Rows.Count
            End Get
        End Property

    End Class

End Namespace
