''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CCardFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Allows setting filters on card search.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CCardFilters
    Inherits CDbFilterBase

    ''' <summary>
    ''' Each of these flags is true when that card type is included in results. When all three are
    ''' true, no type condition is written at all.
    ''' </summary>
    Private m_monsters As Boolean
    Private m_spells As Boolean
    Private m_traps As Boolean
    ''' <summary>
    ''' An empty string means no name condition is added. The constructor starts it empty.
    ''' </summary>
    Private m_nameContains As String
    Private m_textContains As String

    ''' <summary>
    ''' Builds a SQL WHERE fragment. Each active condition is appended with a trailing " and ", then
    ''' the last " and " (5 characters) is cut off and the result is wrapped in parentheses.
    ''' Example: Monsters and Traps on, Spells off, name "Dark" gives "((type in('Monster', 'Trap'))
    ''' and (name like '%Dark%'))".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strRet As String = String.Empty

        ' Monster, Spell, Trap
        If Not m_monsters OrElse Not m_spells OrElse Not m_traps Then
            ' With every type switched off, the "type is null" test stands in for an empty list.
            If Not m_monsters AndAlso _
                Not m_spells AndAlso _
                Not m_traps Then

                '' All the card types have been turned off, so user
                '' must not want to see anything
                strRet += "(type is null) and "

            Else

                ' At least one flag is true in this branch, so the list below always gets at least
                ' one entry before its trailing ", " is cut.
                Dim typeFilter As String = "(type in("

                '' Some card types are set to not show - figure out what
                '' we do need to add to the filter
                If m_monsters Then typeFilter += "'Monster', "
                If m_spells Then typeFilter += "'Spell', "
                If m_traps Then typeFilter += "'Trap', "

                ' Cutting two characters removes the last ", ", and the two closing parentheses
                ' finish the IN list and the group.
                strRet += (typeFilter.Substring(0, (typeFilter.Length - 2)) + ")) and ")
            End If
        End If

        ' Single quotes are doubled so the user's text stays inside the quoted LIKE pattern.
        If (m_nameContains.Length > 0) Then strRet += ("(name like '%" + Replace(Me.m_nameContains, "'", "''") + "%') and ")
        If (m_textContains.Length > 0) Then strRet += ("(text like '%" + Replace(m_textContains, "'", "''") + "%') and ")

        ' An empty result means "no filter", so callers can skip this fragment when joining.
        If strRet.Length = 0 Then Return strRet

        Return "(" + strRet.Substring(0, (strRet.Length - 5)) + ")"
    End Function

    ''' <summary>
    ''' With all types on and no text, ToString returns an empty string.
    ''' </summary>
    Public Sub New()
        m_monsters = True
        m_spells = True
        m_traps = True
        m_nameContains = String.Empty
        m_textContains = String.Empty
    End Sub

    Public Property Monsters() As Boolean
        Get
            Return Me.m_monsters
        End Get
        Set(ByVal Value As Boolean)
            ' The event is raised only when the value actually changes.
            If Value = Me.m_monsters Then Exit Property
            Me.m_monsters = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property NameContains() As String
        Get
            Return Me.m_nameContains
        End Get
        Set(ByVal Value As String)
            ' The comparison ignores case, so changing only the case is dropped: "dark" to "Dark"
            ' keeps "dark" and raises no event.
            If String.Compare(Value, Me.m_nameContains, True) = 0 Then Exit Property
            Me.m_nameContains = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property Spells() As Boolean
        Get
            Return Me.m_spells
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_spells Then Exit Property
            Me.m_spells = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property TextContains() As String
        Get
            Return Me.m_textContains
        End Get
        Set(ByVal Value As String)
            If String.Compare(Value, Me.m_textContains, True) = 0 Then Exit Property
            Me.m_textContains = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property Traps() As Boolean
        Get
            Return Me.m_traps
        End Get
        Set(ByVal Value As Boolean)
            If Value = Me.m_traps Then Exit Property
            Me.m_traps = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

End Class
