' Lets the user choose what to print (the selected card, a set's rulings, checklist or spoiler, a
' favorites folder, or every ruling) and reports that choice through its properties. The caller
' must set SelectedCard and SelectedSet before the form loads, because Load reads them, along with
' the non-empty favorites folders and the offline option, to decide which radio buttons are
' enabled. Each radio's CheckedChanged handler records the choice in m_sel and switches the OK
' button, the rulings checkbox and the folder list on or off. A shared Click handler makes the
' radios in both panels behave as one group.
Imports brinonex.datafile.favorites.yugioh

Partial Public Class CPrintDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The set-rulings radio records SelectedSet, while the checklist and spoiler radios record
    ''' their own values.
    ''' </summary>
    Public Enum PrintSelection
        SelectedCard
        SelectedFavoritesFolder
        SelectedAllRulings
        SelectedChecklist
        SelectedSpoiler
        SelectedSet
    End Enum

    ''' <summary>
    ''' Guid.Empty means no card was supplied, and Load then disables the card option.
    ''' </summary>
    Private m_selCard As Guid = Guid.Empty
    Private m_selSeries As Guid = Guid.Empty
    ''' <summary>
    ''' Assigned only when the folder list has a selection, so it stays Nothing if the user never
    ''' picks a folder.
    ''' </summary>
    Private m_selFolder As String
    Private m_sel As PrintSelection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the radio losing the check and the one gaining it, so each
    ''' radio handler returns early unless its button is now checked.
    ''' </summary>
    Private Overloads Sub OnAllRulingsRadio( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_allRulings.CheckedChanged

        If Not m_allRulings.Checked Then Return

        m_ok.Enabled = True
        m_onlyRulings.Enabled = False
        m_folderList.Enabled = False
        m_sel = PrintSelection.SelectedAllRulings
    End Sub

    ''' <summary>
    ''' The radios sit in two separate panels, and Windows Forms groups radios only within one
    ''' container. This handler clears every other radio in both panels and then checks the sender,
    ''' which fires the matching CheckedChanged handler.
    ''' </summary>
    Private Overloads Sub OnAnyRadioClick( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_allRulings.Click, _
        m_favoritesFolder.Click, _
        m_selectedCard.Click, _
        m_setChecklist.Click, _
        m_setRulings.Click, _
        m_setSpoiler.Click

        Dim c As Control

        For Each c In m_topPanel.Controls
            If TypeOf c Is RadioButton AndAlso c IsNot sender Then _
                CType(c, RadioButton).Checked = False
        Next

        For Each c In m_bottomPanel.Controls
            If TypeOf c Is RadioButton AndAlso c IsNot sender Then _
                CType(c, RadioButton).Checked = False
        Next

        CType(sender, RadioButton).Checked = True
    End Sub

    Private Overloads Sub OnCardRadio( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_selectedCard.CheckedChanged

        If Not m_selectedCard.Checked Then Return

        m_ok.Enabled = True
        m_onlyRulings.Enabled = False
        m_folderList.Enabled = False
        m_sel = PrintSelection.SelectedCard
    End Sub

    Private Overloads Sub OnChecklistRadio( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_setChecklist.CheckedChanged

        If Not m_setChecklist.Checked Then Return

        m_ok.Enabled = True
        m_onlyRulings.Enabled = False
        m_folderList.Enabled = False
        m_sel = PrintSelection.SelectedChecklist
    End Sub

    Private Overloads Sub OnFavoritesRadio( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_favoritesFolder.CheckedChanged

        If Not m_favoritesFolder.Checked Then Return

        m_onlyRulings.Enabled = True
        m_folderList.Enabled = True
        m_sel = PrintSelection.SelectedFavoritesFolder
        ' OK is enabled only if a folder is already selected. For example, coming back to this
        ' option after picking a folder earlier leaves OK enabled.
        m_ok.Enabled = m_folderList.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' Items keep their own colors, so disabling the list does not grey them. This repaints each
    ''' item with grey colors, or restores the list's own colors when it is enabled again.
    ''' </summary>
    Private Overloads Sub OnListEnableDisable( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_folderList.EnabledChanged

        Dim i As ListViewItem
        Dim back As System.Drawing.Color
        Dim fore As System.Drawing.Color

        If m_folderList.Enabled Then
            fore = Me.m_folderList.ForeColor
            back = Me.m_folderList.BackColor
        Else
            fore = SystemColors.GrayText
            back = SystemColors.Control
        End If

        For Each i In m_folderList.Items
            i.ForeColor = fore
            i.BackColor = back
        Next
    End Sub

    Private Overloads Sub OnListSelectionChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_folderList.SelectedIndexChanged

        ' Clearing the selection leaves both OK and m_selFolder unchanged. With several items
        ' selected, only the first item's text is used.
        If m_folderList.SelectedItems.Count > 0 Then
            m_ok.Enabled = True
            m_selFolder = m_folderList.SelectedItems(0).Text
        End If
    End Sub

    Private Overloads Sub OnLoadDialog( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles MyBase.Load

        Dim selCardAvail As Boolean = False
        Dim selSetAvail As Boolean = False
        Dim favAvail As Boolean = False
        Dim f As CFavoritesFolder

        m_onlyRulings.Checked = CGlobals.Options.Print.OnlyWhenRulings
        ' A nonzero CompareTo result means a Guid was assigned before the form loaded.
        selCardAvail = (m_selCard.CompareTo(Guid.Empty) <> 0)
        selSetAvail = (m_selSeries.CompareTo(Guid.Empty) <> 0)

        ' Only folders that contain at least one entry are listed, each with image index 0.
        For Each f In CGlobals.Favorites
            If f.Count > 0 Then
                favAvail = True
                m_folderList.Items.Add(f.Name, 0)
            End If
        Next

        m_selectedCard.Enabled = selCardAvail
        ' All rulings is disabled in offline mode, whatever else is available.
        m_allRulings.Enabled = Not CGlobals.Options.Startup.OfflineMode
        m_favoritesFolder.Enabled = favAvail
        m_setRulings.Enabled = selSetAvail
        m_setChecklist.Enabled = selSetAvail
        m_setSpoiler.Enabled = selSetAvail

        ' Setting Checked in code runs the matching CheckedChanged handler, which sets m_sel and
        ' the enabled states. The priority is card, then set rulings, then favorites, then the
        ' complete booklet; offline, with none of the others, nothing is checked and OK stays
        ' disabled.
        If selCardAvail Then
            m_selectedCard.Checked = True
        ElseIf selSetAvail Then
            m_setRulings.Checked = True
        ElseIf favAvail Then
            m_favoritesFolder.Checked = True
        ElseIf m_allRulings.Enabled Then
            m_allRulings.Checked = True
        End If
    End Sub

    Private Overloads Sub OnOnlyRulingsChanged( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_onlyRulings.CheckedChanged

        ' The global option is written on every change, so cancelling the dialog does not undo it.
        CGlobals.Options.Print.OnlyWhenRulings = m_onlyRulings.Checked
    End Sub

    Private Overloads Sub OnPrintSetup( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_setup.Click

        m_pageSetupDialog.PageSettings = CGlobals.Options.Print.PageSettings
        m_pageSetupDialog.PrinterSettings = CGlobals.Options.Print.PrinterSettings

        ' Save runs only when the user confirms the page setup dialog.
        If m_pageSetupDialog.ShowDialog(Me) = DialogResult.OK Then
            CGlobals.Options.Print.Save()
        End If
    End Sub

    Private Overloads Sub OnSetRadio( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_setRulings.CheckedChanged

        If Not m_setRulings.Checked Then Return

        m_ok.Enabled = True
        ' Set rulings and favorites are the only choices that enable the only-with-rulings
        ' checkbox. Every other choice disables it.
        m_onlyRulings.Enabled = True
        m_folderList.Enabled = False
        m_sel = PrintSelection.SelectedSet
    End Sub

    Private Overloads Sub OnSpoilerRadio( _
        ByVal sender As Object, _
        ByVal args As EventArgs) _
        Handles m_setSpoiler.CheckedChanged

        If Not m_setSpoiler.Checked Then Return

        m_ok.Enabled = True
        m_onlyRulings.Enabled = False
        m_folderList.Enabled = False
        m_sel = PrintSelection.SelectedSpoiler
    End Sub

    ''' <summary>
    ''' Returns the checkbox state even when the checkbox is disabled for the current choice.
    ''' </summary>
    Public ReadOnly Property OnlyWithRulings() As Boolean
        Get
            Return m_onlyRulings.Checked
        End Get
    End Property

    Public Property SelectedCard() As Guid
        Get
            Return m_selCard
        End Get
        Set(ByVal Value As Guid)
            m_selCard = Value
        End Set
    End Property

    Public ReadOnly Property SelectedFolder() As String
        Get
            Return m_selFolder
        End Get
    End Property

    Public Property SelectedSet() As Guid
        Get
            Return m_selSeries
        End Get
        Set(ByVal Value As Guid)
            m_selSeries = Value
        End Set
    End Property

    ''' <summary>
    ''' If no radio was ever checked, this returns the enum's first value, SelectedCard. That
    ''' happens offline when there is no card, no set and no non-empty folder.
    ''' </summary>
    Public ReadOnly Property SelectionType() As PrintSelection
        Get
            Return m_sel
        End Get
    End Property
End Class
