''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CTrapTypeFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Trap type filters
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CTrapTypeFilters
    Inherits CDbFilterBase

    Private Const CARDID_NULL As String = "(cardid is null)"

    ''' <summary>
    ''' All three types checked gives an empty string, meaning no filter. None checked gives the
    ''' cardid-is-null condition. Anything in between is joined with "or".
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim strRet As String = String.Empty

        '' Optimise the behaviour on the case when everything is true.
        If (m_continuous AndAlso _
            m_counter AndAlso _
            m_normal) Then
            Return String.Empty
        End If

        ' Optimise some negative behaviours also.
        If Not m_continuous AndAlso _
            Not m_counter AndAlso _
            Not m_normal Then
            Return CARDID_NULL
        End If

        ' Otherwise, construct the WHERE conditions.
        If m_continuous Then strRet += "(isContinuous = true) or "
        If m_counter Then strRet += "(isCounter = true) or "
        If m_normal Then strRet += "(isNormal = true) or "

        ' At least one flag is on here, so strRet ends in " or ", which is four characters.
        Return "(" & strRet.Substring(0, strRet.Length - 4) & ")"
    End Function

    Private m_continuous, m_counter, m_normal As Boolean
    ''' <summary>
    ''' Every type starts checked, so a new instance adds no condition.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_continuous = True
        m_counter = True
        m_normal = True
    End Sub
    Public Property Continuous() As Boolean
        Get
            Return Me.m_continuous
        End Get
        Set(ByVal Value As Boolean)
            ' This setter and the ones below raise the event only when the value actually
            ' changes.
            If Value = Me.m_continuous Then Exit Property
            Me.m_continuous = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Counter() As Boolean
        Get
            Return Me.m_counter
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_counter Then Exit Property
            Me.m_counter = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Normal() As Boolean
        Get
            Return Me.m_normal
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_normal Then Exit Property
            Me.m_normal = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

End Class
