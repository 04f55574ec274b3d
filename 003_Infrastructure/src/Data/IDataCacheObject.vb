Namespace Data
    Public Interface IDataCacheObject
        ''' <summary>
        ''' Implementations decide what counts as modified, and callers react to True as noted
        ''' below.
        ''' </summary>
        Function IsModified() As Boolean

        ' this function of every sub class should detect whether the values kept in
        ' this data object have been modified lastest
        ' if the function returns true, OnChanged should be called

        Function ToDataTable() As DataTable

        Property CursorIndex() As Int32

        ReadOnly Property RecordCount() As Integer
        ' index pointer to the current pointing tuple in the resultset 
        ' kept in memory

    End Interface
End Namespace
