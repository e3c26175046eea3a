''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CSeriesCodeFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Card series code filters - provides ability to set options for what code
'''     we should use in searches - the assumption is that that the string 
'''     collection that is used for filtering will always receive codes that are
'''     unique
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CSeriesCodeFilters
    Inherits CDbFilterBase
    Implements IEnumerable

    Private Const SERIESID_NULL As String = "(seriesid is null)"

    '' Collection used to store serial numbers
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
        Return (DirectCast(Me.m_col, IEnumerable).GetEnumerator())
    End Function

#End Region 'IEnumerable

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Constructor
    ''' </summary>
    ''' <param name="convUpper"></param>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Public Sub New(Optional ByVal convUpper As Boolean = False)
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
        Dim value As String
        Dim i As Integer

        '' Make sure the user is seeing only what they've selected
        Me.m_selectAll = False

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
        Dim value As String
        Dim i As Int32

        '' Make sure the user is seeing only what they've selected
        Me.m_selectAll = False

        '' Remove everything from the collection
        Me.m_col.Clear()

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

        '' Make sure to deal with the simple case of select all
        If Me.m_selectAll Then Return String.Empty

        '' Also to deal with the case of no value
        If Me.m_col.Count < 1 Then Return SERIESID_NULL

        '' Everything else deals with some number of values selected
        strRet = String.Empty
        strE = Me.m_col.GetEnumerator()
        Do While strE.MoveNext()
            strVal = strE.Current()
            strRet += ("'" + Replace(strVal, "'", "''") + "', ")
        Loop

        Return ("(code in(" + strRet.Substring(0, (strRet.Length - 2)) + "))")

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
            Return Me.m_selectAll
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
            Return Me.m_col.Count
        End Get
    End Property

End Class
