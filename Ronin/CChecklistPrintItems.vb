''' <summary>
''' Loads one series and all its prints as checklist items, sorted by full card number.
''' </summary>
Public Class CChecklistPrintItems
    ' CLASS CONSTANTS
    Private Const COLUMN_CODE As String = "code"                    ' The code of the series
    Private Const COLUMN_DESCRIPTION As String = "description"      ' The description of the series
    Private Const COLUMN_PRINTID As String = "printid"              ' The Print ID of the print
    Private Const RELATION_PRINTTOSERIES As String = "print_to_series"  ' Prints related to series

    ' MEMBER VARIABLES
    Private m_code As String                                        ' Series code
    Private m_desc As String                                        ' Series description
    Private m_items As ArrayList = New ArrayList()                  ' List of print items


#Region " Public Interface "

    ''' <summary>
    ''' Instantiates a printlist based on a series ID
    ''' </summary>
    ''' <param name="seriesid">The ID of the series to load</param>
    ''' <param name="dbs">The database the series ID is contained in</param>
    Public Sub New(ByVal seriesid As Guid, ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase)
        Dim columnPrintID As DataColumn = dbs.Tables.Print.Columns(COLUMN_PRINTID)
        Dim rowPrintID As Guid

        ' Get the list and ensure that it was found
        Dim rowsSeries() As DataRow = dbs.Tables.Series.Select("seriesid = '" + seriesid.ToString("D") + "'")
        ' If the ID matches no series or more than one, the constructor returns early. Code and
        ' Description stay Nothing and Items stays empty.
        If (IsNothing(rowsSeries)) Then Exit Sub
        If (rowsSeries.Length <> 1) Then Exit Sub

        ' Get the code and descriptions
        m_code = CType(rowsSeries(0)(COLUMN_CODE), String)
        m_desc = CType(rowsSeries(0)(COLUMN_DESCRIPTION), String)

        ' Get all prints of the series
        Dim rowsPrint() As DataRow = rowsSeries(0).GetChildRows(RELATION_PRINTTOSERIES)
        If (Not IsNothing(rowsPrint)) Then
            ' A series without prints leaves Items empty, so the checklist page loop draws no card
            ' sections.
            If (rowsPrint.Length() = 0) Then
                Exit Sub
            End If

            For Each row As DataRow In rowsPrint
                rowPrintID = CType(row(columnPrintID), Guid)
                m_items.Add(CChecklistPrintItem.FromPrintID(dbs, rowPrintID))
            Next row

            ' Sort
            m_items.Sort()
        End If
    End Sub ' New

    ''' <summary>
    ''' The code of the series
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public ReadOnly Property Code() As String
        Get
            Return m_code
        End Get
    End Property

    ''' <summary>
    ''' The description of the series
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public ReadOnly Property Description() As String
        Get
            Return m_desc
        End Get
    End Property

    ''' <summary>
    ''' The items in the object
    ''' </summary>
    ''' <value>ArrayList</value>
    ''' <returns>ArrayList</returns>
    Public ReadOnly Property Items() As ArrayList
        Get
            Return m_items
        End Get
    End Property

#End Region

End Class ' CChecklistPrintItems
