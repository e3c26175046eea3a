Imports ZalreNo.Application
Imports ZalreNo.Application.Databases
Imports ZalreNo.Application.Databases.Yugioh

''
'' CRulingsCollection 
''
Public Class CRulingsCollection
    Implements IEnumerable

    '' Key is cardid, value is *list* values.
    Private m_col As Hashtable = New Hashtable

    ''
    '' CRulingsCollection ctor 
    '' Arg dbs - Database
    '' Arg rulings - rulings.
    ''
    Public Sub New(ByVal dbs As CDatabase, ByVal rulings() As brinonex.webservices.yugioh.eltanor.Ruling)
        ' A missing or empty array leaves the collection empty.
        If IsNothing(rulings) Then
            Return

        End If

        If rulings.Length = 0 Then
            Return

        End If

        Dim cardid As Guid
        Dim ruling As brinonex.webservices.yugioh.eltanor.Ruling
        For Each ruling In rulings
            '' Resolve cardid.
            Try
                '' This will not throw error unless bad arg
                cardid = dbs.LookupCardID(ruling.name)

                ' Guid.Empty means the name did not resolve, and such rulings are dropped. An
                ' exception skips only that one ruling.
                If cardid.CompareTo(Guid.Empty) <> 0 Then
                    Add(cardid, ruling.ruling)

                End If

            Catch e As Exception

            End Try

        Next

    End Sub

    ''
    '' Add
    '' Arg cardid - Card id.
    '' Arg ruling - The ruling to add.
    ''
    Public Sub Add(ByVal cardid As Guid, ByVal ruling As String)

        Try
            '' Add to collection of cardid value.
            If Not m_col.Contains(cardid) Then
                m_col.Add(cardid, New ArrayList)

            End If

            CType(m_col.Item(cardid), ArrayList).Add(ruling)

        Catch e As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Yields DictionaryEntry pairs of cardid and ArrayList in Hashtable order, not input order.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_col.GetEnumerator()

    End Function

End Class
