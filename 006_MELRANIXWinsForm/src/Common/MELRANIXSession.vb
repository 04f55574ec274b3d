Namespace Common
    ''' <summary>
    ''' The main program's part of the session class that 001 holds (that file is compiled into
    ''' this assembly too): the licence flags that BaseForm sets on the first form built with the
    ''' session.
    ''' </summary>
    Partial Public Class MELRANIXSession

        Private m_IsValidated As Boolean
        Private m_IsTrailVersion As Boolean
        Private m_IsLiveVersion As Boolean
        Private m_IsSponsorVersion As Boolean

        ''' <summary>
        ''' True once the licence check has run for this session, whatever its result.
        ''' </summary>
        Public Property IsValidated() As Boolean
            Get
                Return m_IsValidated
            End Get
            Set(ByVal Value As Boolean)
                m_IsValidated = Value
            End Set
        End Property

        Public Property IsTrailVersion() As Boolean
            Get
                Return m_IsTrailVersion
            End Get
            Set(ByVal Value As Boolean)
                m_IsTrailVersion = Value
            End Set
        End Property

        Public Property IsLiveVersion() As Boolean
            Get
                Return m_IsLiveVersion
            End Get
            Set(ByVal Value As Boolean)
                m_IsLiveVersion = Value
            End Set
        End Property

        Public Property IsSponsorVersion() As Boolean
            Get
                Return m_IsSponsorVersion
            End Get
            Set(ByVal Value As Boolean)
                m_IsSponsorVersion = Value
            End Set
        End Property

    End Class
End Namespace
