''' <summary>
''' One print of a card within a series, holding its IDs, full number, print code, card name and
''' short stat line. Items compare by full number so that a list of them can be sorted.
''' </summary>
Public Class CChecklistPrintItem
    Implements IComparable

    ' CLASS CONSTANTS
    Private Const COLUMN_CARDID As String = "cardid"
    Private Const COLUMN_FULLNUMBER As String = "fullNumber"
    Private Const COLUMN_NAME As String = "name"
    Private Const COLUMN_PRINT As String = "print"
    Private Const COLUMN_PRINTID As String = "printid"
    Private Const RELATION_PRINTTOCARD As String = "print_to_card"

    ' MEMBER VARIABLES
    Private m_cardid As Guid
    Private m_printid As Guid
    Private m_name As String
    Private m_number As String
    Private m_print As String
    Private m_stats As String


#Region " Public Interface "

    ''' <summary>
    ''' Loads a CChecklistPrintItem based on a print ID
    ''' </summary>
    ''' <param name="dbs">The database the print is contained in</param>
    ''' <param name="printid">The ID of the print to load</param>
    ''' <returns>The loaded item</returns>
    Public Shared Function FromPrintID(ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase, ByVal printid As Guid) As CChecklistPrintItem
        Dim item As CChecklistPrintItem = New CChecklistPrintItem()

        ' Get the print information
        Dim arrPrint() As DataRow = dbs.Tables.Print.Select("printid = '" + printid.ToString("D") + "'")
        ' An unknown print ID still returns an item rather than Nothing. Its GUIDs are left empty
        ' and its strings are left as Nothing.
        If (arrPrint.Length > 0) Then
            ' Get the id's
            item.CardID = CType(arrPrint(0)(COLUMN_CARDID), Guid)
            item.PrintID = CType(arrPrint(0)(COLUMN_PRINTID), Guid)

            ' Card stuff
            item.Number = CType(arrPrint(0)(COLUMN_FULLNUMBER), String)
            item.Print = CType(arrPrint(0)(COLUMN_PRINT), String)

            ' Get the card row
            Dim rowCard As DataRow = arrPrint(0).GetParentRow(RELATION_PRINTTOCARD)
            ' If the print has no parent card row, Name and Stats stay Nothing while the print's
            ' own fields are still filled.
            If (Not IsNothing(rowCard)) Then
                ' Get the card information
                item.Name = CType(rowCard(COLUMN_NAME), String)
                item.Stats = CCardStats.GetMiniStatLine(rowCard)
            End If
        End If

        Return item
    End Function ' FromPrintID

    ''' <summary>
    ''' IComparable interface
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Comparing with Nothing or with any other type throws ArgumentException rather than
        ' ordering the value first or last.
        If Not (TypeOf (obj) Is CChecklistPrintItem) Then Throw New ArgumentException()

        With CType(obj, CChecklistPrintItem)
            ' The order is text order, not numeric, so "SER-10" sorts before "SER-9". If this
            ' item's Number is Nothing, this line throws NullReferenceException during Sort.
            Return m_number.CompareTo(.m_number)
        End With
    End Function ' CompareTo

    ''' <summary>
    ''' Card's ID
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>Guid</returns>
    Public Property CardID() As Guid
        Get
            Return m_cardid
        End Get
        Set(ByVal Value As Guid)
            m_cardid = Value
        End Set
    End Property ' CardID

    ''' <summary>
    ''' Card's name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Name() As String
        Get
            Return m_name
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property ' Name

    ''' <summary>
    ''' Card's code number
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Number() As String
        Get
            Return m_number
        End Get
        Set(ByVal Value As String)
            m_number = Value
        End Set
    End Property ' Number

    ''' <summary>
    ''' Card's print code
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Print() As String
        Get
            Return m_print
        End Get
        Set(ByVal Value As String)
            m_print = Value
        End Set
    End Property ' Print

    ''' <summary>
    ''' Card's print ID
    ''' </summary>
    ''' <value>Guid</value>
    ''' <returns>Guid</returns>
    Public Property PrintID() As Guid
        Get
            Return m_printid
        End Get
        Set(ByVal Value As Guid)
            m_printid = Value
        End Set
    End Property ' PrintID

    ''' <summary>
    ''' Card's stat display
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Stats() As String
        Get
            Return m_stats
        End Get
        Set(ByVal Value As String)
            m_stats = Value
        End Set
    End Property ' Stats

#End Region

End Class ' CChecklistPrintItem
