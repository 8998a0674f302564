using System.Windows.Forms;

namespace XMsgLib.Dlg
{
    // XMessageBoxMonitorEffectiveArea
    public struct XMessageBoxMonitorEffectiveArea    
    {
	    /// <summary>
	    /// Default value of the struct is zero for both fields; these are internal, so only this
	    /// assembly can set them.
	    /// </summary>
	    internal double MonitorEffectWidth;	// in %
	    internal double MonitorEffectHeight;	// in %
    };

    // XMessageBoxPositionMode
    public enum XMessageBoxPositionMode
    {
		/// <summary>
		/// Zero, so an unset or default field of this type means absolute placement.
		/// </summary>
		AbsolutePosition = 0,		// defined of X and Y position
		AlignedToScreen = 1			// defined of vertical align
    }

    // XMessageBoxVerticalAlign
    public enum XMessageBoxVerticalAlign
    {
        /// <summary>
        /// Centered is zero and so is the default value, not TopAligned; the numbers do not follow
        /// the top-to-bottom order.
        /// </summary>
        TopAligned		= 1,
		Centered		= 0,
		BottomAligned	= 2
    }

    // XMessageBoxIcon
    public enum XMessageBoxIcon
    {
        /// <summary>
        /// Zero, so a default value of this type shows no icon.
        /// </summary>
        None = 0,                               // no icon        
        UserIcon = 128,                         // user's own icon

        /// <summary>
        /// Names that share a value are interchangeable: a cast back or ToString cannot tell which
        /// one was used.
        /// </summary>
        Stop = 16, Hand = 16, Error = 16,       // stop sign icon
        Question = 32,                          // question mark icon
        Exclamation = 48, Warning = 48,         // exclamation icon
        Asterisk = 64, Information = 64,        // asterisk icon
    }
}
