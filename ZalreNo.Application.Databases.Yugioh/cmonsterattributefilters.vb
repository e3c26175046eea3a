''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CMonsterAttributeFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Monster attribute filters - name is a bit of a misnomer, really filters
'''     based on color.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CMonsterAttributeFilters
    Inherits CDbFilterBase
    Implements IEnumerable

    ''' <summary>
    ''' Returned when select-all is off and no attribute is chosen. An empty choice therefore
    ''' gives a condition rather than the empty string that means no filtering.
    ''' </summary>
    Private Const ATTRIBUTE_NULL As String = "(cardid is null)"

    '' Collection used to store values
    Private m_col As New Specialized.StringCollection()

    '' Should we convert to upper case?
    Private m_convUpper As Boolean = False

    '' Is the user selecting certain values, or everything?
    '' By default, everything is selected
    Private m_selectAll As Boolean = True

#Region "IEnumerable"

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Method in IEnunerable to return the enumerator interface to enumerate 
    '''     the values in the collection
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Values come out case-folded and in insertion order, not as the caller passed them.
        Return (DirectCast(Me.m_col, IEnumerable).GetEnumerator())
    End Function

#End Region 'IEnumerable

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Constructor
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Sub New(Optional ByVal convUpper As Boolean = False)
        ' convUpper fixes one case for all stored values. Every method that takes a value
        ' folds it the same way, so lookups ignore case.
        MyBase.New()
        '' Store off the value controlling case transformation
        Me.m_convUpper = convUpper
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Add an item to the collection.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------               
    Public Sub Add(ByVal value As String)
        '' Convert the value to lower case
        If Not Me.m_convUpper Then
            ' Folding happens before the duplicate check, so "Light" and "LIGHT" are one
            ' value. If the value is already held, select-all is still switched off, and the
            ' event is raised only if it was on.
            value = value.ToLower()
        Else
            value = value.ToUpper()
        End If

        '' Make sure the user is seeing only what they've selected
        Dim wasAll As Boolean = Me.m_selectAll
        Me.m_selectAll = False

        '' First, make sure that the value isn't already in the collection
        '' if it is, we don't add it again
        If Not Me.m_col.Contains(value) Then
            '' Add the item to the collection
            Dim i As Integer = Me.m_col.Add(value)

            '' Notify anyone who cares that a change has been made
            Me.RaiseFilterChangedEvent()
        ElseIf wasAll Then
            '' Leaving select-all is a change too
            Me.RaiseFilterChangedEvent()
        End If
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Add a range of values to the collection
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------               
    Public Sub AddRange(ByVal values() As String)
        ' One event is raised for the whole batch, even when the array is empty or adds
        ' nothing new.
        Dim value As String
        Dim i As Integer

        '' Make sure the user is seeing only what they've selected
        Me.m_selectAll = False

        ' A Nothing array fails at For Each. A Nothing element fails at the case conversion,
        ' after earlier elements were already added and with no event raised.
        For Each value In values
            '' Convert the value to lower case
            If Not Me.m_convUpper Then
                value = value.ToLower()
            Else
                value = value.ToUpper()
            End If

            '' First, make sure that the value isn't already in the collection
            '' if it is, we don't add it again
            If Not Me.m_col.Contains(value) Then i = Me.m_col.Add(value)
        Next

        '' Notify anyone who cares that a change has been made
        Me.RaiseFilterChangedEvent()
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Clear all items from the collection
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Sub ClearAll()
        '' Make sure the user is seeing only what they've selected
        Me.m_selectAll = False
        '' Clear the collection
        Me.m_col.Clear()
        '' Notify anyone that cares a change has been made
        Me.RaiseFilterChangedEvent()
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Checks whether the collection contains the value
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Function Contains(ByVal value As String) As Boolean
        '' Convert the value to lower case
        If Not Me.m_convUpper Then
            ' Folding keeps this check case-insensitive. It does not look at select-all, only
            ' at stored values.
            value = value.ToLower()
        Else
            value = value.ToUpper()
        End If

        Return Me.m_col.Contains(value)

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Remove a value from the collection.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Sub Remove(ByVal value As String)
        '' Convert the value to lower case
        If Not Me.m_convUpper Then
            ' Even a value that is not held switches off select-all; the event is then raised
            ' only if it was on.
            value = value.ToLower()
        Else
            value = value.ToUpper()
        End If

        '' Make sure the user is seeing only what they've selected
        Dim wasAll As Boolean = Me.m_selectAll
        Me.m_selectAll = False

        '' Make sure that this value is actually in the collection
        '' if it isn't we don't bother going any further.
        If Not Me.m_col.Contains(value) Then
            '' Leaving select-all is a change too
            If wasAll Then Me.RaiseFilterChangedEvent()
            Exit Sub
        End If

        '' Change has occured, so remove the item
        Me.m_col.Remove(value)

        '' Notify anyone that cares that a change has been made
        Me.RaiseFilterChangedEvent()
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Select all items - allows for efficient full load of all items
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Sub SelectAll()
        '' If we are already in "Select All" mode, don't bother doing 
        '' anything
        If Me.m_selectAll Then Exit Sub

        '' Set collection back to Select All state
        Me.m_selectAll = True
        '' Notify anyone that needs to know that a change has been made
        Me.RaiseFilterChangedEvent()
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Set range of values into the collection - this clears anything 
    '''     previously in the collection
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Sub SetRange(ByVal values() As String)
        ' Existing values are cleared first and one event is raised at the end. An empty array
        ' leaves select-all off with nothing stored, so ToString returns the no-match
        ' condition.
        Dim value As String
        Dim i As Int32

        '' Make sure the user is seeing only what they've selected
        Me.m_selectAll = False

        '' Remove everything from the collection
        Me.m_col.Clear()

        ' Duplicates that differ only in case collapse to a single stored value.
        For Each value In values
            '' Convert the value to lower case
            If Not Me.m_convUpper Then
                value = value.ToLower()
            Else
                value = value.ToUpper()
            End If

            '' First, make sure that the value isn't already in the collection
            '' if it is, we don't add it again
            If Not Me.m_col.Contains(value) Then i = Me.m_col.Add(value)
        Next

        '' Notify anyone who cares that a change has been made
        Me.RaiseFilterChangedEvent()
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Convert to string format for database queries
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------        
    Public Overrides Function ToString() As String
        Dim strRet As String
        Dim strVal As String
        Dim strE As Specialized.StringEnumerator

        '' First, deal with the simple case of all values
        If Me.m_selectAll Then Return String.Empty

        '' Next, deal with the simple case of nothing selected
        If Me.m_col.Count < 1 Then Return ATTRIBUTE_NULL

        '' Everything else deals with some number of values selected
        strRet = String.Empty
        ' Each value becomes a quoted literal with single quotes doubled. For example, "dark"
        ' and "light" give "'dark', 'light', ".
        strE = Me.m_col.GetEnumerator()
        Do While strE.MoveNext()
            strVal = strE.Current()
            strRet += ("'" + Replace(strVal, "'", "''") + "', ")
        Loop

        ' The list is non-empty here, so dropping the trailing ", " gives "(attribute
        ' in('dark', 'light'))".
        Return ("(attribute in(" + strRet.Substring(0, (strRet.Length - 2)) + "))")
    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     All Selected - true if the user is seeing everything
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public ReadOnly Property AllSelected() As Boolean
        Get
            ' True means ToString adds nothing. Values stored before SelectAll stay and apply
            ' again once select-all is switched off.
            Return (Me.m_selectAll)
        End Get
    End Property

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Returns the number of items in the collection
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public ReadOnly Property Count() As Integer
        Get
            ' Counts stored values whether or not select-all is on.
            Return (Me.m_col.Count)
        End Get
    End Property

End Class
