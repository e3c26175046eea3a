''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CMonsterCardTypeFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Monster Card Type Filters 
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CMonsterCardTypeFilters
    Inherits CDbFilterBase

    Private Const ISNORMAL As String = "(isNormal = true)"
    Private Const ISFUSION As String = "((isFusion = true) and (isEffect = false))"
    Private Const ISFUSIONEFFECT As String = "((isFusion = true) and (isEffect = true))"
    Private Const ISALLFUSION As String = "(isFusion = true)"
    Private Const ISRITUAL As String = "((isRitual = true) and (isEffect = false))"
    Private Const ISRITUALEFFECT As String = "((isRitual = true) and (isEffect = true))"
    Private Const ISALLRITUAL As String = "(isRitual = true)"
    Private Const ISEFFECT As String = "((isEffect = true) and (isFusion = false) and (isRitual = false))"
    Private Const ISSPIRIT As String = "(isSpirit = true)"
    Private Const ISTOON As String = "(isToon = true)"
    Private Const ISUNION As String = "(isUnion = true)"
    Private Const CARDID_NULL As String = "(cardid is null)"

    ''' <summary>
    ''' Returns an empty string when all nine flags are on. Otherwise it returns the selected kinds
    ''' joined with " or ", or the cardid-null fragment when none are selected.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strRet As String = String.Empty

        '' Optimise the behaviour on the case when everything is true.
        If (m_normal AndAlso _
            m_effect AndAlso _
            m_fusion AndAlso _
            m_fusionEffect AndAlso _
            m_ritual AndAlso _
            m_ritualEffect AndAlso _
            m_spirit AndAlso _
            m_toon AndAlso _
            m_union) Then
            ' An empty result tells the caller to add no card-kind condition.
            Return String.Empty
        End If

        ' Otherwise, we've got to construct the WHERE condition.
        If m_normal Then strRet += "(isNormal = true) or "
        ' Fusion and ritual rows are excluded here, so effect fusions and effect rituals are
        ' controlled only by the FusionEffect and RitualEffect flags.
        If m_effect Then strRet += "((isEffect = true) and (isFusion = false) and (isRitual = false)) or "
        If m_spirit Then strRet += "(isSpirit = true) or "
        If m_toon Then strRet += "(isToon = true) or "
        If m_union Then strRet += "(isUnion = true) or "

        ' The two fusion flags collapse into one clause. Both on gives a plain isFusion test; only
        ' one on adds an isEffect test. Example: Fusion on, FusionEffect off gives "((isFusion =
        ' true) and (isEffect = false))".
        If m_fusion AndAlso m_fusionEffect Then
            strRet += "(isFusion = true) or "
        ElseIf m_fusion Then
            strRet += "((isFusion = true) and (isEffect = false)) or "
        ElseIf m_fusionEffect Then
            strRet += "((isFusion = true) and (isEffect = true)) or "
        End If

        ' The ritual pair follows the same three-way choice as the fusion pair above.
        If m_ritual AndAlso m_ritualEffect Then
            strRet += "(isRitual = true) or "
        ElseIf m_ritual Then
            strRet += "((isRitual = true) and (isEffect = false)) or "
        ElseIf m_ritualEffect Then
            strRet += "((isRitual = true) and (isEffect = true)) or "
        End If

        ' With no flag on, the clause list is empty, so the cardid-null fragment is returned
        ' instead.
        If strRet.Length = 0 Then Return CARDID_NULL

        ' Cuts the final " or " (4 characters) and wraps the result. Example: only Normal and Toon
        ' on gives "((isNormal = true) or (isToon = true))".
        Return "(" & strRet.Substring(0, strRet.Length - 4) & ")"
    End Function

    ''' <summary>
    ''' Each flag is true when that kind is included. The clauses are joined with "or", so a card
    ''' matching any selected kind is returned.
    ''' </summary>
    Private m_normal, m_effect, m_fusion, m_fusionEffect, m_ritual, m_ritualEffect, m_spirit, m_toon, m_union As Boolean
    ''' <summary>
    ''' All flags start on, which makes ToString return an empty string until one is cleared.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        m_normal = True
        m_effect = True
        m_fusion = True
        m_fusionEffect = True
        m_ritual = True
        m_ritualEffect = True
        m_spirit = True
        m_toon = True
        m_union = True
    End Sub
    Public Property Effect() As Boolean
        Get
            Return Me.m_effect
        End Get
        Set(ByVal Value As Boolean)
            ' Each setter raises FilterChanged only when the stored value actually changes.
            If Value = Me.m_effect Then Exit Property
            Me.m_effect = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Fusion() As Boolean
        Get
            Return Me.m_fusion
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_fusion Then Exit Property
            Me.m_fusion = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property FusionEffect() As Boolean
        Get
            Return Me.m_fusionEffect
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_fusionEffect Then Exit Property
            Me.m_fusionEffect = Value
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
    Public Property RitualEffect() As Boolean
        Get
            Return Me.m_ritualEffect
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_ritualEffect Then Exit Property
            Me.m_ritualEffect = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Spirit() As Boolean
        Get
            Return Me.m_spirit
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_spirit Then Exit Property
            Me.m_spirit = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Toon() As Boolean
        Get
            Return Me.m_toon
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_toon Then Exit Property
            Me.m_toon = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
    Public Property Union() As Boolean
        Get
            Return Me.m_union
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_union Then Exit Property
            Me.m_union = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property
End Class
