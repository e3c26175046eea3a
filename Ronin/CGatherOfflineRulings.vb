''' <summary>
''' Fills the rulings of each queued card from the offline rulings file, showing its progress, and
''' ends with OK.
''' </summary>
Public Class CGatherOfflineRulings
	Inherits System.Windows.Forms.Form

	Public Sub New(ByVal queue As CRulingsPrintItems)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		Me.m_queue = queue
	End Sub

	' the cards to print
	Private m_queue As CRulingsPrintItems

	Private Sub OnFormLoad( _
		ByVal sender As Object, _
		ByVal args As System.EventArgs _
		) Handles MyBase.Load

		m_progress.Maximum = m_queue.Count
		m_oneShot.Enabled = True

	End Sub

	Private Sub OnOneShotTimer( _
		ByVal sender As Object, _
		ByVal args As System.EventArgs _
		) Handles m_oneShot.Tick

		Dim item As CRulingsPrintItem
		Dim ruling As String

		' Disabled first so the tick fires only once
		m_oneShot.Enabled = False

		For Each item In m_queue
			m_cardName.Text = item.Name
			Me.Refresh()

			For Each ruling In CGlobals.Rulings.GetRulings(item.CardID)
				item.RulingsQueue.Enqueue(ruling)
			Next

			m_progress.Value += 1
		Next

		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()

	End Sub

End Class
