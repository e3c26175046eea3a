' Extends the WinForms status bar with three panels: a spring-sized text panel, an owner-drawn
' panel that hosts a progress bar, and an icon panel that shows network status.
' BeginNetworkOperation and EndNetworkOperation are reference-counted per instance. The first
' Begin queues a thread-pool worker that sends progress updates back to the UI thread through
' Invoke and two delegates, and the last End signals that worker to stop. A shared counter across
' all instances keeps the bar shown while any worker is still running. SetError and ClearError
' swap the icon and tooltip, and double-clicking the bar reports the stored exception.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class CRoninStatusBar : Inherits StatusBar
#Region "Interface Events"
    ''' <summary>
    ''' Text is routed to the text panel, so assigning the bar's own Text changes what that panel
    ''' displays.
    ''' </summary>
    Public Overrides Property Text() As String
        Set(ByVal Value As String)
            Me.m_textPanel.Text = Value
        End Set
        Get
            Return Me.m_textPanel.Text
        End Get
    End Property
    ''' <summary>
    ''' Does nothing while the indicator is hidden (icon set to Nothing through IndicatorVisible =
    ''' False). Otherwise it shows either the normal-status message or the source and message of the
    ''' exception last passed to SetError.
    ''' </summary>
    Private Sub OnControlDoubleClick(ByVal sender As Object, ByVal args As EventArgs) Handles MyBase.DoubleClick
        If IsNothing(Me.m_iconPanel.Icon) Then
            Exit Sub
        End If

        If IsNothing(m_lastError) Then
            MessageBox.Show(Me.Parent, "No network problems detected", CRoninStatusBar.ERROR_TIP_NORMAL, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show(Me.Parent, "[" & m_lastError.Source & "]" & ControlChars.CrLf & ControlChars.CrLf & m_lastError.Message, "Network Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Only the owner-drawn progress panel is handled. The progress bar control is moved into that
    ''' panel's bounds, inset 2 pixels at top and bottom, on every draw, so it follows panel
    ''' resizes. For example, bounds at Y=3 with height 20 give a bar at Y=5 with height 16.
    ''' </summary>
    Private Sub OnControlDrawItem(ByVal sender As Object, ByVal args As StatusBarDrawItemEventArgs) Handles MyBase.DrawItem
        If args.Panel IsNot m_progressPanel Then
            Exit Sub
        End If

        Me.m_progressBar.Location = New Point( _
            args.Bounds.X, args.Bounds.Y + 2)
        Me.m_progressBar.Size = New Size( _
            args.Bounds.Width, args.Bounds.Height - 4)
    End Sub
#End Region
#Region "Private Members"
    ''' <summary>
    ''' PROGRESS_INCREMENT_TICK is the worker's wait in milliseconds between steps.
    ''' PROGRESS_SNAP_SLEEP is how long the filled bar stays up before it is hidden.
    ''' </summary>
    Private Const PROGRESS_INCREMENT_TICK As Integer = 40, PROGRESS_SNAP_SLEEP As Integer = 250
    Private Const ERROR_ICON_NORMAL As String = "NETHOOD.ICO", ERROR_TIP_NORMAL As String = "Network Status", _
                  ERROR_ICON_ERROR As String = "W95MBX03.ICO", _
                  ERROR_ICON_TOOLTIP As String = "Error(s) occurred.  Double-Click for more information."
    Private Const ICON_PANEL_WIDTH As Integer = 31

    Private m_lastError As Exception
    Private m_errIcon As Icon, m_stdIcon As Icon
    Private m_worker As Threading.Thread
    Private m_stopEvent, m_ackEvent As Threading.AutoResetEvent
    Private m_incProc As IncrementProgressProc, m_showProc As ShowProgressProc

    ''' <summary>
    ''' m_ref counts nested Begin calls on this instance; s_refProgress counts running progress
    ''' workers across every instance.
    ''' </summary>
    Private m_ref As Integer = 0
    Private Shared s_refProgress As Integer = 0
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Values from 0 to 100 set the bar directly. Any other value (the worker passes -1) advances
    ''' it by one and wraps to 0 after 100, giving a cycling display. For example, Value 100 with
    ''' percent -1 becomes 0.
    ''' </summary>
    Private Sub IncrementProgress(ByVal percent As Integer)
        If percent >= 0 AndAlso percent <= 100 Then
            Me.m_progressBar.Value = percent
        ElseIf Me.m_progressBar.Value < 100 Then
            Me.m_progressBar.Value += 1
        Else
            Me.m_progressBar.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, so every UI change goes through Invoke. It resets the bar to 0
    ''' and shows it, then steps it once per tick until its stop event is set. Exceptions from
    ''' Invoke are swallowed, so the loop and shutdown steps still run.
    ''' </summary>
    Private Sub ProgressThreadProc(ByVal unused As Object)
        ' This worker's own stop signal; the next Begin makes a new one for its own worker.
        Dim stopEvent As Threading.AutoResetEvent = Me.m_stopEvent
        ' Counted before the ack, so a worker that is finishing sees this one and keeps the bar.
        Threading.Interlocked.Increment(CRoninStatusBar.s_refProgress)
        ' Releases BeginNetworkOperation, which blocks on this event until the worker has captured
        ' its stop event and counted itself.
        Me.m_ackEvent.Set()
        Try
            Me.Invoke(m_incProc, New Object() {0})
            Me.Invoke(m_showProc, New Object() {True})
        Catch
        End Try
        ' WaitOne returns False on timeout, so the body runs once every 40 ms until
        ' EndNetworkOperation sets the event.
        Do While Not stopEvent.WaitOne(CRoninStatusBar.PROGRESS_INCREMENT_TICK, False)
            Try
                Me.Invoke(Me.m_incProc, New Object() {-1})
            Catch
            End Try
        Loop
        Threading.Interlocked.Decrement(CRoninStatusBar.s_refProgress)
        Try
            ' The counter is read again before each step. If another worker starts during the 250
            ' ms pause, the bar is left visible for it.
            If CRoninStatusBar.s_refProgress = 0 Then
                Me.Invoke(Me.m_incProc, New Object() {100})
            End If
            If CRoninStatusBar.s_refProgress = 0 Then
                Threading.Thread.Sleep(CRoninStatusBar.PROGRESS_SNAP_SLEEP)
            End If
            If CRoninStatusBar.s_refProgress = 0 Then
                Me.Invoke(Me.m_showProc, New Object() {False})
            End If
        Catch
        End Try
    End Sub

    Private Sub ShowProgressBar(ByVal show As Boolean)
        Me.m_progressBar.Visible = show
    End Sub
#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Only the outermost call starts a worker; nested calls just raise the count. Parent must be
    ''' set, because its cursor is changed here.
    ''' </summary>
    Public Sub BeginNetworkOperation()
        If Threading.Interlocked.Increment(Me.m_ref) > 1 Then
            Exit Sub
        End If
        Me.Parent.Cursor = Cursors.AppStarting
        Me.m_stopEvent = New Threading.AutoResetEvent(False)
        Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.ProgressThreadProc)
        ' Waiting here means a quick following End signals an event the worker already holds.
        Me.m_ackEvent.WaitOne()
    End Sub

    ''' <summary>
    ''' Returns at once when no operation is open, so extra End calls are ignored. Only the call
    ''' that brings the count to zero stops the worker and restores the cursor. For example, with
    ''' two Begins, the first End drops the count to 1 and returns; the second drops it to 0 and
    ''' stops the worker.
    ''' </summary>
    Public Sub EndNetworkOperation()
        If Me.m_ref = 0 Then
            Exit Sub
        ElseIf Threading.Interlocked.Decrement(Me.m_ref) > 0 Then
            Exit Sub
        End If

        Me.m_stopEvent.Set()
        Me.m_worker = Nothing
        Me.Parent.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Setting True restores the normal icon and clears any stored error. Setting False removes the
    ''' icon, which also turns off the double-click report. The getter reports whether any icon is
    ''' present.
    ''' </summary>
    Public Property IndicatorVisible() As Boolean
        Set(ByVal Value As Boolean)
            If Value Then
                Me.ClearError()
            Else
                Me.m_iconPanel.Icon = Nothing
            End If
        End Set
        Get
            Return Not IsNothing(Me.m_iconPanel.Icon)
        End Get
    End Property

    Public Sub ClearError()
        Me.m_iconPanel.Icon = Me.m_stdIcon
        Me.m_iconPanel.ToolTipText = CRoninStatusBar.ERROR_TIP_NORMAL
        Me.m_lastError = Nothing
    End Sub
    ''' <summary>
    ''' Keeps the exception for the double-click dialog and shows the error icon and tooltip until
    ''' ClearError is called.
    ''' </summary>
    Public Sub SetError(ByVal ex As Exception)
        Me.m_lastError = ex
        Me.m_iconPanel.Icon = Me.m_errIcon
        Me.m_iconPanel.ToolTipText = CRoninStatusBar.ERROR_ICON_TOOLTIP
    End Sub
#End Region
#Region "Instance Management"
    ''' <summary>
    ''' Used with Control.Invoke so the worker's calls run on the UI thread.
    ''' </summary>
    Private Delegate Sub IncrementProgressProc(ByVal percent As Integer)
    Private Delegate Sub ShowProgressProc(ByVal show As Boolean)
    Public Sub New()
        MyBase.New()
        Me.m_textPanel = New StatusBarPanel()
        Me.m_iconPanel = New StatusBarPanel()
        Me.m_progressPanel = New StatusBarPanel()
        Me.m_progressBar = New ProgressBar()

        Me.m_incProc = New IncrementProgressProc(AddressOf Me.IncrementProgress)
        Me.m_showProc = New ShowProgressProc(AddressOf Me.ShowProgressBar)
        Me.m_stopEvent = New Threading.AutoResetEvent(False)
        Me.m_ackEvent = New Threading.AutoResetEvent(False)

        ' Icons are read from resources embedded with this type. If loading fails they stay
        ' Nothing and the icon panel shows no icon.
        Try
            Me.m_errIcon = New Icon(Me.GetType(), CRoninStatusBar.ERROR_ICON_ERROR)
            Me.m_stdIcon = New Icon(Me.GetType(), CRoninStatusBar.ERROR_ICON_NORMAL)
        Catch
        End Try
        Me.ShowPanels = True

        Me.m_textPanel.Alignment = HorizontalAlignment.Left
        Me.m_textPanel.AutoSize = StatusBarPanelAutoSize.Spring
        Me.m_textPanel.BorderStyle = StatusBarPanelBorderStyle.None
        Me.m_textPanel.Style = StatusBarPanelStyle.Text
        ' Initial width only; Spring autosize lets this panel fill the space left by the
        ' fixed-width panels.
        Me.m_textPanel.Width = 700

        Me.m_progressPanel.Alignment = HorizontalAlignment.Right
        Me.m_progressPanel.AutoSize = StatusBarPanelAutoSize.None
        Me.m_progressPanel.BorderStyle = StatusBarPanelBorderStyle.None
        ' OwnerDraw makes the bar raise DrawItem for this panel, which is where the progress bar
        ' is positioned.
        Me.m_progressPanel.Style = StatusBarPanelStyle.OwnerDraw
        Me.m_progressPanel.Width = 125

        Me.m_iconPanel.Alignment = HorizontalAlignment.Right
        Me.m_iconPanel.AutoSize = StatusBarPanelAutoSize.None
        Me.m_iconPanel.BorderStyle = StatusBarPanelBorderStyle.None
        Me.m_iconPanel.Icon = Me.m_stdIcon
        Me.m_iconPanel.ToolTipText = CRoninStatusBar.ERROR_TIP_NORMAL
        Me.m_iconPanel.Width = ICON_PANEL_WIDTH

        ' The order of addition sets the left-to-right order: text, progress, icon.
        Me.Panels.Add(Me.m_textPanel)
        Me.Panels.Add(Me.m_progressPanel)
        Me.Panels.Add(Me.m_iconPanel)

        Me.m_progressBar.Minimum = 0
        Me.m_progressBar.Maximum = 100
        Me.m_progressBar.Step = 5
        Me.m_progressBar.Value = 0
        ' Hidden until a worker shows it. It is added as a child control so it can sit over the
        ' owner-drawn panel.
        Me.m_progressBar.Visible = False
        Me.Controls.Add(Me.m_progressBar)
    End Sub
#End Region
#Region "Private Members"
    Private WithEvents m_textPanel As StatusBarPanel
    Private WithEvents m_progressPanel As StatusBarPanel
    Private WithEvents m_progressBar As ProgressBar
    Private WithEvents m_iconPanel As StatusBarPanel
#End Region
End Class
