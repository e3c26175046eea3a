''' <summary>
''' Keeps a window's position and always-on-top setting in registry values under a key the caller
''' supplies. The constructor reads all values once, substituting -1 for a missing position and
''' False for the flag. HasPositioning says whether the stored rectangle is usable, and
''' LoadPositionAndShow hands that rectangle to SetWindowPlacement. SavePosition reads the live
''' placement back, updating the cached rectangle and the registry together. AlwaysOnTop writes
''' through on every set and ignores registry errors.
''' </summary>
Public Class CResListOptions
    ''' <summary>
    ''' These structures mirror the Win32 WINDOWPLACEMENT, POINT and RECT layouts field for field,
    ''' so their order and types must not change or the placement calls read the wrong memory.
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
        ''' The structure is passed ByRef so the filled-in placement comes back to the caller.
        ''' </summary>
        Public Declare Function GetWindowPlacement Lib "user32" ( _
         ByVal hwnd As IntPtr, _
         ByRef lpwndpl As W32WindowPlacement _
         ) As Integer
    End Class

    ' -- registry value constants --
    Private Const RVAL_LEFT As String = "reslistLeft"
    Private Const RVAL_TOP As String = "reslistTop"
    Private Const RVAL_WIDTH As String = "reslistWidth"
    Private Const RVAL_HEIGHT As String = "reslistHeight"
    Private Const RVAL_TOPMOST As String = "reslistTopMost"

    ' -- member constants --
    Private Const MIN_WINDOW_AREA As Integer = 10000

    ' -- member variables --
    Private m_baseKey As Microsoft.Win32.RegistryKey
    Private m_windowPos As Rectangle
    Private m_topmost As Boolean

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
        ' A missing value gives -1 for each edge and size, which HasPositioning rejects, and False
        ' for the flag.
        m_topmost = m_baseKey.GetValue(RVAL_TOPMOST, False)

        ' -- initialize --
        Return
    End Sub

    ' -- public members --

    Public Sub LoadPositionAndShow(ByVal hwnd As IntPtr)
        ' -- local variables --
        Dim w32wndpl As Win32.W32WindowPlacement

        ' -- initialize --
        w32wndpl = New Win32.W32WindowPlacement()
        ' The API needs length set to the structure's size before the call.
        w32wndpl.length = System.Runtime.InteropServices.Marshal.SizeOf(w32wndpl)
        w32wndpl.showCmd = Win32.SW_SHOWNORMAL
        ' The cached rectangle is converted to edges: Right and Bottom are Left + Width and Top +
        ' Height.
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
    ''' normal size. The registry writes here are not wrapped in Try, so their errors reach the
    ''' caller.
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
        ' For a normal rectangle from (50, 60) to (450, 360) this writes 50, 60, 400 and 300.
        m_baseKey.SetValue(RVAL_LEFT, m_windowPos.Left)
        m_baseKey.SetValue(RVAL_TOP, m_windowPos.Top)
        m_baseKey.SetValue(RVAL_WIDTH, m_windowPos.Width)
        m_baseKey.SetValue(RVAL_HEIGHT, m_windowPos.Height)

        Return
    End Sub

    Public Property AlwaysOnTop() As Boolean
        Get
            Return m_topmost
        End Get
        Set(ByVal Value As Boolean)
            m_topmost = Value
            ' The field is set before the write, so the getter returns the new value for the
            ' session even if the registry write fails.
            Try
                m_baseKey.SetValue(RVAL_TOPMOST, Value)
            Catch
                ' -- chomp errors --
            End Try
            Return
        End Set
    End Property

    Public ReadOnly Property HasPositioning() As Boolean
        Get
            ' Rejects the -1 defaults and any other negative origin. After that, an 80 by 100
            ' window (8000) is too small, while 100 by 100 (10000) passes.
            If m_windowPos.Left < 0 OrElse m_windowPos.Top < 0 Then
                Return False
            End If
            If (m_windowPos.Width * m_windowPos.Height) < MIN_WINDOW_AREA Then
                Return False
            End If
            Return True
        End Get
    End Property

End Class
