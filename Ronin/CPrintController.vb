''' <summary>
''' CPrintController class provides progress feedback to the screen
''' while a printing job is active.
''' </summary>
Public Class CPrintController
    Inherits System.Windows.Forms.Form

    Private WithEvents m_pc As PrintControllerWithEvent = New PrintControllerWithEvent
    Private m_doc As System.Drawing.Printing.PrintDocument
    Private m_ex As Exception

    Public Sub New(ByVal doc As System.Drawing.Printing.PrintDocument)
        MyBase.New()
        InitializeComponent()
        m_doc = doc
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal args As System.EventArgs) Handles MyBase.Load
        m_oneShot.Enabled = True
    End Sub

    ''' <summary>
    ''' Printing starts from the timer so the dialog is shown before the job begins; disabling the
    ''' timer first makes this run only once.
    ''' </summary>
    Private Sub OnOneShotTimer(ByVal sender As Object, ByVal args As System.EventArgs) Handles m_oneShot.Tick
        m_oneShot.Enabled = False

        Dim thread As System.Threading.Thread = New System.Threading.Thread(AddressOf PrintThread)

        'Initialize print thread
        thread.IsBackground = True
        thread.Priority = System.Threading.ThreadPriority.BelowNormal

        'Start asynchronous worker thread
        thread.Start()
        ' Polling Join with DoEvents keeps the dialog painting and handling messages until the
        ' print thread ends.
        While Not thread.Join(10)
            Windows.Forms.Application.DoEvents()
        End While

        ' m_ex is written only by the print thread and is read here after that thread has
        ' finished.
        If (Not IsNothing(m_ex)) Then
            CGlobals.StandardError(Me, "Print Error", "The document could not be printed", m_ex)
            DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            DialogResult = Windows.Forms.DialogResult.OK
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Raised on the print thread; the page is shown from the UI thread, which pumps while it waits.
    ''' </summary>
    Private Sub OnPageChange(ByVal page As Integer) Handles m_pc.PageNumberChange
        If InvokeRequired Then
            Invoke(New Action(Of Integer)(AddressOf OnPageChange), page)
            Return
        End If
        m_pageNumber.Text = "Page " & page.ToString
        Refresh()
    End Sub

    Private Sub PrintThread()
        ' Swapping in this controller lets pages be counted as they start.
        m_doc.PrintController = m_pc

        Try
            m_doc.Print()
        Catch ex As Exception
            m_ex = ex
        End Try
    End Sub

    'PrintControllerWithEvent class creates a PrintController which exposes
    'a simple event mechanism for monitoring page progress
    Private Class PrintControllerWithEvent
        Inherits System.Drawing.Printing.StandardPrintController
        Public Event PageNumberChange(ByVal page As Integer)
        Private m_page As Integer = 0

        Public Overrides Function OnStartPage(ByVal doc As System.Drawing.Printing.PrintDocument, ByVal args As System.Drawing.Printing.PrintPageEventArgs) As System.Drawing.Graphics
            ' The count is never reset, so the first page reports 1.
            m_page += 1

            RaiseEvent PageNumberChange(m_page)

            Dim g As System.Drawing.Graphics = MyBase.OnStartPage(doc, args)
            ' Mono's printer graphics (libgdiplus on Unix) places and sizes text in points but lines
            ' in hundredths of an inch: drawing in points scaled by 72/100 puts both where the
            ' documents measured them.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                g.PageUnit = System.Drawing.GraphicsUnit.Point
                g.Transform = New System.Drawing.Drawing2D.Matrix(0.72F, 0, 0, 0.72F, 0, 0)
            End If
            Return g
        End Function
    End Class
End Class
