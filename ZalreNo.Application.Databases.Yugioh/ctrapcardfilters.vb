''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CTrapCardFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Trap card filters
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CTrapCardFilters
    Inherits CDbFilterBase

    Public Overrides Function ToString() As String
        ' This filter is only its trap type filter, so the text is identical, including an
        ' empty string when every type is checked.
        Return m_types.ToString()
    End Function

    '' Filters
    Private WithEvents m_types As New CTrapTypeFilters()

    Public ReadOnly Property Types() As CTrapTypeFilters
        Get
            Return (m_types)
        End Get
    End Property

    ''' <summary>
    ''' Child changes are raised again here, so listeners on this object also see edits made
    ''' through Types.
    ''' </summary>
    Private Sub OnChildFiltersChanged() Handles m_types.FilterChanged
        Me.RaiseFilterChangedEvent()
    End Sub

End Class
