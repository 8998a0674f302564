/*
 * Declares the Win32 entry points, structures and constants that the dialog classes pass to
 * user32, gdi32, kernel32 and shell32. The structs use sequential layout so their fields marshal
 * in declaration order. The Unicode-marked structs pair with the W entry points, so strings cross
 * as UTF-16. Most constants are standard Win32 values; a few text and charset values come from
 * FixedValues and Win32 instead. WindowExists and ValidPointer give callers one place to test
 * handles before sending messages.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace XMsgLib.Dlg.DlgClasses
{
    /// <summary>
    /// The Win32 functions, structs and constants that the dialog classes call, in the forms they
    /// call them.
    /// </summary>
    internal static class NativeMethods
    {
        #region Button numbers
        /// <summary>First standard message box button id (IDOK); index = id - MbButton1.</summary>
        internal const int MbButton1 = 1;
        /// <summary>Count of standard message box buttons (IDOK to IDCONTINUE).</summary>
        internal const int MbButtonCount = FixedValues.STD_BUTTON_TYPE_COUNT;
        /// <summary>Index of the first auxiliary button.</summary>
        internal const int MbButtonAUX1 = FixedValues.STD_BUTTON_TYPE_COUNT;
        /// <summary>Horizontal gap between auxiliary buttons.</summary>
        internal const int MbButtonSpacingX = FixedValues.DLG_BUTTON_SPACE_X;
        /// <summary>Gap before the first auxiliary button.</summary>
        internal const int MbButtonMarginX = FixedValues.DLGSIZE_BTN_RIGHT;
        #endregion

        #region Constants
        /// <summary>
        /// Window styles are uint because CreateWindowEx is declared with uint style arguments
        /// here; WS_POPUP sets the top bit, which would not fit a positive int.
        /// </summary>
        internal const uint WS_POPUP = 0x80000000;
        internal const uint WS_CHILD = 0x40000000;
        internal const uint WS_VISIBLE = 0x10000000;
        internal const uint WS_TABSTOP = 0x00010000;
        /// <summary>
        /// Keeps a child control from sending WM_PARENTNOTIFY to the dialog when it is created or
        /// destroyed.
        /// </summary>
        internal const uint WS_EX_NOPARENTNOTIFY = 0x00000004;
        /// <summary>
        /// Gives the edit box a thin three-dimensional border.
        /// </summary>
        internal const uint WS_EX_STATICEDGE = 0x00020000;
        /// <summary>
        /// Without this style a static control sends no STN_CLICKED, so link clicks would never
        /// reach CtrlClickProcessed.
        /// </summary>
        internal const uint SS_NOTIFY = 0x00000100;
        /// <summary>
        /// A static style value rather than a single bit, so it must not be combined with other SS
        /// alignment values.
        /// </summary>
        internal const uint SS_LEFTNOWORDWRAP = 0x0000000C;
        internal const uint SS_NOPREFIX = 0x00000080;
        /// <summary>
        /// Zero, so ORing it into a style changes nothing; left alignment is the default.
        /// </summary>
        internal const uint ES_LEFT = 0x0000;
        /// <summary>
        /// Tested in TextBox.InsertControl to choose vertical or horizontal auto-scroll.
        /// </summary>
        internal const uint ES_MULTILINE = 0x0004;
        internal const uint ES_AUTOVSCROLL = 0x0040;
        internal const uint ES_AUTOHSCROLL = 0x0080;
        /// <summary>
        /// The button toggles its own check mark on each click, which CheckBox mirrors in
        /// checkstate.
        /// </summary>
        internal const uint BS_AUTOCHECKBOX = 0x00000003;
        internal const uint TTS_ALWAYSTIP = 0x01;
        internal const uint TTS_NOPREFIX = 0x02;
        /// <summary>
        /// Draws the tooltip as a speech balloon instead of a rectangle.
        /// </summary>
        internal const uint TTS_BALLOON = 0x40;
        /// <summary>
        /// With this flag TOOLINFO.uId holds the control's window handle rather than an
        /// application-chosen ID.
        /// </summary>
        internal const uint TTF_IDISHWND = 0x0001;
        /// <summary>
        /// Makes the tooltip subclass the tool window so it sees mouse messages directly.
        /// </summary>
        internal const uint TTF_SUBCLASS = 0x0010;
        /// <summary>
        /// Typed uint to match the CreateWindowEx declaration; passed for all four geometry
        /// arguments of the tooltip window.
        /// </summary>
        internal const uint CW_USEDEFAULT = 0x80000000;

        /// <summary>
        /// wParam carries the font handle and a non-zero lParam asks the control to redraw at once.
        /// </summary>
        internal const int WM_SETFONT = 0x0030;
        internal const int BM_SETCHECK = 0x00F1;
        /// <summary>
        /// Sets the width at which tooltip text wraps; without it text stays on one line.
        /// </summary>
        internal const int TTM_SETMAXTIPWIDTH = 0x0418;
        /// <summary>
        /// The wide form matches the Unicode TOOLINFO, whose lpszText is marshalled as LPWStr.
        /// </summary>
        internal const int TTM_ADDTOOLW = 0x0432;

        /// <summary>
        /// Zero, so it only documents intent when ORed into a DrawText format.
        /// </summary>
        internal const uint DT_LEFT = 0x0000;
        internal const uint DT_SINGLELINE = 0x0020;
        /// <summary>
        /// Taken from the Win32 class so both classes share one value.
        /// </summary>
        internal const uint DT_CALCRECT = Win32.DT_CALCRECT;
        internal const uint DT_NOPREFIX = Win32.DT_NOPREFIX;

        /// <summary>
        /// Width of a vertical scroll bar's arrow, used as the margin unit when capping control
        /// widths.
        /// </summary>
        internal const int SM_CXHSCROLL = 21;
        /// <summary>
        /// Height of a menu check mark; CheckBox adds two of these to its width for the box and
        /// gap.
        /// </summary>
        internal const int SM_CYMENUCHECK = 72;
        /// <summary>
        /// With these SetWindowPos ignores cx, cy and the insert-after handle, so MoveButton passes
        /// zeros.
        /// </summary>
        internal const uint SWP_NOSIZE = 0x0001;
        internal const uint SWP_NOZORDER = 0x0004;
        /// <summary>
        /// Negative offsets select the style words rather than per-window extra bytes.
        /// </summary>
        internal const int GWL_STYLE = -16;
        internal const int GWL_EXSTYLE = -20;
        /// <summary>
        /// Font weights on the 0 to 1000 scale used by LOGFONT.lfWeight.
        /// </summary>
        internal const int FW_NORMAL = 400;
        internal const int FW_BOLD = 700;
        /// <summary>
        /// A system cursor ID passed as an integer to LoadCursor with a null instance, so the
        /// cursor is shared and is not destroyed.
        /// </summary>
        internal const int IDC_HAND = 32649;
        /// <summary>
        /// Show command for ShellExecute when a link is opened.
        /// </summary>
        internal const int SW_SHOW = 5;
        internal const int DEFAULT_CHARSET = Win32.DEFAULT_CHARSET;
        #endregion

        #region Structs
        /// <summary>
        /// Screen or client coordinates, depending on the call; MoveButton converts one into the
        /// other in place.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        internal struct POINT
        {
            public int x;
            public int y;
            public POINT(int x, int y) { this.x = x; this.y = y; }
        }

        /// <summary>
        /// Win32 edges with exclusive right and bottom; AuxCtrl later reuses right and bottom as
        /// width and height.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        internal struct RECT
        {
            public int left;
            public int top;
            public int right;
            public int bottom;
            public RECT(int left, int top, int right, int bottom)
            { this.left = left; this.top = top; this.right = right; this.bottom = bottom; }
        }

        /// <summary>
        /// Width and height pair, also used by DlgDimensions for positions.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        internal struct SIZE
        {
            public int cx;
            public int cy;
            public SIZE(int cx, int cy) { this.cx = cx; this.cy = cy; }
        }

        /// <summary>
        /// Under Unicode the char fields marshal as two-byte WCHARs, matching the layout
        /// GetTextMetricsW fills.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct TEXTMETRIC
        {
            public int tmHeight;
            public int tmAscent;
            public int tmDescent;
            public int tmInternalLeading;
            public int tmExternalLeading;
            public int tmAveCharWidth;
            public int tmMaxCharWidth;
            public int tmWeight;
            public int tmOverhang;
            public int tmDigitizedAspectX;
            public int tmDigitizedAspectY;
            public char tmFirstChar;
            public char tmLastChar;
            public char tmDefaultChar;
            public char tmBreakChar;
            public byte tmItalic;
            public byte tmUnderlined;
            public byte tmStruckOut;
            public byte tmPitchAndFamily;
            public byte tmCharSet;
        }

        /// <summary>
        /// cbSize must be set from Marshal.SizeOf before sending, or the tooltip control rejects
        /// the tool.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct TOOLINFO
        {
            public int cbSize;
            public uint uFlags;
            public IntPtr hwnd;
            public IntPtr uId;
            public RECT rect;
            public IntPtr hinst;
            /// <summary>
            /// Marshalled as a pointer to a UTF-16 copy that lives only for the duration of the
            /// SendMessage call.
            /// </summary>
            [MarshalAs(UnmanagedType.LPWStr)] public string lpszText;
            public IntPtr lParam;
            public IntPtr lpReserved;
        }

        /// <summary>
        /// The extended form adds szDeviceName; cbSize must be set before GetMonitorInfoW so it
        /// knows which form to fill.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct MONITORINFOEX
        {
            public int cbSize;
            public RECT rcMonitor;
            public RECT rcWork;
            public uint dwFlags;
            /// <summary>
            /// Fixed 32-character inline buffer, as the native struct has no pointer here.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] public string szDeviceName;
        }

        /// <summary>
        /// dmSize should be set to the marshalled size before EnumDisplaySettingsW is called.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct DEVMODE
        {
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] public string dmDeviceName;
            public short dmSpecVersion;
            public short dmDriverVersion;
            public short dmSize;
            public short dmDriverExtra;
            public int dmFields;
            public int dmPositionX;
            public int dmPositionY;
            public int dmDisplayOrientation;
            public int dmDisplayFixedOutput;
            public short dmColor;
            public short dmDuplex;
            public short dmYResolution;
            public short dmTTOption;
            public short dmCollate;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] public string dmFormName;
            public short dmLogPixels;
            public int dmBitsPerPel;
            public int dmPelsWidth;
            public int dmPelsHeight;
            public int dmDisplayFlags;
            public int dmDisplayFrequency;
            public int dmICMMethod;
            public int dmICMIntent;
            public int dmMediaType;
            public int dmDitherType;
            public int dmReserved1;
            public int dmReserved2;
            public int dmPanningWidth;
            public int dmPanningHeight;
        }

        /// <summary>
        /// lfFaceName is an inline 32-character buffer including the terminator, so longer names
        /// are cut.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct LOGFONT
        {
            public int lfHeight;
            public int lfWidth;
            public int lfEscapement;
            public int lfOrientation;
            public int lfWeight;
            public byte lfItalic;
            public byte lfUnderline;
            public byte lfStrikeOut;
            public byte lfCharSet;
            public byte lfOutPrecision;
            public byte lfClipPrecision;
            public byte lfQuality;
            public byte lfPitchAndFamily;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] public string lfFaceName;
        }

        /// <summary>
        /// Embeds five LOGFONTs by value; cbSize must equal this marshalled size for
        /// SystemParametersInfoW to accept it.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct NONCLIENTMETRICS
        {
            public int cbSize;
            public int iBorderWidth;
            public int iScrollWidth;
            public int iScrollHeight;
            public int iCaptionWidth;
            public int iCaptionHeight;
            public LOGFONT lfCaptionFont;
            public int iSmCaptionWidth;
            public int iSmCaptionHeight;
            public LOGFONT lfSmCaptionFont;
            public int iMenuWidth;
            public int iMenuHeight;
            public LOGFONT lfMenuFont;
            public LOGFONT lfStatusFont;
            public LOGFONT lfMessageFont;
        }

        /// <summary>
        /// The display and type name buffers are fixed at 260 and 80 characters, as in the native
        /// struct.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct SHFILEINFO
        {
            public IntPtr hIcon;
            public int iIcon;
            public uint dwAttributes;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)] public string szDisplayName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)] public string szTypeName;
        }
        #endregion

        #region Helpers
        /// <summary>True when the handle is a live window.</summary>
        internal static bool WindowExists(IntPtr hwnd) { return IsWindow(hwnd) != 0; }
        /// <summary>True for a non-zero handle.</summary>
        internal static bool ValidPointer(IntPtr handle) { return handle != IntPtr.Zero; }
        #endregion

        #region user32
        [DllImport("user32.dll")] internal static extern IntPtr GetDesktopWindow();
        /// <summary>
        /// The returned DC covers the whole window and must be released with ReleaseDC on the same
        /// window.
        /// </summary>
        [DllImport("user32.dll")] internal static extern IntPtr GetWindowDC(IntPtr hWnd);
        [DllImport("user32.dll")] internal static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);
        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        internal static extern bool SystemParametersInfoW(int uiAction, int uiParam, ref NONCLIENTMETRICS pvParam, int fWinIni);
        [DllImport("user32.dll")] internal static extern bool DestroyCursor(IntPtr hCursor);
        [DllImport("user32.dll")] internal static extern bool DestroyIcon(IntPtr hIcon);
        [DllImport("user32.dll")] internal static extern bool DestroyWindow(IntPtr hWnd);
        /// <summary>
        /// Returns int rather than bool; WindowExists turns any non-zero result into true.
        /// </summary>
        [DllImport("user32.dll")] internal static extern int IsWindow(IntPtr hWnd);
        /// <summary>
        /// Geometry arguments are uint here, so callers cast and CW_USEDEFAULT can pass its top-bit
        /// value unchanged.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "CreateWindowExW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr CreateWindowEx(uint dwExStyle, string lpClassName, string lpWindowName, uint dwStyle, uint x, uint y, uint nWidth, uint nHeight, IntPtr hWndParent, IntPtr hMenu, IntPtr hInstance, IntPtr lpParam);
        /// <summary>
        /// Overload for messages whose lParam points to a TOOLINFO, marshalled by reference.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int Msg, IntPtr wParam, ref TOOLINFO lParam);
        /// <summary>
        /// General overload where both parameters are plain handle-sized values.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);
        /// <summary>
        /// Reads a 32-bit window word; the style value is ORed with flags and written back through
        /// SetWindowLong.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetWindowLongW")] internal static extern int GetWindowLong(IntPtr hWnd, int nIndex);
        [DllImport("user32.dll", EntryPoint = "SetWindowLongW")] internal static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, IntPtr dwNewLong);
        /// <summary>
        /// The cursor name is an integer resource ID, such as IDC_HAND, rather than a string.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "LoadCursorW")] internal static extern IntPtr LoadCursor(IntPtr hInstance, int lpCursorName);
        [DllImport("user32.dll")] internal static extern IntPtr SetCursor(IntPtr hCursor);
        [DllImport("user32.dll")] internal static extern bool GetCursorPos(ref POINT lpPoint);
        [DllImport("user32.dll")] internal static extern int GetDlgCtrlID(IntPtr hWnd);
        [DllImport("user32.dll")] internal static extern IntPtr GetDlgItem(IntPtr hDlg, int nIDDlgItem);
        /// <summary>
        /// Changes the text of the dialog item found by ID under hDlg, so the ID must be unique
        /// among its children.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetDlgItemTextW", CharSet = CharSet.Unicode)]
        internal static extern bool SetDlgItemText(IntPtr hDlg, int nIDDlgItem, string lpString);
        [DllImport("user32.dll")] internal static extern bool GetWindowRect(IntPtr hWnd, ref RECT lpRect);
        [DllImport("user32.dll")] internal static extern bool GetClientRect(IntPtr hWnd, ref RECT lpRect);
        /// <summary>
        /// Converts the point in place from screen to the window's client coordinates.
        /// </summary>
        [DllImport("user32.dll")] internal static extern bool ScreenToClient(IntPtr hWnd, ref POINT lpPoint);
        /// <summary>
        /// X, Y, cx and cy are parent client coordinates for child windows.
        /// </summary>
        [DllImport("user32.dll")] internal static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, uint uFlags);
        [DllImport("user32.dll")] internal static extern bool EnableWindow(IntPtr hWnd, bool bEnable);
        [DllImport("user32.dll")] internal static extern IntPtr GetParent(IntPtr hWnd);
        [DllImport("user32.dll", EntryPoint = "GetWindowTextLengthW")] internal static extern int GetWindowTextLength(IntPtr hWnd);
        [DllImport("user32.dll", EntryPoint = "GetWindowTextW", CharSet = CharSet.Unicode)]
        internal static extern int GetWindowText(IntPtr hWnd, StringBuilder lpString, int nMaxCount);
        /// <summary>
        /// A cchText of -1 means the string is null-terminated; with DT_CALCRECT the rectangle is
        /// resized and nothing is drawn.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "DrawTextW", CharSet = CharSet.Unicode)]
        internal static extern int DrawText(IntPtr hdc, string lpchText, int cchText, ref RECT lprc, uint format);
        /// <summary>
        /// Returns 0 for an unknown index, which would remove the scroll-bar margins used in width
        /// caps.
        /// </summary>
        [DllImport("user32.dll")] internal static extern int GetSystemMetrics(int nIndex);
        [DllImport("user32.dll")] internal static extern IntPtr GetSysColorBrush(int nIndex);
        [DllImport("user32.dll")] internal static extern IntPtr MonitorFromWindow(IntPtr hwnd, uint dwFlags);
        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        internal static extern bool GetMonitorInfoW(IntPtr hMonitor, ref MONITORINFOEX lpmi);
        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        internal static extern bool EnumDisplaySettingsW(string lpszDeviceName, int iModeNum, ref DEVMODE lpDevMode);
        /// <summary>
        /// Two overloads share LoadImageW: one takes a resource ID, the other a file path or
        /// resource name string.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "LoadImageW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr LoadImage(IntPtr hinst, IntPtr lpszName, int uType, int cxDesired, int cyDesired, uint fuLoad);
        [DllImport("user32.dll", EntryPoint = "LoadImageW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr LoadImage(IntPtr hinst, string lpszName, int uType, int cxDesired, int cyDesired, uint fuLoad);
        #endregion

        #region gdi32
        [DllImport("gdi32.dll")] internal static extern int GetDeviceCaps(IntPtr hdc, int nIndex);
        [DllImport("gdi32.dll")] internal static extern bool DeleteObject(IntPtr hObject);
        /// <summary>
        /// The returned font must be freed with DeleteObject once no control uses it.
        /// </summary>
        [DllImport("gdi32.dll", CharSet = CharSet.Unicode)] internal static extern IntPtr CreateFontIndirectW(ref LOGFONT lplf);
        /// <summary>
        /// crColor is a COLORREF packed into an int, with red in the low byte.
        /// </summary>
        [DllImport("gdi32.dll")] internal static extern IntPtr CreateSolidBrush(int crColor);
        [DllImport("gdi32.dll")] internal static extern IntPtr CreateHatchBrush(int fnStyle, int clrref);
        [DllImport("gdi32.dll")] internal static extern IntPtr CreatePatternBrush(IntPtr hbmp);
        [DllImport("gdi32.dll")] internal static extern IntPtr GetStockObject(int fnObject);
        /// <summary>
        /// A memory DC compatible with the given one, used only to measure text; it must be freed
        /// with DeleteDC.
        /// </summary>
        [DllImport("gdi32.dll")] internal static extern IntPtr CreateCompatibleDC(IntPtr hdc);
        [DllImport("gdi32.dll")] internal static extern bool DeleteDC(IntPtr hdc);
        /// <summary>
        /// Returns the previously selected object so it can be restored before the DC is deleted.
        /// </summary>
        [DllImport("gdi32.dll")] internal static extern IntPtr SelectObject(IntPtr hdc, IntPtr hgdiobj);
        [DllImport("gdi32.dll", EntryPoint = "GetTextMetricsW", CharSet = CharSet.Unicode)]
        internal static extern bool GetTextMetrics(IntPtr hdc, out TEXTMETRIC lptm);
        #endregion

        #region kernel32
        /// <summary>
        /// Multiplies then divides with a 64-bit intermediate and rounds, avoiding overflow in
        /// point-to-pixel conversions.
        /// </summary>
        [DllImport("kernel32.dll")] internal static extern int MulDiv(int nNumber, int nNumerator, int nDenominator);
        [DllImport("kernel32.dll", EntryPoint = "LoadLibraryW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr LoadLibrary(string lpFileName);
        [DllImport("kernel32.dll")] internal static extern bool FreeLibrary(IntPtr hModule);
        /// <summary>
        /// A null module name yields the handle of the running exe.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "GetModuleHandleW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr GetModuleHandle(string lpModuleName);
        #endregion

        #region shell32
        /// <summary>
        /// cbFileInfo must be the marshalled size of SHFILEINFO; any returned hIcon belongs to the
        /// caller.
        /// </summary>
        [DllImport("shell32.dll", EntryPoint = "SHGetFileInfoW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr SHGetFileInfo(string pszPath, uint dwFileAttributes, ref SHFILEINFO psfi, uint cbFileInfo, uint uFlags);
        [DllImport("shell32.dll", EntryPoint = "ExtractIconW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr ExtractIcon(IntPtr hInst, string lpszExeFileName, int nIconIndex);
        /// <summary>
        /// A return value above 32 means success; the result is not a real instance handle.
        /// </summary>
        [DllImport("shell32.dll", EntryPoint = "ShellExecuteW", CharSet = CharSet.Unicode)]
        internal static extern IntPtr ShellExecute(IntPtr hwnd, string lpOperation, string lpFile, string lpParameters, string lpDirectory, int nShowCmd);
        #endregion
    }
}
