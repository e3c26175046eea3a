Public Interface INetworkedControl

    'Tracks any process that could make the control unresponsive or disabled
    Event BeginOperation()
    ''' <summary>
    ''' Each BeginOperation is meant to be matched by an EndOperation.
    ''' </summary>
    Event EndOperation()
    'Tracks any error that might occur during this control's operations
    Event OperationError(ByVal ex As Exception)

End Interface
