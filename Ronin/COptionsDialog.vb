''' <summary>
''' Lets the user view and edit the proxy settings held in CGlobals.Options.Proxy. On load, the
''' controls are filled from those settings, and only afterwards are the change handlers attached,
''' so the initial fill does not write back. The radio-button handlers set the proxy mode and the
''' enabled state of the host and port fields. Changing the enabled state of the authentication
''' checkbox then cascades through its EnabledChanged handler to the user name and password fields.
''' Each text box writes its value into the shared options when it validates, and the port box
''' refuses non-numeric input.
''' </summary>
Public Class COptionsDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Character code passed through Chr to become the mask shown in the password box.
    ''' </summary>
    Private Const BULLET_CHAR As Integer = 108

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Event Handlers"
    '---------------------------------------------------------------------------
    ' OnLoadForm
    '---------------------------------------------------------------------------
    Private Sub OnLoadForm(ByVal sender As Object, ByVal args As EventArgs) _
                Handles MyBase.Load

        '--- Set the bullet char for the password, double fisted!
        m_proxyPassword.PasswordChar = Chr(BULLET_CHAR)

    End Sub

    '---------------------------------------------------------------------------
    ' OnLoad_Internet
    '---------------------------------------------------------------------------
    Private Sub OnLoad_Internet(ByVal sender As Object, ByVal args As EventArgs) _
                Handles MyBase.Load

        '--- Set the controls to the options
        Select Case CGlobals.Options.Proxy.Mode
            ' Only Manual enables the host and port fields here; for None and Internet Explorer
            ' they keep whatever enabled state they already had.
            Case CProxyOptions.ProxyMode.None
                m_proxyModeNone.Checked = True
            Case CProxyOptions.ProxyMode.InternetExplorer
                m_proxyModeIE.Checked = True
            Case CProxyOptions.ProxyMode.Manual
                m_proxyModeManual.Checked = True
                m_proxyHost.Enabled = True
                m_proxyPort.Enabled = True
                m_proxyPortLabel.Enabled = True
                m_proxyHostLabel.Enabled = True
        End Select

        '--- Set the values
        m_proxyHost.Text = CGlobals.Options.Proxy.Host
        ' The port is an Integer in the options and is converted to text implicitly for display.
        m_proxyPort.Text = CGlobals.Options.Proxy.Port
        m_proxyUser.Text = CGlobals.Options.Proxy.UserName
        m_proxyPassword.Text = CGlobals.Options.Proxy.Password

        '--- Set the proxy auth controls
        m_proxyAuthRequired.Enabled = CGlobals.Options.Proxy.Mode <> _
                  CProxyOptions.ProxyMode.None
        ' This is set before the CheckedChanged handler is attached, so it does not run
        ' OnProxyAuthChanged; the explicit call below brings the user and password fields into
        ' line instead.
        m_proxyAuthRequired.Checked = CGlobals.Options.Proxy.AuthenticationRequired
        OnProxyAuthEnableDisable(Me, System.EventArgs.Empty)

        '--- Setup the radio buttons
        AddHandler m_proxyModeNone.CheckedChanged, AddressOf OnProxyModeNone
        ' The handlers are attached only after the controls hold their stored values; wiring them
        ' earlier would fire them for the initial Checked assignments above and write back into
        ' the options mid-load.
        AddHandler m_proxyModeIE.CheckedChanged, AddressOf OnProxyModeIE
        AddHandler m_proxyModeManual.CheckedChanged, AddressOf OnProxyModeManual
        AddHandler m_proxyAuthRequired.CheckedChanged, AddressOf OnProxyAuthChanged
        ' The mode handlers change m_proxyAuthRequired.Enabled, and this link makes the user and
        ' password fields follow. For example, choosing None disables the checkbox, EnabledChanged
        ' fires, fEnable becomes False and both fields grey out.
        AddHandler m_proxyAuthRequired.EnabledChanged, AddressOf OnProxyAuthEnableDisable

    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyAuthChanged
    '---------------------------------------------------------------------------
    Private Sub OnProxyAuthChanged(ByVal sender As Object, ByVal args As EventArgs)
        ' Stores the checkbox state immediately, then refreshes the dependent fields.
        CGlobals.Options.Proxy.AuthenticationRequired = m_proxyAuthRequired.Checked
        OnProxyAuthEnableDisable(Me, System.EventArgs.Empty)
    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyAuthEnableDisable
    '---------------------------------------------------------------------------
    Private Sub OnProxyAuthEnableDisable(ByVal sender As Object, ByVal args As EventArgs)
        Dim fEnable As Boolean

        '--- Get the state
        If m_proxyAuthRequired.Enabled = False Then
            fEnable = False
        ElseIf m_proxyAuthRequired.Checked = False Then
            fEnable = False
        Else
            fEnable = True
        End If

        '--- State the controls accordingly
        m_proxyUserNameLabel.Enabled = fEnable
        m_proxyPasswordLabel.Enabled = fEnable
        m_proxyUser.Enabled = fEnable
        m_proxyPassword.Enabled = fEnable

    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyHostValidate
    '---------------------------------------------------------------------------
    Private Sub OnProxyHostValidate(ByVal sender As Object, _
                ByVal args As System.ComponentModel.CancelEventArgs) _
                Handles m_proxyHost.Validating

        ' Stored on every validation; no format check is made on the host text.
        CGlobals.Options.Proxy.Host = m_proxyHost.Text

    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyModeIE
    '---------------------------------------------------------------------------
    Private Sub OnProxyModeIE(ByVal sender As Object, ByVal args As EventArgs)
        ' CheckedChanged fires on the button being unchecked as well as the one being checked, so
        ' this guard lets only the newly selected button act.
        If m_proxyModeIE.Checked = False Then Exit Sub

        m_proxyHost.Enabled = False
        m_proxyPort.Enabled = False
        m_proxyPortLabel.Enabled = False
        m_proxyHostLabel.Enabled = False
        CGlobals.Options.Proxy.Mode = CProxyOptions.ProxyMode.InternetExplorer
        ' Setting Enabled raises EnabledChanged, which runs OnProxyAuthEnableDisable to
        ' re-evaluate the user and password fields.
        m_proxyAuthRequired.Enabled = True

    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyModeManual
    '---------------------------------------------------------------------------
    Private Sub OnProxyModeManual(ByVal sender As Object, ByVal args As EventArgs)
        ' Same guard as the other mode handlers, so the deselected button does not overwrite the
        ' mode.
        If m_proxyModeManual.Checked = False Then Exit Sub

        m_proxyHost.Enabled = True
        m_proxyPort.Enabled = True
        m_proxyPortLabel.Enabled = True
        m_proxyHostLabel.Enabled = True
        CGlobals.Options.Proxy.Mode = CProxyOptions.ProxyMode.Manual
        m_proxyAuthRequired.Enabled = True

    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyModeNone
    '---------------------------------------------------------------------------
    Private Sub OnProxyModeNone(ByVal sender As Object, ByVal args As EventArgs)
        If m_proxyModeNone.Checked = False Then Exit Sub

        m_proxyHost.Enabled = False
        m_proxyPort.Enabled = False
        m_proxyPortLabel.Enabled = False
        m_proxyHostLabel.Enabled = False
        CGlobals.Options.Proxy.Mode = CProxyOptions.ProxyMode.None
        ' Disabling the checkbox leaves AuthenticationRequired untouched, so choosing a proxy mode
        ' again restores the previous authentication state.
        m_proxyAuthRequired.Enabled = False

    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyPasswordValidate
    '---------------------------------------------------------------------------
    Private Sub OnProxyPasswordValidate(ByVal sender As Object, _
                ByVal args As System.ComponentModel.CancelEventArgs) _
                Handles m_proxyPassword.Validating

        ' The password is stored as typed each time the box validates.
        CGlobals.Options.Proxy.Password = m_proxyPassword.Text

    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyPortValidate
    '---------------------------------------------------------------------------
    Private Sub OnProxyPortValidate(ByVal sender As Object, _
                ByVal args As System.ComponentModel.CancelEventArgs) _
                Handles m_proxyPort.Validating

        '--- Build a number
        Try
            ' CType on a string such as "8080" yields 8080; text such as "80a" throws, which lands
            ' in the Catch.
            CGlobals.Options.Proxy.Port = CType(m_proxyPort.Text, Integer)
        Catch
            Beep()
            ' Restores the last accepted port, selects it and cancels validation, so focus stays
            ' in the box until a number is entered.
            m_proxyPort.Text = CGlobals.Options.Proxy.Port
            m_proxyPort.SelectAll()
            args.Cancel = True
        End Try


    End Sub

    '---------------------------------------------------------------------------
    ' OnProxyUserValidate
    '---------------------------------------------------------------------------
    Private Sub OnProxyUserValidate(ByVal sender As Object, _
                ByVal args As System.ComponentModel.CancelEventArgs) _
                Handles m_proxyUser.Validating

        ' The user name is stored as typed each time the box validates.
        CGlobals.Options.Proxy.UserName = m_proxyUser.Text

    End Sub

#End Region

End Class
