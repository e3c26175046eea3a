''' <summary>
''' Keeps the main window's position, split ratio, active tab and three panel flags in registry
''' values under a caller-supplied key. The constructor reads each value once with a default, and
''' each setter updates the cached field and then writes through, ignoring registry errors.
''' LoadPositionAndShow applies the stored rectangle through SetWindowPlacement, and SavePosition
''' reads the live placement back. HasPositioning tells whether the stored rectangle has a
''' non-negative origin and enough area. The split is stored as a whole percent and exposed as a
''' fraction.
''' </summary>
Public Class CWindowOptions
    ''' <summary>
    ''' These structures mirror the Win32 WINDOWPLACEMENT, POINT and RECT layouts field for field;
    ''' changing their order or types breaks the placement calls.
    ''' </summary>
    Private Class Win32
        ' -- structures --
        Public Structure W32WindowPlacement
            Public length As Integer
            Public flags As Integer
            Public showCmd As Integer
            Public minPosition As W32Point
            Public maxPosition As W32Point
            Public normalPosition As W32Rect
        End Structure
        Public Structure W32Point
            Public x As Integer
            Public y As Integer
        End Structure
        Public Structure W32Rect
            Public left As Integer
            Public top As Integer
            Public right As Integer
            Public bottom As Integer
        End Structure

        ' -- constants --
        Public Const SW_SHOWNORMAL As Integer = 1

        ' -- functions --
        Public Declare Function SetWindowPlacement Lib "user32" ( _
         ByVal hwnd As IntPtr, _
         ByRef lpwndpl As W32WindowPlacement _
         ) As Integer
        ''' <summary>
        ''' Passed ByRef so the filled-in placement comes back.
        ''' </summary>
        Public Declare Function GetWindowPlacement Lib "user32" ( _
         ByVal hwnd As IntPtr, _
         ByRef lpwndpl As W32WindowPlacement _
         ) As Integer
    End Class

    ' -- registry value constants --
    Private Const RVAL_LEFT As String = "windowLeft"
    Private Const RVAL_TOP As String = "windowTop"
    Private Const RVAL_WIDTH As String = "windowWidth"
    Private Const RVAL_HEIGHT As String = "windowHeight"
    ''' <summary>
    ''' Stored as a whole-number percent, not the fraction SplitPercent exposes.
    ''' </summary>
    Private Const RVAL_SPLITPERCENT As String = "mainSplitPercent"
    Private Const RVAL_ACTIVETABPAGE As String = "activeTabPage"
    Private Const RVAL_HIDEONMIN As String = "hideWhenMinimized"
    Private Const RVAL_SHOWFINDER As String = "finderActive"
    Private Const RVAL_SHOWRESLIST As String = "reslistActive"

    ' -- member constants --
    Private Const MIN_WINDOW_AREA As Integer = 50000

    ' -- member variables --
    Private m_baseKey As Microsoft.Win32.RegistryKey
    Private m_windowPos As Rectangle
    Private m_splitPercent As Integer
    Private m_activeTab As Integer
    Private m_hideOnMin As Boolean
    Private m_finderActive As Boolean
    Private m_reslistActive As Boolean

    ' -- constructors --

    Public Sub New(ByVal baseKey As Microsoft.Win32.RegistryKey)
        ' -- set base key --
        m_baseKey = baseKey

        ' -- load values from registry --
        m_windowPos = New Rectangle( _
         m_baseKey.GetValue(rval_left, -1), _
         m_baseKey.GetValue(rval_top, -1), _
         m_baseKey.GetValue(rval_width, -1), _
         m_baseKey.GetValue(rval_height, -1) _
         )
        ' Defaults: split 35 percent, first tab (0), and all three flags off. A missing position
        ' gives -1 everywhere, which HasPositioning rejects.
        m_splitPercent = m_baseKey.GetValue(RVAL_SPLITPERCENT, 35)
        m_activeTab = m_baseKey.GetValue(RVAL_ACTIVETABPAGE, 0)
        m_hideOnMin = m_baseKey.GetValue(RVAL_HIDEONMIN, False)
        m_finderActive = m_baseKey.GetValue(RVAL_SHOWFINDER, False)
        m_reslistActive = m_baseKey.GetValue(RVAL_SHOWRESLIST, False)

        ' -- initialize --
        Return
    End Sub

    ' -- public members --

    Public Property ActiveTabPage() As Integer
        Get
            Return m_activeTab
        End Get
        Set(ByVal Value As Integer)
            ' The index is stored without checking it against the number of tabs.
            m_activeTab = Value
            Try
                m_baseKey.SetValue(RVAL_ACTIVETABPAGE, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public Sub LoadPositionAndShow(ByVal hwnd As IntPtr)
        ' -- local variables --
        Dim w32wndpl As Win32.W32WindowPlacement

        ' -- initialize --
        w32wndpl = New Win32.W32WindowPlacement()
        ' The API needs length set to the structure's size before the call.
        w32wndpl.length = System.Runtime.InteropServices.Marshal.SizeOf(w32wndpl)
        w32wndpl.showCmd = Win32.SW_SHOWNORMAL
        ' Width and height become edges: Right is Left + Width and Bottom is Top + Height.
        w32wndpl.normalPosition.left = m_windowPos.Left
        w32wndpl.normalPosition.top = m_windowPos.Top
        w32wndpl.normalPosition.right = m_windowPos.Right
        w32wndpl.normalPosition.bottom = m_windowPos.Bottom

        ' -- set window position --
        Win32.SetWindowPlacement(hwnd, w32wndpl)

        Return
    End Sub

    ''' <summary>
    ''' Saves normalPosition, the restored bounds, so saving while minimized or maximized keeps the
    ''' normal size. The registry writes are not wrapped in Try, so their errors reach the caller.
    ''' </summary>
    Public Sub SavePosition(ByVal hwnd As IntPtr)
        ' -- local variables --
        Dim w32wndpl As Win32.W32WindowPlacement

        ' -- initialize --
        w32wndpl = New Win32.W32WindowPlacement()
        w32wndpl.length = System.Runtime.InteropServices.Marshal.SizeOf(w32wndpl)

        ' -- retrieve current window position --
        Win32.GetWindowPlacement(hwnd, w32wndpl)

        ' -- save values to registry --
        m_windowPos = New Rectangle( _
         w32wndpl.normalPosition.left, _
         w32wndpl.normalPosition.top, _
         w32wndpl.normalPosition.right - w32wndpl.normalPosition.left, _
         w32wndpl.normalPosition.bottom - w32wndpl.normalPosition.top _
         )
        ' For a normal rectangle from (10, 20) to (810, 620) this writes 10, 20, 800 and 600.
        m_baseKey.SetValue(rval_left, m_windowPos.Left)
        m_baseKey.SetValue(rval_top, m_windowPos.Top)
        m_baseKey.SetValue(rval_width, m_windowPos.Width)
        m_baseKey.SetValue(rval_height, m_windowPos.Height)

        Return
    End Sub

    Public Property HideWhenMinimized() As Boolean
        Get
            Return m_hideOnMin
        End Get
        Set(ByVal Value As Boolean)
            ' The field is set before the write, so the getter reflects the change even if storing
            ' it fails.
            m_hideOnMin = Value
            Try
                m_baseKey.SetValue(rval_hideonmin, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public ReadOnly Property HasPositioning() As Boolean
        Get
            ' Rejects the -1 defaults and any other negative origin. Then a 200 by 200 window
            ' (40000) is below the 50000 minimum, while 250 by 200 passes.
            If m_windowPos.Left < 0 OrElse m_windowPos.Top < 0 Then
                Return False
            End If
            If (m_windowPos.Width * m_windowPos.Height) < MIN_WINDOW_AREA Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Property ShowCardFinder() As Boolean
        Get
            Return m_finderActive
        End Get
        Set(ByVal Value As Boolean)
            m_finderActive = Value
            Try
                m_baseKey.SetValue(rval_showfinder, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public Property ShowRestrictionList() As Boolean
        Get
            Return m_reslistActive
        End Get
        Set(ByVal Value As Boolean)
            m_reslistActive = Value
            Try
                m_baseKey.SetValue(rval_showreslist, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public Property SplitPercent() As Single
        Get
            ' Divides the stored percent back to a fraction: 35 becomes 0.35.
            Return m_splitPercent / 100.0!
        End Get
        Set(ByVal Value As Single)
            ' CInt rounds to the nearest percent, so 0.357 is stored as 36 and read back as 0.36;
            ' any precision finer than a hundredth is lost.
            m_splitPercent = CInt(Value * 100)
            Try
                m_baseKey.SetValue(rval_splitpercent, m_splitPercent)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

End Class
