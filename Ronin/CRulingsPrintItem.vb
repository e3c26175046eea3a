''' <summary>
''' Holds the cards to print as a name-sorted list that printing drains from the front, along with
''' the per-card record: identity, name, stats line, text and a queue of rulings. FromCardID fills
''' an item from the card table and an optional rulings list. Add inserts the item and re-sorts
''' through CompareTo. The print document then calls Pop until it returns Nothing, and dequeues each
''' item's rulings as they are printed.
''' </summary>
Public Class CRulingsPrintItems : Implements IEnumerable
    ' private members
    Private m_items As ArrayList

    Public Sub New()
        m_items = New ArrayList
        Return
    End Sub
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_items.GetEnumerator
    End Function

    Public Sub Add(ByVal item As CRulingsPrintItem, Optional ByVal sort As Boolean = True)
        ' Contains judges repeats with Equals, not CompareTo. Two items with equal names are
        ' therefore not treated as duplicates by this check.
        If m_items.Contains(item) Then Exit Sub

        m_items.Add(item)
        ' Passing sort as False lets a caller add many items and then call Sort once.
        If sort Then m_items.Sort()
        Return
    End Sub
    ''' <summary>
    ''' Removes and returns the first item in the current order. An empty list yields Nothing, which
    ''' is what ends the print loops.
    ''' </summary>
    Public Function Pop() As CRulingsPrintItem
        Dim item As CRulingsPrintItem

        If m_items.Count = 0 Then Return Nothing
        item = m_items.Item(0)
        m_items.RemoveAt(0)

        Return item
    End Function

    Public Sub Sort()
        m_items.Sort()
        Return
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_items.Count
        End Get
    End Property
End Class

Public Class CRulingsPrintItem : Implements IComparable
    ' constants
    Private Const COLUMN_NAME As String = "name"
    Private Const COLUMN_TEXT As String = "text"

    ' properties
    Private m_cardid As Guid
    Private m_name As String
    Private m_stats As String
    Private m_text As String
    Private m_rulings As Queue

    ' constructor
    Public Sub New()
        m_rulings = New Queue

        Return
    End Sub

    ' member functions
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim item As CRulingsPrintItem

        ' Anything that is not an item, Nothing included, throws, so Sort succeeds only when the
        ' list holds items alone.
        If Not (TypeOf (obj) Is CRulingsPrintItem) Then Throw New ArgumentException
        item = obj

        ' Uses a culture-sensitive comparison of names; a Name left Nothing sorts first.
        Return String.Compare(m_name, item.m_name)
    End Function

    ' static member functions
    Public Overloads Shared Function FromCardID(ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase, _
                                                ByVal cardid As Guid, _
                                                Optional ByVal rulings As ArrayList = Nothing) As CRulingsPrintItem
        Dim item As CRulingsPrintItem = New CRulingsPrintItem
        Dim row() As DataRow
        Dim s As String

        item.CardID = cardid
        ' The GUID goes into a DataTable filter expression in its hyphenated "D" form, inside
        ' quotes.
        row = dbs.Tables.Card.Select("cardid = '" & cardid.ToString("D") & "'")
        ' With no matching row, Name, Text and Stats stay Nothing, and the item still carries its
        ' ID and any rulings.
        If row.Length > 0 Then
            item.Name = row(0).Item(COLUMN_NAME)
            item.Text = row(0).Item(COLUMN_TEXT)
            item.Stats = CCardStats.GetStatLine(row(0))
        End If

        If Not IsNothing(rulings) Then
            ' Rulings are queued in list order, which is the order in which they print.
            For Each s In rulings
                item.RulingsQueue.Enqueue(s)
            Next
        End If

        Return item
    End Function

    ' properties
    Public Property CardID() As Guid
        Get
            Return m_cardid
        End Get
        Set(ByVal Value As Guid)
            m_cardid = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live queue, so printing empties it on this item.
    ''' </summary>
    Public ReadOnly Property RulingsQueue() As Queue
        Get
            Return m_rulings
        End Get
    End Property
    Public Property Stats() As String
        Get
            Return m_stats
        End Get
        Set(ByVal Value As String)
            m_stats = Value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return m_text
        End Get
        Set(ByVal Value As String)
            m_text = Value
        End Set
    End Property
End Class
