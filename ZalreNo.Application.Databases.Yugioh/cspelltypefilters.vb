''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CSpellTypeFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Spell type filters
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CSpellTypeFilters
    Inherits CDbFilterBase

    Private Const ISCONTINUOUS As String = "(isContinuous = true)"
    Private Const ISEQUIP As String = "(isEquip = true)"
    Private Const ISFIELD As String = "(isField = true)"
    Private Const ISNORMAL As String = "(isNormal = true)"
    Private Const ISQUICKPLAY As String = "(isQuickPlay = true)"
    Private Const ISRITUAL As String = "(isRitual = true)"
    Private Const CARDID_NULL As String = "(cardid is null)"

    ''' <summary>
    ''' Returns an empty string when all six flags are on, the cardid-null fragment when all are
    ''' off, and otherwise the selected kinds joined with " or ".
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim strRet As String = String.Empty

        '' Optimise the behaviour on the case when everything is true.
        If (m_continuous AndAlso _
            m_equip AndAlso _
            m_field AndAlso _
            m_normal AndAlso _
            m_quickPlay AndAlso _
            m_ritual) Then
            ' An empty result tells the caller to add no spell-type condition.
            Return String.Empty
        End If

        ' Optimise some negative behaviours also.
        If Not m_continuous AndAlso _
            Not m_equip AndAlso _
            Not m_field AndAlso _
            Not m_normal AndAlso _
            Not m_quickPlay AndAlso _
            Not m_ritual Then
            ' This case must come before the joining below. With nothing appended, the trim would
            ' call Substring with a negative length and throw.
            Return CARDID_NULL
        End If

        ' Otherwise, construct the WHERE conditions.
        If m_continuous Then strRet += "(isContinuous = true) or "
        If m_equip Then strRet += "(isEquip = true) or "
        If m_field Then strRet += "(isField = true) or "
        If m_normal Then strRet += "(isNormal = true) or "
        If m_quickPlay Then strRet += "(isQuickPlay = true) or "
        If m_ritual Then strRet += "(isRitual = true) or "

        ' At least one flag is on here, so there is a trailing " or " (4 characters) to cut.
        ' Example: only Equipment and Field on gives "((isEquip = true) or (isField = true))".
        Return "(" & strRet.Substring(0, strRet.Length - 4) & ")"
    End Function

    ''' <summary>
    ''' Each flag is true when that spell kind is included in results.
    ''' </summary>
    Private m_continuous, m_equip, m_field, m_normal, m_quickPlay, m_ritual As Boolean
    ''' <summary>
    ''' All flags start on, so a new filter produces an empty fragment.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_continuous = True
        m_equip = True
        m_field = True
        m_normal = True
        m_quickPlay = True
        m_ritual = True
    End Sub
    Public Property Continuous() As Boolean
        Get
            Return Me.m_continuous
        End Get
        Set(ByVal Value As Boolean)
            ' Each setter raises FilterChanged only when the stored value actually changes.
            If Value = Me.m_continuous Then Exit Property
            Me.m_continuous = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    ''' <summary>
    ''' This property reads and writes m_equip, which drives the isEquip clause.
    ''' </summary>
    Public Property Equipment() As Boolean
        Get
            Return Me.m_equip
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_equip Then Exit Property
            Me.m_equip = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Field() As Boolean
        Get
            Return Me.m_field
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_field Then Exit Property
            Me.m_field = Value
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
    Public Property QuickPlay() As Boolean
        Get
            Return Me.m_quickPlay
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_quickPlay Then Exit Property
            Me.m_quickPlay = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Ritual() As Boolean
        Get
            Return Me.m_ritual
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_ritual Then Exit Property
            Me.m_ritual = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

End Class
