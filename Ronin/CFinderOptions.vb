' Keeps the finder window's bounds, always-on-top flag and sync flag as values under a registry
' key supplied by the caller. The constructor reads all values once, defaulting the bounds to -1
' when none are saved. HasPositioning tells the caller whether LoadPositionAndShow has usable
' bounds, and SavePosition writes the window's restored bounds back. The two flag setters write
' through at once and ignore registry errors.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Class CFinderOptions
    Public Sub New(ByVal baseKey As RegistryKey)
        m_baseKey = baseKey
        ' With no saved values this becomes a rectangle at (-1,-1) sized -1 by -1, which
        ' HasPositioning rejects.
        m_windowPos = New Rectangle( _
            m_baseKey.GetValue(RVAL_LEFT, -1), _
            m_baseKey.GetValue(RVAL_TOP, -1), _
            m_baseKey.GetValue(RVAL_WIDTH, -1), _
            m_baseKey.GetValue(RVAL_HEIGHT, -1))
        m_topmost = m_baseKey.GetValue(RVAL_TOPMOST, False)
        m_sync = m_baseKey.GetValue(RVAL_SYNCHRONIZE, True)
    End Sub

    Public Sub LoadPositionAndShow(ByVal hwnd As IntPtr)
        Dim wp As New Win32.W32WindowPlacement
        ' Win32 requires length set to the structure size before either placement call.
        wp.length = Marshal.SizeOf(wp)
        ' Shows the window restored at the saved bounds, not minimized or maximized.
        wp.showCmd = Win32.SW_SHOWNORMAL
        ' Rectangle Right and Bottom are Left+Width and Top+Height, e.g. left 100 with width 400
        ' gives right 500.
        wp.normalPosition.left = m_windowPos.Left
        wp.normalPosition.top = m_windowPos.Top
        wp.normalPosition.right = m_windowPos.Right
        wp.normalPosition.bottom = m_windowPos.Bottom
        Win32.SetWindowPlacement(hwnd, wp)
    End Sub

    Public Sub SavePosition(ByVal hwnd As IntPtr)
        Dim wp As New Win32.W32WindowPlacement
        wp.length = Marshal.SizeOf(wp)
        Win32.GetWindowPlacement(hwnd, wp)
        ' Takes the normal (restored) bounds, so a window closed while maximized still saves its
        ' restored size; width and height are rebuilt from right-left and bottom-top.
        m_windowPos = New Rectangle(wp.normalPosition.left, wp.normalPosition.top, wp.normalPosition.right - wp.normalPosition.left, wp.normalPosition.bottom - wp.normalPosition.top)
        ' These writes are not wrapped in Try, so a registry failure here reaches the caller.
        m_baseKey.SetValue(RVAL_LEFT, m_windowPos.Left)
        m_baseKey.SetValue(RVAL_TOP, m_windowPos.Top)
        m_baseKey.SetValue(RVAL_WIDTH, m_windowPos.Width)
        m_baseKey.SetValue(RVAL_HEIGHT, m_windowPos.Height)
    End Sub

    Public Property AlwaysOnTop() As Boolean
        Get
            Return m_topmost
        End Get
        Set(ByVal value As Boolean)
            m_topmost = value
            ' The field changes even if the write fails, so the choice then lasts only for this
            ' session.
            Try
                m_baseKey.SetValue(RVAL_TOPMOST, value)
            Catch
            End Try
        End Set
    End Property

    Public ReadOnly Property HasPositioning() As Boolean
        Get
            ' Rejects the -1 defaults, and also bounds saved on a monitor left of or above the
            ' primary.
            If m_windowPos.Left < 0 OrElse m_windowPos.Top < 0 Then
                Return False
            End If
            ' E.g. 99x100 = 9900 fails and 100x100 = 10000 passes; the -1 by -1 default gives 1
            ' and also fails.
            If m_windowPos.Width * m_windowPos.Height < MIN_WINDOW_AREA Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Property SynchronizeView() As Boolean
        Get
            Return m_sync
        End Get
        Set(ByVal value As Boolean)
            ' Same write-through as AlwaysOnTop: the value is kept even if the registry write
            ' fails.
            m_sync = value
            Try
                m_baseKey.SetValue(RVAL_SYNCHRONIZE, value)
            Catch
            End Try
        End Set
    End Property

#Region " Private "
    Private Const RVAL_LEFT As String = "finderLeft"
    Private Const RVAL_TOP As String = "finderTop"
    Private Const RVAL_WIDTH As String = "finderWidth"
    Private Const RVAL_HEIGHT As String = "finderHeight"
    Private Const RVAL_TOPMOST As String = "finderTopMost"
    Private Const RVAL_SYNCHRONIZE As String = "finderSync"
    Private Const MIN_WINDOW_AREA As Integer = 10000

    Private m_baseKey As RegistryKey
    Private m_windowPos As Rectangle
    Private m_topmost As Boolean
    Private m_sync As Boolean

    ''' <summary>
    ''' Platform calls whose structures follow the Win32 WINDOWPLACEMENT, POINT and RECT layouts
    ''' field for field.
    ''' </summary>
    Private Class Win32
        Public Const SW_SHOWNORMAL As Integer = 1
        Public Declare Function GetWindowPlacement Lib "user32" (ByVal hwnd As IntPtr, ByRef lpwndpl As W32WindowPlacement) As Integer
        Public Declare Function SetWindowPlacement Lib "user32" (ByVal hwnd As IntPtr, ByRef lpwndpl As W32WindowPlacement) As Integer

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
        Public Structure W32WindowPlacement
            Public length As Integer
            Public flags As Integer
            Public showCmd As Integer
            Public minPosition As W32Point
            Public maxPosition As W32Point
            Public normalPosition As W32Rect
        End Structure
    End Class
#End Region

End Class
