' Shows download progress for a rulings batch: loading sets the bar's maximum to the batch count
' and starts a one-shot timer, whose tick runs the whole download, uses its result as the dialog
' result and closes. Batch events update the card name and advance the bar.
Imports ZalreNo.Application.Databases.Yugioh
Imports ZalreNo.Application.Controls

Public Class CRulingsBatchDownload 
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Public Sub New(ByVal batch As CRulingsBatch, ByVal dbs As CDatabase)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		
		Me.m_batch = batch
		Me.m_dbs = dbs
	End Sub

#End Region

	'
	' MEMBER VARIABLES
	'

	' *** DATABASE MEMBERS *** '

	' database
	Private m_dbs As CDatabase

	' batch
	Private WithEvents m_batch As CRulingsBatch

	' ******************************************** '

	'
	' EVENTS
	'

	Private Sub OnDownloadBegin( _
		ByVal cardName As String _
		) Handles m_batch.BeginDownload

		m_cardName.Text = cardName
		Me.Refresh()

	End Sub

	Private Sub OnDownloadEnd( _
		ByVal cardName As String _
		) Handles m_batch.EndDownload

		' Caps the bar at its maximum, since setting Value above Maximum throws.
		If m_progress.Value < m_progress.Maximum Then
			m_progress.Value = m_progress.Value + 1
		End If
		Me.Refresh()

	End Sub

	Private Sub OnFormLoad( _
		ByVal sender As Object, _
		ByVal args As System.EventArgs _
		) Handles MyBase.Load

		m_progress.Maximum = m_batch.Count
		' Deferring the download to a timer lets the form appear before the blocking download
		' starts.
		m_oneShot.Enabled = True

	End Sub

	Private Sub OnOneShotTimer( _
		ByVal sender As Object, _
		ByVal args As System.EventArgs _
		) Handles m_oneShot.Tick

		' Disabled first so the tick runs the download only once.
		m_oneShot.Enabled = False
		Me.DialogResult = m_batch.DownloadAll(Me, m_dbs)
		System.Threading.Thread.Sleep(250)
		Me.Close()

	End Sub

End Class
