''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CDbFilterBase
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Abstract base class for all database filters (such as for monster cards,
'''     spells, etc.)
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public MustInherit Class CDbFilterBase

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Filter changed event
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Event FilterChanged()

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Raises filter changed event
    ''' </summary>
    ''' <remarks>
    '''     This method is an access method that allows classes based on this to get
    '''     access to raise an event.
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Protected Sub RaiseFilterChangedEvent()
        ' Handlers run synchronously before the calling setter returns. With no handlers
        ' attached, nothing happens. Setters call this after storing the new value, so
        ' handlers that read the filter see the updated state.
        RaiseEvent FilterChanged()
    End Sub

End Class
