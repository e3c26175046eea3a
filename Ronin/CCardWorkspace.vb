Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Text

Imports brinonex.webservices.yugioh

''' <summary>
''' Panel that shows one card and its rulings. It reads card rows from the bound database and
''' receives rulings through the IWebRequestHandler callbacks.
''' </summary>
Public Class CCardWorkspace
  Inherits ZalreNo.Application.Controls.TransparentUserControl
  Implements IDataBound
  Implements INetworkedControl
  Implements brinonex.webservices.yugioh.IWebRequestHandler

#Region "Constants"
  Private Const COLUMN_CARDID     As String     = "cardid"
  Private Const COLUMN_NAME       As String     = "name"
  Private Const COLUMN_TEXT       As String     = "text"
  ''' <summary>
  ''' Upper limit in pixels for the card text block; longer text is cut at this height, and the
  ''' rulings panel fills the space left below it.
  ''' </summary>
  Private Const MAX_TEXT_HEIGHT   As Integer    = 96
  ''' <summary>
  ''' {0} is the card name. The leading space separates the sentence from the bullet put in front of
  ''' it.
  ''' </summary>
  Private Const NO_ONLINE_RULINGS As String     = " There are no published rulings for ""{0}""."
  Private Const NO_OFFLINE_RULINGS As String    = " There are no stored offline rulings for ""{0}""."
  Private Const RULINGS_DOWNLOAD  As String     = "Downloading..."
  Private Const RULINGS_ERROR    As String      = "Error(s) occurred during download."
  Private Const RULINGS_BADDATA  As String      = "The data type returned from the web services was not of the correct type."
#End Region

  ' objects for the managed database connection
  Private m_dbs                 As ZalreNo.Application.Databases.Yugioh.CDatabase
  Private m_bound               As Boolean                 = False
  Private m_dcCardId            As DataColumn
  Private m_dcCardName          As DataColumn
  Private m_dcCardText          As DataColumn

  ' information about the card last selected
  Private m_cardName            As String
  ''' <summary>
  ''' Guid.Empty means no card is selected; the copy handlers exit on it and RefreshState hides the
  ''' control.
  ''' </summary>
  Private m_cardid              As Guid                    = Guid.Empty

  ' context class for latest rulings query
  Private m_lastContext         As CWebRequestContext

#Region "Event Listeners"
  Public Event QuickPrint(ByVal cardid As Guid)
  Public Event AddFavorite(ByVal cardid As Guid, ByVal name As String)
  Public Event BeginOperation As INetworkedControl.BeginOperationEventHandler Implements INetworkedControl.BeginOperation
  Public Event OperationError As INetworkedControl.OperationErrorEventHandler Implements INetworkedControl.OperationError
  Public Event EndOperation As INetworkedControl.EndOperationEventHandler Implements INetworkedControl.EndOperation
#End Region

#Region "Construction/Destruction"
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub
#End Region

#Region "IDataBound Implementation"
  ' Name:     Bind
  ' Date:     6/3/2005 12:09:05 PM
  '
  ' Purpose:  Binds the control to the card dataset
  ' Date      Change
  ' --------  -----------------------------------------------------
  '
  Public Sub Bind( _
    ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase) Implements IDataBound.Bind

    m_dbs               = dbs
    ' Columns are looked up by name once here and reused for every row read in RefreshState.
    m_dcCardId          = m_dbs.Tables.Card.Columns(COLUMN_CARDID)
    m_dcCardName        = m_dbs.Tables.Card.Columns(COLUMN_NAME)
    m_dcCardText        = m_dbs.Tables.Card.Columns(COLUMN_TEXT)

    ' Set only after the columns are resolved; SelectCard and OnFiltersChanged do nothing while
    ' this is False.
    m_bound             = True

    ' register for changes to the data
    AddHandler   m_dbs.ApplicationViews.Card.ListChanged, AddressOf OnFiltersChanged

  End Sub

  ' Name:     CanUnbind
  ' Date:     6/27/2005 9:05:07 AM
  '
  ' Purpose:  Indicates whether or not this control can be unbound
  ' Date       Change
  ' ----------------------------------------------------
  ' 
  Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
    Get

      Return True

    End Get
  End Property

  ' Name:     Unbind
  ' Date:     6/3/2005 12:09:15 PM
  '
  ' Purpose:  Unbinds the specified dataset from the control
  ' Date      Change
  ' --------  -----------------------------------------------------
  '
  Public Sub Unbind() Implements IDataBound.Unbind

    ' Cleared first, so SelectCard and OnFiltersChanged exit before touching m_dbs, which is set
    ' to Nothing below.
    m_bound  = False

    ' remove data change handlers
    RemoveHandler   m_dbs.ApplicationViews.Card.ListChanged, AddressOf OnFiltersChanged

    ' zero
    m_dcCardText        = Nothing
    m_dcCardName        = Nothing
    m_dcCardId          = Nothing
    m_dbs               = Nothing

  End Sub
#End Region

#Region "Event Dispatchers"
  ' Name:     OnAddToFavorites
  ' Date:     7/29/2005 10:55:35 AM
  '
  ' Purpose:  Raised when the user clicks the Add to Facvorites link
  ' Date       Change
  ' --------   ----------------------------------------------------
  '
  Private Sub OnAddToFavorites( _
    ByVal sender  As Object, _
    ByVal args    As EventArgs) _
      Handles m_linkBox.Click, m_addFavorite.Click

    ' No selection check here, so with no card selected listeners receive Guid.Empty.
    RaiseEvent  AddFavorite(m_cardid, m_cardName)

  End Sub

  ' Name:     OnControlResize
  ' Date:     8/11/2005 1:58:49 PM
  '
  ' Purpose:  Raised when the form is resizes
  ' Date       Change
  ' --------  ----------------------------------------------------
  '
  Private Sub OnControlResize(ByVal sender As Object, ByVal args As System.EventArgs) _
    Handles MyBase.Resize

    ' adjust the text field based on its content
    m_text.Height = Math.Min(m_text.PreferredHeight, MAX_TEXT_HEIGHT)

  End Sub

  ' Name:     OnCopyAllToClipboard
  ' Date:     8/4/2005 9:45:37 AM
  '
  ' Purpose:  Raised when the user selects to copy all to the clipboard
  ' Date      Change
  ' --------  ----------------------------------------------------
  '
  Private Sub OnCopyAllToClipboard( _
    ByVal sender               As Object, _
    ByVal args                 As EventArgs) _
      Handles m_copyAll.Click

    Dim sbTemp              As StringBuilder                      = New StringBuilder()

    ' With no card selected nothing is copied and the clipboard keeps its contents.
    If m_cardid.CompareTo(Guid.Empty) = 0 Then Exit Sub

    ' copy data
    sbTemp.Append(m_cardName + ControlChars.NewLine)
    sbTemp.Append(m_stats.Text + ControlChars.NewLine)
    sbTemp.Append(ControlChars.NewLine)
    sbTemp.Append(m_text.Text + ControlChars.NewLine)
    sbTemp.Append(ControlChars.NewLine)
    sbTemp.Append(m_rulings.Text)

    ' RichTextBox text breaks lines with a bare Lf, so a blank line is Lf Lf. Each pair becomes
    ' CrLf CrLf, e.g. "a" Lf Lf "b" becomes "a" CrLf CrLf "b". The CrLf pairs from the data lines
    ' above contain no Lf Lf and pass unchanged.
    Clipboard.SetDataObject(sbTemp.ToString.Replace(ControlChars.Lf & ControlChars.Lf, ControlChars.CrLf & ControlChars.CrLf), True)

  End Sub

  ' Name:     OnCopyDataToClipboard
  ' Date:     8/4/2005 9:27:05 AM
  '
  ' Purpose:  Raised when the usser selects to copy data to the clipboard
  ' Date      Change
  ' --------  ---------------------------------------------------------
  '
  Private Sub OnCopyDataToClipboard( _
    ByVal sender               As Object, _
    ByVal args                 As EventArgs) _
      Handles m_copyData.Click

    Dim sbTemp              As StringBuilder                      = New StringBuilder()

    If m_cardid.CompareTo(Guid.Empty) = 0 Then Exit Sub

    ' copy data
    sbTemp.Append(m_cardName + ControlChars.NewLine)
    sbTemp.Append(m_stats.Text + ControlChars.NewLine)
    sbTemp.Append(ControlChars.NewLine)
    sbTemp.Append(m_text.Text + ControlChars.NewLine)

    ' Here each Lf Lf pair becomes a single CrLf, so "a" Lf Lf "b" becomes "a" CrLf "b" and the
    ' blank line is not kept.
    Clipboard.SetDataObject(sbTemp.ToString.Replace(ControlChars.Lf & ControlChars.Lf, ControlChars.CrLf), True)

  End Sub

  ' Name:     OnCopyRulingsToClipboard
  ' Date:     8/4/2005 9:28:06 AM
  '
  ' Purpose:  Raised when the user selects to copy rulings to the clipboard
  ' Date      Change
  ' -------   --------------------------------------------------------
  '
  Private Sub OnCopyRulingsToClipboard( _
    ByVal sender                As Object, _
    ByVal args                  As EventArgs) _
      Handles m_copyRulings.Click

    If m_cardid.CompareTo(Guid.Empty) = 0 Then Exit Sub

    ' copy rulings
    Clipboard.SetDataObject(m_rulings.Text.Replace(ControlChars.Lf & ControlChars.Lf, ControlChars.CrLf & ControlChars.CrLf), True)

  End Sub

  ' Name:     OnQuickPrint
  ' Date:     8/4/2005 9:46:00 AM
  '
  ' Purpose:  Raised when the user wants to quick print
  ' Date      Change
  ' --------  -------------------------------------------------------
  '
  Private Sub OnQuickPrint( _
    ByVal sender               As Object, _
    ByVal args                 As EventArgs) _
      Handles m_printBox.Click

    ' Raised even when no card is selected; cardid is then Guid.Empty.
    RaiseEvent  QuickPrint(m_cardid)

  End Sub
#End Region

#Region "Card Selection Handlers"
  ' Name:     SelectCard
  ' Date:     6/6/2005 3:45:26 PM
  '
  ' Purpose:  Selects to indicated card
  ' Date      Change
  ' --------  -------------------------------------------------------
  '
  Public Sub SelectCard(ByVal cardid As Guid)

    ' Selections made before Bind are ignored.
    If Not m_bound Then Exit Sub

    ' card is the same, exit
    If Me.m_cardid.CompareTo(cardid) = 0 Then Exit Sub

    ' set card information
    Me.m_cardid     = cardid

    ' cancel any pending rulings downloads
    If Not IsNothing(m_lastContext) Then
      ' Cancels the previous request before a new one starts. Replies that still arrive are
      ' filtered by the name check in the handlers.
      m_lastContext.Cancel(False)
    End If

    ' set rulings
    m_rulings.Text            = String.Empty

    ' set state
    Me.RefreshState()
    ' Repaints the new name and stats before the rulings lookup; in offline mode that lookup runs
    ' synchronously on this thread.
    Me.Refresh()

    ' if there is no cardid, exit
    If m_cardid.CompareTo(Guid.Empty) = 0 Then Exit Sub

    ' update the rulings (begin asynchronous call)
    If CGlobals.Options.Startup.OfflineMode Then

      ' process offline ruings
      Me.ProcessRulings(CGlobals.Rulings.GetRulings(m_cardid))

      ' context is no longer required, dereference
      m_lastContext = Nothing

    Else

      ' set rulings
      m_rulings.Text        = RULINGS_DOWNLOAD

      ' process online ruings
      RaiseEvent  BeginOperation()

      Dim wrp                 As CWebRequestParams       = New CWebRequestParams(Me)
      wrp.ProxyServer         = CGlobals.Options.Proxy.CreateWebProxy()
      ' The card name rides along as the request state. OnSuccess, OnFailure and OnCancel compare
      ' it with m_cardName to tell whether the reply is for the card still shown.
      wrp.State               = m_cardName
      ' The returned context is kept so the next selection can cancel this request.
      m_lastContext           = CGetRulingsByName.Invoke(wrp, m_cardName)

    End If

  End Sub
#End Region

#Region "Rulings Handlers"
  ' Name:     OnCancel
  ' Date:     5/09/2005 12:25:55 AM
  '
  ' Purpose:  Raised when a cancel occurs.
  ' Date       Change
  ' ----------------------------------------------------
  '
  Public Sub OnCancel( _
    ByVal state   As Object) _
      Implements   IWebRequestHandler.OnCancel

    ' parse the string
    Dim name    As String   = CType(state, String)

    ' if query is canceled, clear the "Downloading..." message
    If name.CompareTo(m_cardName) = 0 Then
      ' Clears the "Downloading..." text only if the cancelled request belongs to the current
      ' card.
      m_rulings.Text        = String.Empty
    End If

    ' done
    RaiseEvent EndOperation()

  End Sub

  ' Name:     OnFailure
  ' Date:     5/09/2005 12:25:10 AM
  '
  ' Purpose:  Raised when there is a failure.
  ' Date       Change
  ' ----------------------------------------------------
  '
  Public Sub OnFailure( _
    ByVal state   As Object, _
    ByVal ex      As Exception) _
      Implements   IWebRequestHandler.OnFailure

    ' parse the string
    Dim name    As String   = CType(state, String)

    ' set error
    If name.CompareTo(m_cardName) = 0 Then
      ' The error text is shown only for the current card, but OperationError is raised for every
      ' failure.
      m_rulings.Text        = RULINGS_ERROR
    End If

    ' raise events
    RaiseEvent OperationError(ex)

  End Sub

  ' Name:     OnSuccess
  ' Date:     5/09/2005 12:23:20 AM
  '
  ' Purpose:  Raised when the web service order returns successfully.
  ' Date       Change
  ' ----------------------------------------------------
  '
  Public Sub OnSuccess( _
    ByVal state   As Object, _
    ByVal result  As Object) _
      Implements   IWebRequestHandler.OnSuccess

    ' parse the string
    Dim name                As String   = CType(state, String)
    Dim rulings()           As String

    Try
      ' parse results to correct type
      rulings               = CType(result, String())

    Catch ex                As Exception
      ' The service must return a String array; anything else reports RULINGS_BADDATA through
      ' OperationError, with the error text shown only for the current card.
      If name.CompareTo(m_cardName) = 0 Then
        m_rulings.Text      = RULINGS_ERROR
      End If

      ' raise errors
      RaiseEvent  OperationError(New Exception(RULINGS_BADDATA, ex))
      RaiseEvent  EndOperation()
      Return

    End Try

    ' set context, while cardid is still the same
    If name.CompareTo(m_cardName) = 0 Then
      ' Runs only when the reply's card name still matches the selected card, so a late reply for
      ' a card the user has since left is dropped.
      ProcessRulings(rulings)
    End If

    ' done
    RaiseEvent  EndOperation()

  End Sub

  ' Name:     OnFiltersChanged
  ' Date:     5/09/2005 12:33:45 AM
  '
  ' Purpose:  Raised when the card database changes (when filters change, for instance).
  ' Date       Change
  ' ----------------------------------------------------
  '
  Private Sub OnFiltersChanged( _
    ByVal sender  As Object, _
    ByVal args    As ListChangedEventArgs)

    ' not binded, exit
    If Not m_bound Then Exit Sub

    ' if the card is no longer visible, hide it
    ' deselect cardid
    If Not m_dbs.ApplicationViews.IsCardVisible(m_cardid) Then
      ' The selected card was filtered out, so it is cleared and RefreshState hides the control.
      m_cardid                = Guid.Empty
      RefreshState()
    End If

  End Sub

  ' Name:     ProcessRulings
  ' Date:     6/6/2005 3:23:33 PM
  '
  ' Purpose:  Processes a list of rulings.
  ' Date      Change
  ' --------  ------------------------------------------------------
  '
  Private Sub ProcessRulings( _
    ByVal rulings As ArrayList)

    ' process rulings
    Me.ProcessRulings(CType(rulings.ToArray(GetType(String)), String()))

  End Sub

  ' Name:     ProcessRulings
  ' Date:     6/6/2005 3:23:33 PM
  '
  ' Purpose:  Processes a list of rulings.
  ' Date      Change
  ' --------  ------------------------------------------------------
  '
  Private Sub ProcessRulings( _
    ByVal rulings As String())

    ' vars
    Dim sb            As StringBuilder      = New StringBuilder()
    Dim ruling        As String
    Dim template      As String

    ' get the template
    If CGlobals.Options.Startup.OfflineMode Then
      ' The template follows the mode at render time, matching the source the rulings came from.
      template        = NO_OFFLINE_RULINGS
    Else
      template        = NO_ONLINE_RULINGS
    End If

    Try

      ' add rulings to the string
      If Not IsNothing(rulings) Then
        For Each ruling In rulings
          ' Each ruling gets a bullet and a blank line after it. For {"x", "y"} the trimmed result
          ' is "• x" CrLf CrLf "• y", taking BulletChar as "•".
          sb.Append(CGlobals.BulletChar + " " + ruling + ControlChars.NewLine + ControlChars.NewLine)
        Next
      End If

      ' if there are no rulings, use default message
      If sb.Length = 0 Then
        ' Covers both a Nothing array and an empty one. The template starts with a space, so the
        ' bullet is followed by a gap.
        m_rulings.Text     = CGlobals.BulletChar + String.Format(template, m_cardName)
        Exit Sub
      End If

      ' set the text
      m_rulings.Text = sb.ToString.TrimEnd(New Char() {ControlChars.Lf, ControlChars.Cr})

    Catch ex As Exception
      ' Any failure while building the text is shown in the rulings box and is not rethrown.
      m_rulings.Text = "INTERNAL ERROR" + ControlChars.NewLine + ex.Message

    End Try

  End Sub
#End Region

#Region "State Management"
  ' Name:     RefreshState
  ' Date:     5/16/2005 2:21:50 PM
  '
  ' Purpose:  Refreshes the controls state.
  ' Date       Change
  ' ----------------------------------------------------
  '
  Private Sub RefreshState()

    ' vars
    Dim vis                           As Boolean                       = False
    Dim rgrows()                      As DataRow

    ' update the visiblity of the print link
    Try
      ' Listing printers can throw. Any failure hides the print icon rather than surfacing an
      ' error.
      m_printBox.Visible              = (PrinterSettings.InstalledPrinters.Count > 0)
    Catch
      m_printBox.Visible              = False
    End Try

    ' update the card text box
    If m_bound Then

      ' card must be selected and visible in order
      ' to be displayed
      If m_cardid.CompareTo(Guid.Empty) <> 0 AndAlso m_dbs.ApplicationViews.IsCardVisible(m_cardid) Then

        ' set the card name
        rgrows                        = m_dbs.Tables.Card.Select("cardid = '" + m_cardid.ToString("D") + "'")

        ' if the card exists, download the rulings
        If rgrows.Length > 0 Then

          ' set name and stats
          m_cardName                  = CType(rgrows(0)(m_dcCardName), String)
          ' m_cardName is the key for the online rulings query and for matching replies, so it
          ' must be set before SelectCard starts a download.
          m_name.Text                 = m_cardName
          m_stats.Text                = CCardStats.GetStatLine(rgrows(0))

          ' set the params
          m_addFavorite.Text          = "Add " & m_cardName & " to Favorites"

          ' set the card text
          m_text.Text                 = CType(rgrows(0)(m_dcCardText), String).Replace(ControlChars.NewLine & "- ", ControlChars.NewLine & CGlobals.BulletChar + " ")

          ' adjust the height of the text box
          OnControlResize(Me, EventArgs.Empty)

          ' set visibility to true
          vis                         = True

        End If

      End If

    End If

    ' set visibility
    Me.Visible                        = vis

  End Sub
#End Region

End Class
