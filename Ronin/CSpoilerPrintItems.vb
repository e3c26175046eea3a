''' <summary>
''' Builds the sorted list of card prints in one series from the card database. The constructor
''' finds the series row by id, keeps its code and description, follows the print_to_series relation
''' to the series' print rows and turns each print id into a CSpoilerPrintItem through FromPrintID.
''' FromPrintID reads the print row and, through print_to_card, the card's name, stat line, text and
''' passcode. The items are then sorted by their number text. A series not found exactly once leaves
''' Code and Description Nothing, and a series without prints leaves Items empty.
''' </summary>
Public Class CSpoilerPrintItems
#Region "Constructor"
    Public Sub New(ByVal seriesid As System.Guid, ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase)
        Dim columnPrintID As DataColumn
        Dim drInfo As DataRow()
        Dim drVersions As DataRow()
        Dim drVersion As DataRow
        Dim guidPrintID As Guid

        columnPrintID = dbs.Tables.Print.Columns(COLUMN_PRINTID)

        ' The Guid is written in "D" form (hyphenated digits) and quoted so the filter can compare
        ' it with the seriesid column.
        drInfo = dbs.Tables.Series.Select("seriesid = '" & seriesid.ToString("D") & "'")
        If (IsNothing(drInfo)) Then Return
        ' Zero or several matching series rows end construction here, so Code and Description stay
        ' Nothing and Items stays empty.
        If (drInfo.Length <> 1) Then Return
        m_code = CType(drInfo(0)(COLUMN_CODE), String)
        m_desc = CType(drInfo(0)(COLUMN_DESCRIPTION), String)

        ' Find all of the prints.
        drVersions = drInfo(0).GetChildRows(RELATION_PRINTTOSERIES)
        If (IsNothing(drVersions) = True) Then Return
        If (drVersions.Length = 0) Then Return

        ' Enumerate the items and add them to the GUID list.
        For Each drVersion In drVersions
            ' The column object comes from the Print table, so it only indexes rows that belong to
            ' that table; the relation's child rows are expected to be print rows.
            guidPrintID = CType(drVersion(columnPrintID), Guid)
            ' FromPrintID always returns an item, so every child row adds exactly one entry, even
            ' if the lookup fills nothing in.
            m_items.Add(CSpoilerPrintItem.FromPrintID(dbs, guidPrintID))
        Next drVersion

        ' Sort the items.
        m_items.Sort()
    End Sub
#End Region

#Region "Constants"
    Private Const COLUMN_CODE As String = "code"
    Private Const COLUMN_DESCRIPTION As String = "description"
    Private Const COLUMN_PRINTID As String = "printid"
    Private Const RELATION_PRINTTOSERIES As String = "print_to_series"
#End Region

#Region "Interface"
    Public ReadOnly Property Code() As String
        Get
            Return (m_code)
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return (m_desc)
        End Get
    End Property

    ''' <summary>
    ''' The list itself is returned, not a copy, and the print document reads it by position.
    ''' </summary>
    Public ReadOnly Property Items() As ArrayList
        Get
            Return (m_items)
        End Get
    End Property
#End Region

#Region "Private Members"
    Private m_code As String
    Private m_desc As String
    Private m_items As New ArrayList
#End Region
End Class

Public Class CSpoilerPrintItem
    Implements IComparable

#Region "Interface"
    ''' <summary>
    ''' Only the first matching print row is used; with no match the item keeps empty Guids and
    ''' Nothing strings.
    ''' </summary>
    Public Shared Function FromPrintID(ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase, ByVal printid As Guid) As CSpoilerPrintItem
        Dim drInfo As DataRow()
        Dim drParent As DataRow
        Dim item As New CSpoilerPrintItem

        drInfo = dbs.Tables.Print.Select("printid = '" & printid.ToString("D") & "'")
        If (drInfo.Length > 0) Then
            item.CardID = CType(drInfo(0)(COLUMN_CARDID), Guid)
            item.PrintID = CType(drInfo(0)(COLUMN_PRINTID), Guid)
            item.Number = CType(drInfo(0)(COLUMN_FULLNUMBER), String)
            item.Print = CType(drInfo(0)(COLUMN_PRINT), String)

            drParent = drInfo(0).GetParentRow(RELATION_PRINTTOCARD)
            ' Card fields are filled only when the print_to_card parent row exists; otherwise
            ' name, stats, text and passcode stay Nothing.
            If (IsNothing(drParent) = False) Then
                item.Name = CType(drParent(COLUMN_NAME), String)
                item.Stats = CCardStats.GetStatLine(drParent)
                item.Text = CType(drParent(COLUMN_TEXT), String)
                item.Passcode = CType(drParent(COLUMN_PASSCODE), String)
            End If
        End If

        Return (item)
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Nothing fails the TypeOf test too, so comparing with Nothing throws ArgumentException.
        If (TypeOf obj Is CSpoilerPrintItem = False) Then Throw New ArgumentException
        Dim other As CSpoilerPrintItem = CType(obj, CSpoilerPrintItem)
        ' Only Number is compared, so two prints with the same number compare as equal and their
        ' order after sorting is not fixed.
        Return (Me.m_number.CompareTo(other.m_number))
    End Function

    Public Property CardID() As Guid
        Get
            Return (m_cardid)
        End Get
        Set(ByVal Value As Guid)
            m_cardid = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return (m_name)
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property

    Public Property Number() As String
        Get
            Return (m_number)
        End Get
        Set(ByVal Value As String)
            m_number = Value
        End Set
    End Property

    Public Property Passcode() As String
        Get
            Return (m_passcode)
        End Get
        Set(ByVal Value As String)
            m_passcode = Value
        End Set
    End Property

    Public Property [Print]() As String
        Get
            Return (m_print)
        End Get
        Set(ByVal Value As String)
            m_print = Value
        End Set
    End Property

    Public Property PrintID() As Guid
        Get
            Return (m_printid)
        End Get
        Set(ByVal Value As Guid)
            m_printid = Value
        End Set
    End Property

    Public Property Stats() As String
        Get
            Return (Me.m_stats)
        End Get
        Set(ByVal Value As String)
            Me.m_stats = Value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return (m_text)
        End Get
        Set(ByVal Value As String)
            m_text = Value
        End Set
    End Property
#End Region

#Region "Constants"
    Private Const COLUMN_CARDID As String = "cardid"
    Private Const COLUMN_FULLNUMBER As String = "fullNumber"
    Private Const COLUMN_NAME As String = "name"
    Private Const COLUMN_PASSCODE As String = "passcode"
    Private Const COLUMN_PRINT As String = "print"
    Private Const COLUMN_PRINTID As String = "printid"
    Private Const COLUMN_TEXT As String = "text"
    Private Const RELATION_PRINTTOCARD As String = "print_to_card"
#End Region

#Region "Private Members"
    Private m_cardid As Guid
    Private m_printid As Guid
    Private m_name As String
    Private m_number As String
    Private m_print As String
    Private m_stats As String
    Private m_text As String
    Private m_passcode As String
#End Region
End Class
