using System;

namespace XMsgLib.Dlg.DlgClasses
{
    /// <summary>
    /// Every ID group here is zero-based with a matching count one past the last ID: string windows
    /// 0..7 with STW_COUNT 8, colors 0..2 with DLGCOLOR_COUNT 3, icon IDs 0..4 with ICON_ID_COUNT
    /// 5. Adding an ID means raising its count too, or arrays sized by the count will be too short.
    /// ICON_ID_INVALID is -1 so it can never be used as an index into those arrays.
    /// BUTTON_TYPE_COUNT is derived, 11 standard plus 3 auxiliary gives 14, so changing either part
    /// changes the total. The brush origins run from 0 to 6 with no count constant, so any range
    /// check on them must be kept by hand. The timer interval is in milliseconds, so 50 gives about
    /// 20 ticks per second. The monitor effective width and height are fractions, 0.8 and 0.7, so
    /// on a 1920 by 1080 area a box may use up to 1536 by 756. Being const, these values are
    /// compiled into each place that uses them.
    /// </summary>
    internal static class FixedValues
    {
        /// <summary>This message provides information about the extended message assembly.</summary>
        internal const string XMSG_ABOUT = "Extended MessageBox .NET Assembly";
        /// <summary>This message provides version information.</summary>
        internal const string XMSG_VERSION = "1.0";
        /// <summary>This message provides web-site information.</summary>
        internal const string XMSG_DEMO_HREF = "http://www.xmsg-demo.example/vfp/?solution=5";
        /// <summary>This message provides copyright information.</summary>
        internal const string XMSG_CREATED_BY = "Example Software Ltd.";
        /// <summary>Maximum length of caption string</summary>
        internal const int XMSGBOX_MAX_CAPTION_LEN = 512;
        /// <summary>Maximum length of message string</summary>
        internal const int XMSGBOX_MAX_MESSAGE_LEN = 2048;
        /// <summary>Default caption string</summary>
        internal const string XMSGBOX_DEFAULT_CAPTION = "";
        /// <summary>Default message string</summary>
        internal const string XMSGBOX_DEFAULT_MESSAGE = "";

        /// <summary>Timer ID for XMessageBox()</summary>
        internal const int MSG_BOX_TIMER_ID = 1052704;

        #region XMSGBOX Class Timer
        /// <summary>Timer interval of XMessageBox Form</summary>
        internal const int timerinterval = 50;
        #endregion

        #region Constant ID definition. (For m_strIcons[], m_nIconID)
        /// <summary>Icon ID 'No icon'</summary>
        internal const int ICON_ID_INVALID = -1;
        /// <summary>Icon ID 'MB_USERICON'</summary>
        internal const int ICON_ID_USER = 0;
        /// <summary>Icon ID 'MB_ICONHAND'</summary>
        internal const int ICON_ID_HAND = 1;
        /// <summary>Icon ID 'MB_ICONQUESTION'</summary>
        internal const int ICON_ID_QUESTION = 2;
        /// <summary>Icon ID 'MB_ICONEXCLAMATION'</summary>
        internal const int ICON_ID_EXCLAMATION = 3;
        /// <summary>Icon ID 'MB_ICONASTERISK'</summary>
        internal const int ICON_ID_ASTERISK = 4;
        /// <summary>Icon count</summary>
        internal const int ICON_ID_COUNT = 5;
        #endregion

        #region Constant ID definition.
        // String Window
        /// <summary>String window ID 'Message'</summary>
        internal const int STW_MSG = 0;
        /// <summary>String window ID 'ToolTip'</summary>
        internal const int STW_TOOL = 1;
        /// <summary>String window ID 'Icon'</summary>
        internal const int STW_ICON = 2;
        /// <summary>String window ID 'Mask'</summary>
        internal const int STW_MASK = 3;
        /// <summary>String window ID 'Foreword'</summary>
        internal const int STW_FOREWORD = 4;
		/// <summary>String window ID 'Foreword background'</summary>
		internal const int STW_FOREWORD_BG = 5;
        /// <summary>String window ID 'Afterword'</summary>
        internal const int STW_AFTERWORD = 6;
        /// <summary>String window ID 'Footer'</summary>
        internal const int STW_FOOTER = 7;
        /// <summary>Maximum Number of String windows</summary>
        internal const int STW_COUNT = 8;

        // Color
        /// <summary>Color ID 'Main dialog'</summary>
        internal const int DLGCOLOR_MAIN = 0;
        /// <summary>Color ID 'Tool dialog'</summary>
        internal const int DLGCOLOR_TOOL = 1;
        /// <summary>Color ID 'Title dialog'</summary>
        internal const int DLGCOLOR_HEADER = 2;
        /// <summary>Maximum number of color objects</summary>
        internal const int DLGCOLOR_COUNT = 3;

        /// <summary>Maximum number of icons</summary>
        internal const int ICON_COUNT = 5;

        /// <summary>Distance between button and (right-bottom) dialog</summary>
        internal const int DLGSIZE_BTN_RIGHT = 10;

        // Button (for keyword)
        /// <summary>Length of button captions</summary>
        internal const int BUTTON_CAPTION_MAXLEN = 128;
        /// <summary>Count of standard dialog buttons</summary>
        internal const int STD_BUTTON_TYPE_COUNT = 11;
        /// <summary>Count of aux dialog buttons</summary>
        internal const int AUX_BUTTON_TYPE_COUNT = 3;
        /// <summary>Count of total dialog buttons</summary>
        internal const int BUTTON_TYPE_COUNT = (STD_BUTTON_TYPE_COUNT + AUX_BUTTON_TYPE_COUNT);
        /// <summary>Horizontal distance between buttons</summary>
        internal const int DLG_BUTTON_SPACE_X = 8;
        #endregion

        #region Background brush origin
        /// <summary>There is no background.</summary>
        internal const int BRUSH_ORG_UNDEF			= 0;	// 無し
        /// <summary>Solid set background</summary>
        internal const int BRUSH_ORG_SOLID			= 1;	// ソリッド
        /// <summary>System-set backgroud</summary>
        internal const int BRUSH_ORG_SYSTEM			= 2;	// システム
        /// <summary>Hatch-set background</summary>
        internal const int BRUSH_ORG_HATCH			= 3;	// ハッチ
        /// <summary>Resource-set background</summary>
        internal const int BRUSH_ORG_RES			= 4;	// リソース
        /// <summary>Bitmap-set background (Not supported)</summary>
        internal const int BRUSH_ORG_BITMAP			= 5;	// ビットマップ（未サポート）
        /// <summary>Background pattern</summary>
        internal const int BRUSH_ORG_BRUSH			= 6;
        #endregion

        #region Monitor Effective Area
        /// <summary>The Ratio of monitor effect width to XMessageBox on vertical align</summary>
        internal const double MONITOR_EFFECT_WIDTH = 0.8;
        /// <summary>The Ratio of monitor effect height to XMessageBox on vertical align</summary>
        internal const double MONITOR_EFFECT_HEIGHT = 0.7;
        #endregion

        #region The length of default caption string
        /// <summary>The maximum text length per line.</summary>
        internal const int MAX_AVG_CHARS_UNWRAPPED = 70;
        #endregion
    }
}
