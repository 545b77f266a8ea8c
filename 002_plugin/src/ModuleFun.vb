' Declares the program's bindings to native code. The first region uses Declare statements for
' Win32 user32, kernel32 and winmm functions. The second uses DllImport attributes for many
' entries in one math library, all sharing the DllPath constant and the StdCall convention. None
' of these members has a managed body: each call goes straight to native code, so arguments and
' results follow the marshalling rules of their declared types. Array-shaped data is declared as a
' ByRef Double or Int64 next to integer size parameters, and native objects come back as opaque
' IntPtr handles that are later passed back into the same library.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Module ModuleFun

#Region "API定义"
    '十、api定义
    Public Const DllPath As String = ".\Calculator\MathLib.dll"
    ''' <summary>
    ''' Declare Auto lets the platform pick the character set. The Boolean result is marshalled from
    ''' the 4-byte Win32 BOOL. The same hwnd and id pair must later be given to UnRegisterHotKey to
    ''' release the hot key.
    ''' </summary>
    Public Declare Auto Function RegisterHotKey Lib "user32.dll" _
            (ByVal hwnd As IntPtr, ByVal id As Integer,
             ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
    ''' <summary>
    ''' The Alias matters because export lookup is case-sensitive even though VB names are not. The
    ''' managed name with a capital R is bound to the exported UnregisterHotKey.
    ''' </summary>
    Public Declare Auto Function UnRegisterHotKey Lib "user32.dll" Alias "UnregisterHotKey" _
                             (ByVal hwnd As IntPtr, ByVal id As Integer) As Boolean
    ''' <summary>
    ''' No string is passed, so the default ANSI character set of a plain Declare has no effect
    ''' here. How dx and dy are read depends on the bits set in dwFlags.
    ''' </summary>
    Public Declare Sub mouse_event Lib "User32.dll" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal dwData As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' These are Module fields, so each is a single process-wide value shared by every caller, not
    ''' per-object state.
    ''' </summary>
    Private Input_Mouse As Boolean, Input_x As Integer, Input_y As Integer, Input_t As Long
    ''' <summary>
    ''' The StringBuilder is marshalled as a writable native buffer. uReturnLength should not exceed
    ''' its capacity, or the native side may write past what was allocated. A zero result means the
    ''' MCI command succeeded, and any other value is an MCI error code.
    ''' </summary>
    Public Declare Function mciSendStringA Lib "winmm.dll" (
        ByVal lpstrCommand As String, ByVal lpstrReturnString As StringBuilder, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer
    ''' <summary>
    ''' Changing the process working directory affects every relative path opened afterwards. That
    ''' can include the ".\" prefixed DllPath if the math library has not been loaded yet.
    ''' </summary>
    Public Declare Function SetCurrentDirectoryA Lib "kernel32" (ByVal lpPathName As String) As Long
    ''' <summary>
    ''' Win32 allows only one window to be locked at a time. Passing 0 as h releases the current
    ''' lock.
    ''' </summary>
    Public Declare Function LockWindowUpdate Lib "User32.dll" (ByVal h As Integer) As Boolean
    ''' <summary>
    ''' The x and y values are screen coordinates in pixels, not client coordinates of any window.
    ''' </summary>
    Public Declare Auto Function SetCursorPos Lib "User32.dll" (ByVal x As Integer, ByVal y As Integer) As Integer

    ''' <summary>
    ''' The Alias binds this name to LoadLibraryA, so LoadLibrary and LoadLibraryA reach the same
    ''' export with ANSI path marshalling. A failed load returns IntPtr.Zero, and each successful
    ''' load adds one to the module's reference count.
    ''' </summary>
    Public Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal PathName As String) As IntPtr
    Public Declare Function LoadLibraryA Lib "kernel32" (ByVal PathName As String) As IntPtr
    ''' <summary>
    ''' Declare Unicode sends the path as UTF-16. A path with characters outside the current ANSI
    ''' code page can therefore reach the loader intact through this entry.
    ''' </summary>
    Public Declare Unicode Function LoadLibraryW Lib "kernel32" (ByVal PathName As String) As IntPtr
    ''' <summary>
    ''' Each FreeLibrary undoes one successful LoadLibrary call. The module is unmapped only when
    ''' its reference count drops to zero.
    ''' </summary>
    Public Declare Function FreeLibrary Lib "kernel32" (ByVal h As IntPtr) As Boolean
    ''' <summary>
    ''' The kernel32 export takes only an ANSI name, which matches the default ANSI marshalling of
    ''' this Declare. The result is IntPtr.Zero when the module has no such export.
    ''' </summary>
    Public Declare Function GetProcAddress Lib "kernel32" (ByVal h As IntPtr, ByVal MethodName As String) As IntPtr
    ''' <summary>
    ''' Overload resolution on the fourth argument picks this String form or the Integer form below.
    ''' Here lParam is marshalled as a pointer to a temporary ANSI copy that lives only for the
    ''' duration of the synchronous SendMessageA call.
    ''' </summary>
    Public Declare Function SendMessageA Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    ''' <summary>
    ''' The Integer lParam is passed as a plain value with no conversion. Use this form for messages
    ''' whose lParam is a number or flag rather than text.
    ''' </summary>
    Public Declare Function SendMessageA Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' The result is a C BOOL declared as Integer, so callers test it against zero instead of
    ''' receiving a Boolean.
    ''' </summary>
    Public Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As IntPtr) As Integer
    ''' <summary>
    ''' The coordinates are screen positions. IntPtr.Zero comes back when no window lies under the
    ''' point.
    ''' </summary>
    Public Declare Function WindowFromPoint Lib "user32" (ByVal x As Integer, ByVal y As Integer) As IntPtr
    ''' <summary>
    ''' nMaxCount includes the terminating null, so it should not exceed the StringBuilder's
    ''' capacity. The return value is the number of characters copied, and 0 means no text or a
    ''' failure.
    ''' </summary>
    Public Declare Function GetWindowTextA Lib "user32" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
    ''' <summary>
    ''' The Alias binds this name to the ANSI export GetClassNameA, which follows the same buffer
    ''' and nMaxCount rules as GetWindowTextA above.
    ''' </summary>
    Public Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hWnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
    ''' <summary>
    ''' The EnumWindowProc delegate is called once for each child window before EnumChildWindows
    ''' returns. lParam is handed unchanged to every callback, and a callback that returns False
    ''' stops the enumeration early.
    ''' </summary>
    Public Declare Function EnumChildWindows Lib "user32" (ByVal hWndParent As IntPtr, ByVal lpEnumFunc As EnumWindowProc, ByVal lParam As IntPtr) As Boolean
    ''' <summary>
    ''' PostMessageA queues the message and returns at once without waiting for the target window to
    ''' process it.
    ''' </summary>
    Public Declare Function PostMessageA Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Public Declare Function PostMessageA Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' hwnd2 is the child after which the search starts, and IntPtr.Zero starts at the first child.
    ''' A Nothing string is marshalled as NULL, which matches any class or title.
    ''' </summary>
    Public Declare Function FindWindowExA Lib "user32" (ByVal hwnd As IntPtr, ByVal hwnd2 As IntPtr, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    ''' <summary>
    ''' Either argument may be Nothing, which is marshalled as NULL so that field matches any
    ''' window. The result is IntPtr.Zero when no top-level window matches.
    ''' </summary>
    Public Declare Function FindWindowA Lib "user32" Alias "FindWindowA" (ByVal ClassName As String, ByVal WindowTitle As String) As IntPtr
    ''' <summary>
    ''' hWndInsertAfter is declared as Integer so that special Win32 placement values can be passed
    ''' directly. Depending on the wFlags bits, the position or size arguments are ignored.
    ''' </summary>
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    ''' <summary>
    ''' Every device context obtained here must later go to ReleaseDC together with the same window
    ''' handle.
    ''' </summary>
    Public Declare Function GetDC Lib "User32.dll" (ByVal h As IntPtr) As IntPtr
    ''' <summary>
    ''' The parameter order follows Win32: k is the window handle that was given to GetDC, and h is
    ''' the device context being released.
    ''' </summary>
    Public Declare Function ReleaseDC Lib "User32.dll" (ByVal k As IntPtr, ByVal h As IntPtr) As Integer
    ''' <summary>
    ''' Passing IntPtr.Zero as rectPtr invalidates the whole client area. iserase is marshalled as a
    ''' 4-byte BOOL and decides whether the background is erased on the next paint.
    ''' </summary>
    Public Declare Function InvalidateRect Lib "User32.dll" (ByVal h As IntPtr, rectPtr As IntPtr, iserase As Boolean) As Boolean

#End Region

#Region "api定义"

    ''' <summary>
    ''' Returns an opaque native pointer that this module never dereferences. Every other api_Data2D
    ''' entry takes that pointer back as ptr. The native library is loaded lazily on the first call
    ''' to any DllImport entry, so a missing DllPath file shows up as an exception at that first
    ''' call, not at startup.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_Data2D_Create(m As Integer, n As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' vMin and vMax are output slots written by the native side through pointers to the caller's
    ''' variables.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_Data2D_GetMinMax(ptr As IntPtr, ByRef vMin As Double, ByRef vMax As Double)
    End Sub
    ''' <summary>
    ''' v arrives as a pointer to the caller's Double, so passing an array's first element hands
    ''' over that array's storage. The signature carries no length, so the buffer must cover
    ''' whatever the native side reads for the given handle and row.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_Data2D_SetRowValue(ptr As IntPtr, row As Integer, ByRef v As Double)
    End Sub
    ''' <summary>
    ''' The index parameter is named row here too, as in the row setter, and the same buffer rule
    ''' applies: v must cover what the native side reads.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_Data2D_SetColValue(ptr As IntPtr, row As Integer, ByRef v As Double)
    End Sub
    ''' <summary>
    ''' No index is given, so v is a pointer into a buffer that must cover everything the native
    ''' side reads for this handle.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_Data2D_SetValue(ptr As IntPtr, ByRef v As Double)
    End Sub
    ''' <summary>
    ''' v is an output buffer the native side writes into. The caller allocates it and must size it
    ''' before the call.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_Data2D_GetRowValue(ptr As IntPtr, row As Integer, ByRef v As Double)
    End Sub
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_Data2D_GetColValue(ptr As IntPtr, row As Integer, ByRef v As Double)
    End Sub
    ''' <summary>
    ''' This is the output counterpart of api_Data2D_SetValue, and its buffer must be large enough
    ''' for everything the handle holds.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_Data2D_GetValue(ptr As IntPtr, ByRef v As Double)
    End Sub
    ''' <summary>
    ''' Together with api_Data2D_GetColNum, this returns dimensions the caller can use to size
    ''' buffers before the Get calls above.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_Data2D_GetRowNum(ptr As IntPtr) As Integer
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_Data2D_GetColNum(ptr As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' This reads one element and returns it by value, so it needs no output buffer.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_Data2D_GetValueByIndex(ptr As IntPtr, i As Integer, j As Integer) As Double
    End Function
    ''' <summary>
    ''' This entry takes no argument, so whatever it releases is tracked inside the native library
    ''' rather than passed in by the caller.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_FreeAllHandle()
    End Sub
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_FreeHandle(h As IntPtr)
    End Sub
    ''' <summary>
    ''' Both arrays pass as pointers to their first element, with n as the element count. The native
    ''' side decides the direction of the copy.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_copy(ByRef a As Double, ByRef b As Double, n As Integer)
    End Sub
    ''' <summary>
    ''' The Boolean result is marshalled from a 4-byte native BOOL, unlike the single-byte flags
    ''' used elsewhere in this region.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function file_fileIsTXT(ByVal h As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' src and dst are raw pointers, so the caller must create the unmanaged string buffers and
    ''' release them afterwards. winToUbuntu travels as a single byte.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function file_transTxT(ByVal src As IntPtr, ByVal dst As IntPtr, winToUbuntu As Byte) As Boolean
    End Function

    ''' <summary>
    ''' From here on, most math_ entries take and return Double by value, with no buffers or
    ''' handles. For these, the returned Double is the only channel the signature offers for
    ''' out-of-domain results.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_igamma(s As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ibeta(z As Double, a As Double, b As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_InverseBeta(p As Double, a As Double, b As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_csc(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_acsc(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_csch(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_acsch(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_sec(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_expSign(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_logSign(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_asec(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_sech(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_asech(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_cot(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_acot(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_coth(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_acoth(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invErf(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_fresnelC(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_fresnelS(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_erf(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_erfc(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_gamma(x As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_zeta(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_RLowerIncompleteGamma(a As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_RUpperIncompleteGamma(a As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_InverseRUpperIncompleteGamma(a As Double, x As Double) As Double
    End Function
    ''' <summary>
    ''' The value comes back through ret, and the Boolean return is a separate status marshalled
    ''' from a 4-byte BOOL. isLower is also passed as a 4-byte BOOL.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_incompleteGamma(s As Double, z As Double, ByVal isLower As Boolean, ByRef ret As Double) As Boolean 'lower=true
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_mittagLeffler(alpha As Double, beta As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_hurwitzZeta(s As Double, a As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiZeta(phi As Double, k As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_dirichletBeta(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_dirichletEta(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_lngamma(x As Double) As Double
    End Function

    ''' <summary>
    ''' Like the neighbouring scalar entries, this runs entirely in native code, so any overflow to
    ''' infinity or NaN comes from the library, not from .NET arithmetic checks.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_hyperfactorial(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_barnesG(x As Double) As Double
    End Function
    ''' <summary>
    ''' This is a native call, not System.Math.Asinh, so its result follows the native
    ''' implementation and each call pays the interop transition cost.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_asinh(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_AiryAi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_AiryBi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_AiryGi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_AiryHi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_AiryAiZero(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_AiryBiZero(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_DiffAiryAiZero(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_DiffAiryBiZero(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_DiffAiryAi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_DiffAiryBi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_DiffAiryGi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_DiffAiryHi(x As Double) As Double
    End Function
    ''' <summary>
    ''' Both arguments are plain Doubles passed by value, so neither can be modified by the native
    ''' side.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_AGM(a As Double, x As Double) As Double
    End Function


    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ParabolicCylinderU(a As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ParabolicCylinderV(a As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ParabolicCylinderD(a As Double, x As Double) As Double
    End Function
    ''' <summary>
    ''' This is a native call, not System.Math.Acosh, so results follow the native library and each
    ''' call crosses the interop boundary.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_acosh(x As Double) As Double
    End Function

    ''' <summary>
    ''' math_sin, math_cos and math_tan are native calls, not System.Math methods, so they follow
    ''' the native implementation and cost an interop transition per call.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_sin(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_cos(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_tan(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_atanh(x As Double) As Double
    End Function
    ''' <summary>
    ''' These logarithms are native calls, not System.Math.Log10 or Log2, so their edge-case results
    ''' come from the native library.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_log10(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_log2(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_digamma(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_wrightOmega(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_wrightBessel(a As Double, b As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_lambertW(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invLambertW(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_beta(x As Double, y As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_sineIntegral(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_sinhIntegral(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_coshIntegral(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_cosineIntegral(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_logIntegral(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_expIntegralP(p As Double, x As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticF(phi As Double, k As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticK(k As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticE2(phi As Double, k As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticE(k As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticPI(n As Double, phi As Double, k As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticPI2(n As Double, k As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_bulirschCel(kc As Double, p As Double, a As Double, b As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_bulirschEl1(x As Double, kc As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_bulirschEl2(x As Double, kc As Double, a As Double, b As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_bulirschEl3(x As Double, kc As Double, p As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_heumannLambda(phi As Double, k As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRG(phi As Double, angle As Double, n As Double) As Double
    End Function
    ''' <summary>
    ''' The order n is declared as Double, so the signature itself allows non-integer values and any
    ''' restriction is left to the native side.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_polyGamma(n As Double, x As Double) As Double
    End Function


    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRF(x As Double, y As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRC(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRK(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRE(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRM(x As Double, y As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRJ(x As Double, y As Double, z As Double, rho As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ellipticRD(x As Double, y As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiTheta1(z As Double, q As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiTheta2(z As Double, q As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiTheta3(z As Double, q As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiTheta4(z As Double, q As Double) As Double
    End Function
    ''' <summary>
    ''' The Bessel-family orders are Doubles at the boundary, unlike the Integer degree of the
    ''' polynomial entries further down.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_BesselJ(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_BesselY(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_BesselI(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_BesselK(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiEllipticAm(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiEllipticSn(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiEllipticCn(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_jacobiEllipticDn(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_SphericalBesselJ(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_SphericalBesselY(n As Double, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_Hypergeometric0F1(a As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_Hypergeometric1F1(a As Double, b As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_Hypergeometric2F1(a As Double, b As Double, c As Double, z As Double) As Double
    End Function
    ''' <summary>
    ''' a and b are pointers to the first elements of two coefficient arrays whose lengths are given
    ''' by an and bn. x is a single value.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_Hypergeometric_mFn(ByRef a As Double, an As Integer, ByRef b As Double, bn As Integer, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_hypergeometricU(ByVal a As Double, ByVal b As Double, ByVal z As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_whittakerM(a As Double, b As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_whittakerW(a As Double, b As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_StruveH(v As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_StruveL(v As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_Clausen(n As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ClausenC(n As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_ClausenS(n As Double, z As Double) As Double
    End Function
    ''' <summary>
    ''' The degree n is an Int32 here, unlike the Double orders of the Bessel and Clausen entries,
    ''' so fractional values cannot be passed.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_polyLaguerre(n As Integer, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_polyHermite(n As Integer, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_polyLegendre(n As Integer, x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_expIntegral(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_pow(x As Double, y As Double) As Double
    End Function
    ''' <summary>
    ''' The complex argument goes in as two Doubles by value, and the complex result comes out
    ''' through two ByRef Doubles written by the native side.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub math_erfz(ByVal xreal As Double, ByVal ximag As Double, ByRef yreal As Double, ByRef yimag As Double)
    End Sub
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_polyLogarithm2(x As Double) As Double
    End Function
    ''' <summary>
    ''' a and x are inputs sized by aSize and xSize. y has no length of its own, so the caller's
    ''' buffer must hold everything the native side writes for the xSize inputs.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub math_polyValue(ByRef a As Double, ByRef x As Double, ByRef y As Double, ByVal aSize As Integer, ByVal xSize As Integer)
    End Sub
    ''' <summary>
    ''' x and y are inputs of length xSize, a is an output buffer of aSize Doubles, and the Double
    ''' return is a separate scalar result.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_polyFit(ByRef x As Double, ByRef y As Double, ByRef a As Double,
                                 ByVal xSize As Integer, ByVal aSize As Integer) As Double
    End Function
    ''' <summary>
    ''' data is passed as one contiguous block described by rowNum and colNum. A VB two-dimensional
    ''' Double array passed by its first element is laid out row by row. c is a caller-allocated
    ''' output.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_supersphereFit(ByRef data As Double, ByVal rowNum As Integer, ByVal colNum As Integer, ByRef c As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invErfi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invErfc(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invLnErfi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_erfi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_dawson(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_lnErfi(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invGamma(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invZeta(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invSinhIntegral(x As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_invCoshIntegral(x As Double) As Double
    End Function

    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_angerJ(v As Double, z As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_weberE(v As Double, z As Double) As Double
    End Function
    ''' <summary>
    ''' The first four Doubles are scalar inputs. t and y are output buffers that must each hold at
    ''' least n Doubles.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub math_calcUnsymSin(A As Double, s As Double, wl As Double, wr As Double, ByRef t As Double, ByRef y As Double, n As Integer)
    End Sub
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_voigtFunK(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_voigtFunL(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_voigtDiffKX(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_voigtDiffKY(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_voigtDiffLX(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_voigtDiffLY(x As Double, y As Double) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_goodwinStaton(x As Double) As Double
    End Function

    ''' <summary>
    ''' a and b each arrive as a pointer plus a row and column count. x is an output buffer, and the
    ''' Boolean return is a 4-byte status.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_solveLineEqu(ByRef a As Double, ByVal aRow As Integer, ByVal aCol As Integer,
                                      ByRef b As Double, ByVal bRow As Integer, ByVal bCol As Integer,
                                      ByRef x As Double) As Boolean
    End Function
    ''' <summary>
    ''' xReal and xImag are parallel output buffers for the real and imaginary parts. The Integer
    ''' return is a separate count or status from the native side.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_solvePolyRoot(ByRef a As Double, ByVal n As Integer, ByRef xReal As Double, ByRef xImag As Double) As Integer
    End Function
    ''' <summary>
    ''' index and a are array pointers. aSize and n give sizes, and s is a scalar.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_lendingRate(ByRef index As Integer, ByRef a As Double, s As Double, aSize As Integer, n As Integer) As Double
    End Function
    '获取两个顶点间的最短路径，返回值代表是否成功求解
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function progMinimumDistance1(ByRef verA As Integer, ByRef verB As Integer, ByRef weight As Double,
                       ByVal n As Integer, ByVal startVer As Integer, ByVal endVer As Integer, ByRef outPath As Integer, ByRef outSize As Integer, ByRef outDist As Double) As SolutionState_E
    End Function
    '获取两个顶点间的最短路径，返回值代表是否成功求解
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function progMinimumDistance2(ByRef weight As Double,
                       ByVal row As Integer, ByVal col As Integer, ByVal startVer As Integer, ByVal endVer As Integer, ByRef outPath As Integer, ByRef outSize As Integer, ByRef outDist As Double) As SolutionState_E
    End Function
    ''' <summary>
    ''' The data_ statistics entries take a pointer to the first of n Doubles and return one Double
    ''' computed over them.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_calcDataMean(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_calcDataMedian(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_calcDataStd(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_calcDataSkewness(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_calcDataKurtosis(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    ''' <summary>
    ''' x, realP and preP are output buffers the caller must allocate. The Integer return is
    ''' reported separately from them.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_normQQData(ByRef data As Double, ByVal n As Integer, ByRef x As Double, ByRef realP As Double, ByRef preP As Double) As Integer
    End Function
    ''' <summary>
    ''' pValue, outW, outU and outSigma are outputs. isSF is a one-byte flag, and the Boolean result
    ''' is a 4-byte status.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_normTestByShapiroWilk(ByRef x As Double, ByVal n As Integer, ByRef pValue As Double, ByRef outW As Double, ByRef outU As Double,
                                ByRef outSigma As Double, isSF As Byte) As Boolean
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_normTestByJarqueBera(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_normTestByAndersonDarling(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    '均值角度
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_calcMeanAngle(ByRef x As Double, ByVal n As Integer) As Double
    End Function
    ''' <summary>
    ''' p1, p2, n1 and n2 each point to dataDim Doubles. outPt must hold outPointNum points of
    ''' dataDim Doubles each, since the native side writes them all.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub data_calcSmoothLineIn2Point(ByRef p1 As Double, ByRef p2 As Double, ByRef n1 As Double, ByRef n2 As Double,
                                         ByVal dataDim As Integer, ByVal outPointNum As Integer,
                                         ByRef outPt As Double)
    End Sub

    '数据降噪
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_DataSmooth(ByRef data As Double, ByRef x As Double,
                                         ByVal radius As Double, ByVal weight As Double, ByVal smoothNum As Integer,
                                         ByVal row As Integer, ByVal col As Integer)
    End Sub
    ''' <summary>
    ''' data, runType and path are array pointers. dimData and dimRunType give sizes, and threadNum
    ''' controls native-side parallelism.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_Prog_SolveTSP(ByRef data As Double, ByRef runType As Integer, ByRef path As Double,
                 dimData As Integer, dimRunType As Integer, threadNum As Integer) As Double
    End Function
    ''' <summary>
    ''' The three sizes am, an and bn describe a and b. x is an output buffer the caller allocates
    ''' before the call.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_solveLineEquation(ByRef a As Double, ByRef b As Double, am As Integer, an As Integer, bn As Integer, ByRef x As Double)
    End Sub

    ''' <summary>
    ''' num and den point to Int64 arrays whose lengths are numSize and denSize. negative is
    ''' marshalled as a 4-byte BOOL, and the result is an opaque handle.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function fraction_create(ByRef num As Int64,
        ByVal numSize As Integer, ByRef den As Int64, ByVal denSize As Integer,
        ByVal negative As Boolean) As IntPtr
    End Function
    ''' <summary>
    ''' tp selects the operation applied to the handle and the two Int64 values, and the result
    ''' comes back as another IntPtr handle.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function fraction_fun(ByVal a As IntPtr, ByVal v1 As Int64, ByVal v2 As Int64, ByVal tp As Integer) As IntPtr
    End Function
    '已进行了分子分母的GCD
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function fraction_fun2(ByVal a As IntPtr, ByVal b As IntPtr, ByVal tp As Integer, ByRef flag As Boolean) As IntPtr
    End Function
    ''' <summary>
    ''' This compares two handles and returns the outcome as an Integer. The code here does not fix
    ''' the meaning of each value.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function fraction_compare(ByVal a As IntPtr, ByVal b As IntPtr) As Integer
    End Function
    '返回1/a+1/(a+1)+...
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function fraction_InvSum(ByRef a As Int64, ByVal b As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' var is a pointer to the caller's Integer storage, into which the native side writes values
    ''' describing a.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub fraction_attribute(ByVal a As IntPtr, ByRef var As Integer)
    End Sub
    ''' <summary>
    ''' num and den receive the handle's data through pointers to the caller's Int64 storage, which
    ''' must be large enough for what is written.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub fraction_data(ByVal a As IntPtr, ByRef num As Int64, ByRef den As Int64)
    End Sub

    ''' <summary>
    ''' num is an Int64 output buffer, and n receives a count written by the native side.
    ''' precisionNum bounds the conversion, and the Integer return is a separate result.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function fraction_ToFloat(ByVal a As IntPtr, ByRef num As Int64, ByRef n As Integer, ByVal precisionNum As Integer) As Integer
    End Function
    '返回矩阵a按行查找的最大元素及其下标
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub matrix_findMaxIndexByRow(a As IntPtr, ByRef x As Double, ByRef index As Double, m As Integer, n As Integer)
    End Sub
    ''' <summary>
    ''' The three sizes fit an (am×an)·(an×bn) layout, so c would need room for am×bn Doubles. All
    ''' three arrays pass as pointers to their first element.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub matrix_dot(ByRef a As Double, ByRef b As Double, ByRef c As Double, am As Integer, an As Integer, bn As Integer)
    End Sub
    ''' <summary>
    ''' tagPoint, dist and weight describe num items. xyz is an output buffer the native side writes
    ''' the result into.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub pose_locationBy3D(ByRef tagPoint As Double, ByRef dist As Double, ByRef weight As Double, num As Integer, ByRef xyz As Double)
    End Sub
    '威布尔分布的最大似然参数估计
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub weibullFit(ByRef x As Double, ByRef f As Double, m As Integer, n As Integer, ByRef var As Double)
    End Sub
    ''' <summary>
    ''' Only a pointer to one Int64 is passed, with no length, so the native side reads what it
    ''' expects from that location.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_CreateByValue(ByRef v As Int64) As IntPtr
    End Function
    ''' <summary>
    ''' vn gives the length of the Int64 run that starts at v. negative is a single byte, unlike
    ''' fraction_create, whose negative is a 4-byte BOOL.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_CreateByValue2(ByRef v As Int64, ByVal vn As Integer,
               ByVal vpow As Int64, ByVal negative As Byte) As IntPtr
    End Function
    ''' <summary>
    ''' var receives Int64 values describing the handle, written through a pointer to the caller's
    ''' storage.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub hp_Attribute(ByVal hp As IntPtr, ByRef var As Int64)
    End Sub
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub hp_GetValue(ByVal hp As IntPtr, ByRef v As Int64)
    End Sub
    ''' <summary>
    ''' The FractionFun_E value is passed as its underlying integer, so the native side must agree
    ''' on that numbering. The result is a new handle.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_Fun2(x As IntPtr, y As IntPtr, tp As ModuleHighPrecision.FractionFun_E, precisionNum As Integer) As IntPtr
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_Fun1(x As IntPtr, tp As ModuleHighPrecision.FractionFun_E, precisionNum As Integer) As IntPtr
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_Pow(x As IntPtr, n As Int64, precisionNum As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' hp_Compare, hp_IsEqu and hp_CompareZero all return a raw Byte. Nothing converts these
    ''' results to Boolean automatically, so callers interpret the byte values themselves.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_Compare(ByVal x As IntPtr, ByVal y As IntPtr) As Byte
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_IsEqu(ByVal x As IntPtr, ByVal y As IntPtr) As Byte
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function hp_CompareZero(ByVal x As IntPtr) As Byte
    End Function
    ''' <summary>
    ''' x and y are input arrays of lengths xn and yn. rx and ry are caller-allocated output buffers
    ''' for the transformed data.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub data_FFT(ByRef x As Double, ByVal xn As Integer, ByRef y As Double, ByVal yn As Integer, ByRef rx As Double, ByRef ry As Double)
    End Sub
    ''' <summary>
    ''' This has the same buffer layout as data_FFT, with inputs x and y and outputs rx and ry, so
    ''' the two calls can be used as a pair.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub data_InvFFT(ByRef x As Double, ByVal xn As Integer, ByRef y As Double, ByVal yn As Integer, ByRef rx As Double, ByRef ry As Double)
    End Sub
    '绘制傅里叶变换幅频图
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function data_plotFFT(ByRef x As Double, ByVal xn As Integer, ByVal fs As Double, ByRef rx As Double, ByRef ry As Double) As Integer
    End Function
    '滤波器根据FFT
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub data_FilterByFFT(ByRef x As Double, ByRef y As Double,
                                ByVal minF As Double, ByVal maxF As Double, ByVal fs As Double,
                                ByVal zero As Double, ByVal n As Integer)
    End Sub
    ''' <summary>
    ''' Both inputs form one xRow by xCol grid, and xImagSize sizes the imaginary part separately.
    ''' yReal and yImag must be allocated for the full output, and threadNum sets native
    ''' parallelism.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub data_FFT2D(ByRef xReal As Double, ByRef xImag As Double, ByVal xRow As Integer, ByVal xCol As Integer,
                          ByVal xImagSize As Integer, ByRef yReal As Double, ByRef yImag As Double, threadNum As Integer)
    End Sub
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub data_InvFFT2D(ByRef xReal As Double, ByRef xImag As Double, ByVal xRow As Integer, ByVal xCol As Integer,
                          ByVal xImagSize As Integer, ByRef yReal As Double, ByRef yImag As Double, threadNum As Integer)
    End Sub
    ''' <summary>
    ''' The delegate is marshalled as a native function pointer that stays valid only for this call,
    ''' because the marshaller keeps the delegate alive just until the call returns. a and b are
    ''' passed by pointer, and y is an output.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub math_Integral(f As ModuleFun2.FunPtr, ByRef a As Double, ByRef b As Double, ByVal n As Integer, ByRef y As Double)
    End Sub
    ''' <summary>
    ''' Unlike math_Integral, the bounds pass by value and the result is returned directly. The
    ''' delegate must still outlive only this call.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function math_Integral1D(f As ModuleFun2.FunPtr, ByVal a As Double, ByVal b As Double, ByVal n As Integer) As Double
    End Function

    '四阶龙格库塔微分方程求解
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub math_SolveODE45(ByVal f As ModuleFun2.ODEFunPtr,
                               ByVal x0 As Double, ByRef y0 As Double, ByVal yn As Integer,
                               ByRef outX As Double, ByRef outY As Double, ByVal num As Integer, ByVal minStep As Double)
    End Sub
    '时间复杂度O(n)
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub data_sort(ByRef data As Double, ByVal dataSize As Integer, ByRef outIndex As Integer, ByVal ascendingOrder As Byte)
    End Sub

    ''' <summary>
    ''' verA, verB and weight are parallel arrays describing n edges. The returned handle is what
    ''' progSP_calcWeight, progSP_getPath and progSP_calcSPError take as sp.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function progSP_Create(ByRef verA As Integer, ByRef verB As Integer, ByRef weight As Double,
                       ByVal n As Integer, ByVal startVer As Integer, ByVal ednVer As Integer) As IntPtr
    End Function
    '最短路径,3D路径
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_TSP_initBy3DPosition(ByRef xyz As Double, ByVal n As Integer) As IntPtr
    End Function
    '最短路径
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_TSP_initBy2DPosition(ByRef xy As Double, ByVal n As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' The returned handle is the tsp argument that api_TSP_calcTSPError and api_TSP_getPath
    ''' expect.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_TSP_initByWeight(ByRef weight As Double, ByVal n As Integer) As IntPtr
    End Function
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_TSP_calcTSPError(ByVal tsp As IntPtr, ByRef var As Double) As Double
    End Function
    ''' <summary>
    ''' This entry takes no handle: it reads n points of dims coordinates and writes pathID into a
    ''' caller-allocated buffer of pathNum Integers.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function api_TSP_clacTSP(ByRef xyz As Double, ByVal n As Integer, ByVal dims As Integer, ByRef pathID As Integer, pathNum As Integer) As Double
    End Function
    ''' <summary>
    ''' var points to a caller-allocated Integer buffer. Nothing in the signature gives its length,
    ''' so it must cover the whole path the handle holds.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Sub api_TSP_getPath(tsp As IntPtr, ByRef var As Integer)
    End Sub

    ''' <summary>
    ''' The weight block is passed with an explicit row and column count instead of edge lists. The
    ''' resulting handle works with the same progSP_ calls as progSP_Create.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function progSP_Create2(ByRef weight As Double,
                       ByVal row As Integer, ByVal col As Integer, ByVal startVer As Integer, ByVal ednVer As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' weight is passed by pointer, so the native side may read or write a buffer there. The Double
    ''' return is a separate scalar.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function progSP_calcWeight(sp As IntPtr, ByRef weight As Double) As Double
    End Function
    ''' <summary>
    ''' The Integer return can tell the caller how much of outPathID the native side filled.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function progSP_getPath(sp As IntPtr, ByRef outPathID As Integer) As Integer
    End Function
    ''' <summary>
    ''' var receives output through a pointer to the caller's storage. The Double return is reported
    ''' separately.
    ''' </summary>
    <DllImport(DllPath, CallingConvention:=CallingConvention.StdCall)>
    Public Function progSP_calcSPError(sp As IntPtr, ByRef var As Double) As Double
    End Function
#End Region

End Module
