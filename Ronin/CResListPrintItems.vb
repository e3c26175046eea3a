''' <summary>
''' Loads one restriction list: its format, its effective date, and three sorted lists of card names
''' for the forbidden, limited and semi-limited levels.
''' </summary>
Public Class CResListPrintItems
    ' CLASS CONSTANTS
    Private Const COLUMN_EFFECTIVE As String = "effective"          ' The effective date of the reslist
    Private Const COLUMN_FORMAT As String = "format"                ' The format of the reslist
    Private Const COLUMN_NAME As String = "name"                    ' The name of the card
    Private Const RELATION_RESLISTTOCARD As String = "reslist_cards_to_card"    ' The name of the relation between reslists and cards

    ' MEMBER VARIABLES
    Private m_format As String                                      ' The format of the reslist
    Private m_effective As Date                                     ' The date for effectiveness
    Private m_forbidden As ArrayList = New ArrayList()              ' List of forbidden cards
    Private m_limited As ArrayList = New ArrayList()                ' List of limited cards
    Private m_semi As ArrayList = New ArrayList()                   ' List of semi-limited cards


#Region " Public Interface "

    ''' <summary>
    ''' Instantiates a printlist based on a ReslistID
    ''' </summary>
    ''' <param name="reslistid">The ID of the reslist to load</param>
    ''' <param name="dbs">The database the reslist ID is contained in</param>
    Public Sub New(ByVal reslistid As Guid, ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase)
        ' Get the list and ensure that it was found
        Dim list() As DataRow = dbs.Tables.RestrictionList.Select("reslistid = '" + reslistid.ToString("D") + "'")
        ' If the ID matches no list or more than one, the constructor returns early. Format stays
        ' Nothing, EffectiveDate stays the default Date, and all three name lists stay empty.
        If (IsNothing(list)) Then Exit Sub
        If (list.Length <> 1) Then Exit Sub

        ' Get the format and effective dates
        m_format = CType(list(0)(COLUMN_FORMAT), String)
        m_effective = CType(list(0)(COLUMN_EFFECTIVE), Date)

        ' Get the card names (forbidden, limited, semi-limited)
        LoadCardList(dbs, reslistid, 0, m_forbidden)
        LoadCardList(dbs, reslistid, 1, m_limited)
        LoadCardList(dbs, reslistid, 2, m_semi)
    End Sub ' New

    ''' <summary>
    ''' The date the list is effective
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    Public ReadOnly Property EffectiveDate() As Date
        Get
            Return m_effective
        End Get
    End Property

    ''' <summary>
    ''' The list of forbidden card names
    ''' </summary>
    ''' <value>ArrayList</value>
    ''' <returns>ArrayList</returns>
    Public ReadOnly Property ForbiddenCards() As ArrayList
        Get
            Return m_forbidden
        End Get
    End Property

    ''' <summary>
    ''' The format of the reslist
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public ReadOnly Property Format() As String
        Get
            Return m_format
        End Get
    End Property

    ''' <summary>
    ''' The list of limited card names
    ''' </summary>
    ''' <value>ArrayList</value>
    ''' <returns>ArrayList</returns>
    Public ReadOnly Property LimitedCards() As ArrayList
        Get
            Return m_limited
        End Get
    End Property

    ''' <summary>
    ''' The list of semi-limited card names
    ''' </summary>
    ''' <value>ArrayList</value>
    ''' <returns>ArrayList</returns>
    Public ReadOnly Property SemiLimitedCards() As ArrayList
        Get
            Return m_semi
        End Get
    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Loads a card list into an array
    ''' </summary>
    ''' <param name="dbs">The database to look in</param>
    ''' <param name="reslistid">The reslistID</param>
    ''' <param name="level">The restriction level to load</param>
    ''' <param name="names">The array to load names into</param>
    Private Shared Sub LoadCardList(ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase, ByVal reslistid As Guid, _
                                    ByVal level As Integer, ByVal names As ArrayList)
        ' Get the relation between the cards and the reslist
        Dim relReslistToCards As DataRelation = dbs.Tables.RestrictionListCards.ParentRelations(RELATION_RESLISTTOCARD)
        Dim columnName As DataColumn = dbs.Tables.Card.Columns(COLUMN_NAME)

        ' Get the list of cards by level and ensure that the actual cards within it could be found
        Dim filter As String = "reslistid = '" + reslistid.ToString("D") + "' " + _
                               "and restriction = " + level.ToString()
        Dim list() As DataRow = dbs.Tables.RestrictionListCards.Select(filter)
        If (IsNothing(list) OrElse (list.Length = 0)) Then
            names.Add("<none>")
        Else
            For Each row As DataRow In list
                ' The name is read from the card row that is the parent of the restriction row
                ' through the reslist-to-card relation.
                names.Add(row.GetParentRow(relReslistToCards)(columnName))
            Next row
        End If

        ' Sort the list
        names.Sort()
    End Sub ' LoadCardList

#End Region

End Class ' CResListPrintItems
