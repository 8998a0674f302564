/*
 * Collects the Win32 constant values the dialog classes use with native calls: system metrics,
 * monitor lookup, DPI, non-client metrics, DrawText flags, MessageBox icon styles, SHGetFileInfo
 * and LoadImage flags, a static-control message and font-creation parameters. Each value matches
 * the Windows definition of the same name.
 */
namespace XMsgLib.Dlg.DlgClasses
{
    /// <summary>
    /// Win32 constants and enums read as Win32.X, with their Windows values.
    /// </summary>
    internal static class Win32
    {
        internal enum SystemMetric
        {
            SM_CXVSCROLL = 2,
            SM_CYHSCROLL = 3
        }

        internal enum MonitorFromWindow : uint
        {
            MONITOR_DEFAULTTONEAREST = 2
        }

        internal enum GetDeviceCaps
        {
            LOGPIXELSY = 90
        }

        internal enum SystemParametersInfoActions
        {
            SPI_GETNONCLIENTMETRICS = 0x0029
        }

        /// <summary>
        /// DrawText flags. DT_CALCRECT only measures the rectangle the wrapped text needs and draws
        /// nothing.
        /// </summary>
        internal const uint DT_WORDBREAK = 0x0010;
        internal const uint DT_EXPANDTABS = 0x0040;
        internal const uint DT_EXTERNALLEADING = 0x0200;
        internal const uint DT_CALCRECT = 0x0400;
        internal const uint DT_NOPREFIX = 0x0800;

        internal const int MB_ICONSTOP = 0x0010;
        internal const int MB_ICONQUESTION = 0x0020;
        internal const int MB_ICONWARNING = 0x0030;
        internal const int MB_ICONINFORMATION = 0x0040;
        internal const int MB_USERICON = 0x0080;
        /// <summary>
        /// MB_ICONMASK keeps the bits from 0x10 to 0xF0, which hold one stock icon style or
        /// MB_USERICON.
        /// </summary>
        internal const int MB_ICONMASK = 0x00F0;

        internal const uint SHGFI_ICON = 0x000000100;
        internal const uint SHGFI_TYPENAME = 0x000000400;
        internal const uint SHGFI_SYSICONINDEX = 0x000004000;
        /// <summary>
        /// With SHGFI_USEFILEATTRIBUTES, SHGetFileInfo answers from the name and
        /// FILE_ATTRIBUTE_NORMAL, so the file need not exist.
        /// </summary>
        internal const uint SHGFI_USEFILEATTRIBUTES = 0x000000010;
        internal const uint FILE_ATTRIBUTE_NORMAL = 0x00000080;

        internal const uint IMAGE_BITMAP = 0;
        internal const uint IMAGE_ICON = 1;
        internal const uint LR_LOADFROMFILE = 0x00000010;
        internal const uint LR_DEFAULTSIZE = 0x00000040;

        internal const int STM_SETICON = 0x0170;
        /// <summary>
        /// ENUM_CURRENT_SETTINGS asks EnumDisplaySettings for the display mode in use.
        /// </summary>
        internal const int ENUM_CURRENT_SETTINGS = -1;

        /// <summary>
        /// CreateFont arguments for output precision, clipping precision, quality and character
        /// set.
        /// </summary>
        internal const byte OUT_OUTLINE_PRECIS = 8;
        internal const byte CLIP_STROKE_PRECIS = 2;
        internal const byte PROOF_QUALITY = 2;
        internal const int DEFAULT_CHARSET = 1;
    }
}
