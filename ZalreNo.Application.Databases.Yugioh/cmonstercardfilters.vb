''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CMonsterCardFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Monster card filters.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CMonsterCardFilters
    Inherits CDbFilterBase

    Public Overrides Function ToString() As String
        Dim strRet As String = String.Empty

        '' Obtain the filters
        Dim attrs As String = m_attrs.ToString()
        Dim types As String = m_cardTypes.ToString()
        Dim stats As String = m_stats.ToString()
        ' Each child returns an empty string when it is not in use, so only active children are joined.
        Dim monsterTypes As String = m_types.ToString()

        '' Determine if the filters are empty, if they aren't add them to the 
        '' return string
        If attrs.Length > 0 Then strRet += (attrs + " and ")
        If types.Length > 0 Then strRet += (types + " and ")
        If stats.Length > 0 Then strRet += (stats + " and ")
        If monsterTypes.Length > 0 Then strRet += (monsterTypes + " and ")

        ' When all four children are unused, this object adds no monster condition.
        If strRet.Length = 0 Then Return strRet

        '' Since each filter is created with the " and " appended to the end
        '' , we need to remove the last " and " before returning
        Return ("(" + strRet.Substring(0, (strRet.Length - 5)) + ")")
    End Function

    Public Sub New()
        '' Search cases for monsters are checks - everything defaults to unchecked
        '' (not filtered on).
        '' Series codes is a bit different, defaults to checked-all - this default
        '' is set within the filter object itself
        '' Therefore, we just need to create the objects - we only need to set 
        '' defaults when they differ.
        MyBase.New()
    End Sub

    '' Filters used for filtering out monsters
    Private WithEvents m_attrs As New CMonsterAttributeFilters(False)
    ''' <summary>
    ''' Declared WithEvents so OnChildFiltersChanged below receives their FilterChanged events.
    ''' </summary>
    Private WithEvents m_cardTypes As New CMonsterCardTypeFilters
    Private WithEvents m_stats As New CMonsterStatFilters
    ''' <summary>
    ''' False means type values are stored lower-cased and written into the query that way.
    ''' </summary>
    Private WithEvents m_types As New CMonsterTypeFilters(False)

    Public ReadOnly Property Attributes() As CMonsterAttributeFilters
        Get
            Return (m_attrs)
        End Get
    End Property

    Public ReadOnly Property CardTypes() As CMonsterCardTypeFilters
        Get
            Return (m_cardTypes)
        End Get
    End Property

    Public ReadOnly Property Stats() As CMonsterStatFilters
        Get
            Return (m_stats)
        End Get
    End Property

    Public ReadOnly Property Types() As CMonsterTypeFilters
        Get
            Return (m_types)
        End Get
    End Property

    ''' <summary>
    ''' Any child change is raised again from here, so one listener on this object covers all
    ''' four children.
    ''' </summary>
    Private Sub OnChildFiltersChanged() Handles m_attrs.FilterChanged, m_cardTypes.FilterChanged, m_stats.FilterChanged, m_types.FilterChanged
        Me.RaiseFilterChangedEvent()
    End Sub

End Class
