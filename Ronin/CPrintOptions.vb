Imports System.Drawing.Printing

' Generic printing options for all components in Ronin

Public Class CPrintOptions

    '================================================================================
    ' Constants
    '================================================================================

    ' Constant values for registry value names
    Private Const RVAL_MARGINLEFT As String = "printLeftMargin"
    ''' <summary>
    ''' Each name below is a value under the key passed to the constructor. Margins and orientation
    ''' are written only by Save, while the rulings flag is written by its own setter.
    ''' </summary>
    Private Const RVAL_MARGINRIGHT As String = "printRightMargin"
    Private Const RVAL_MARGINTOP As String = "printTopMargin"
    Private Const RVAL_MARGINBOTTOM As String = "printBottomMargin"
    Private Const RVAL_LANDSCAPE As String = "printLandscape"
    Private Const RVAL_ONLYRULINGS As String = "printOnlyWhenRulings"

    '================================================================================
    ' Properties
    '================================================================================

    ' Printing settings (margins, landscape/portrait, etc.)
    Public ReadOnly Property PageSettings() As PageSettings
        Get
            ' Returns the live object, so changes made to its margins or orientation reach the
            ' registry only when Save is called.
            Return m_pageSettings
        End Get
    End Property

    ' Information about which printers are available
    Public ReadOnly Property PrinterSettings() As PrinterSettings
        Get
            Return m_printerSettings
        End Get
    End Property

    ' Print only cards which have rulings
    Public Property OnlyWhenRulings() As Boolean
        Get
            Return m_onlyRulings
        End Get
        Set(ByVal Value As Boolean)
            m_onlyRulings = Value
            ' A failed registry write is ignored, so the new value still applies for this session
            ' but is not kept.
            Try
                m_baseKey.SetValue(RVAL_ONLYRULINGS, Value)
            Catch
            End Try
        End Set

    End Property

    '================================================================================
    ' Members
    '================================================================================

    Private m_baseKey As Microsoft.Win32.RegistryKey

    Private m_pageSettings As PageSettings
    Private m_printerSettings As PrinterSettings
    Private m_onlyRulings As Boolean

    '================================================================================
    ' Methods
    '================================================================================

    ' Constructor - takes a registry key as the base for all settings
    Sub New(ByVal baseKey As Microsoft.Win32.RegistryKey)
        ' Every read and write in this class goes through this key, so it must stay open for the
        ' object's lifetime.
        m_baseKey = baseKey

        m_printerSettings = New PrinterSettings
        ' The page settings are built from the default printer's settings, so its margins become
        ' the fallbacks used below when a registry value is absent.
        m_pageSettings = New PageSettings(m_printerSettings)

        ' GetValue returns the stored value, or the current default if the name is missing.
        ' Margins are in hundredths of an inch, so a stored 100 gives a one-inch top margin.
        m_pageSettings.Margins.Top = m_baseKey.GetValue(RVAL_MARGINTOP, m_pageSettings.Margins.Top)
        m_pageSettings.Margins.Left = m_baseKey.GetValue(RVAL_MARGINLEFT, m_pageSettings.Margins.Left)
        m_pageSettings.Margins.Bottom = m_baseKey.GetValue(RVAL_MARGINBOTTOM, m_pageSettings.Margins.Bottom)
        m_pageSettings.Margins.Right = m_baseKey.GetValue(RVAL_MARGINRIGHT, m_pageSettings.Margins.Right)
        ' Portrait (False) is used when nothing has been saved.
        m_pageSettings.Landscape = m_baseKey.GetValue(RVAL_LANDSCAPE, False)
        ' With no saved value, printing defaults to only cards that have rulings.
        m_onlyRulings = m_baseKey.GetValue(RVAL_ONLYRULINGS, True)
    End Sub

    ''' <summary>
    ''' OnlyWhenRulings is not written here because its setter already stores it.
    ''' </summary>
    Sub Save()
        ' Save the settings
        Try
            ' Integer margins are stored as DWORD values. A failing write jumps to the Catch and
            ' skips the writes after it, so only part of the settings may be saved.
            m_baseKey.SetValue(RVAL_MARGINTOP, m_pageSettings.Margins.Top)
            m_baseKey.SetValue(RVAL_MARGINLEFT, m_pageSettings.Margins.Left)
            m_baseKey.SetValue(RVAL_MARGINBOTTOM, m_pageSettings.Margins.Bottom)
            m_baseKey.SetValue(RVAL_MARGINRIGHT, m_pageSettings.Margins.Right)
            ' A Boolean is stored as its string form, which the constructor's implicit conversion
            ' reads back.
            m_baseKey.SetValue(RVAL_LANDSCAPE, m_pageSettings.Landscape)
        Catch
        End Try
    End Sub

End Class
