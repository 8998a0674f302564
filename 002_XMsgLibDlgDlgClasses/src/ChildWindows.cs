/*
 * Wraps native Win32 child controls of a message box dialog. A shared base class holds the window
 * handle, font, tooltip, hand cursor and link target, and subclasses create static, edit, check
 * box and button windows through CreateWindowEx. Callers set captions, fonts, links and tooltips
 * first, then call InsertControl or CreateWindowInternally. These create the window and hand it to
 * AssignHWnd, which reads the control id and adds SS_NOTIFY when a link is set. CtrlClickProcessed
 * and CtrlCursorSet answer clicks and cursor moves by comparing notification arguments and cursor
 * position against the stored handle.
 */
using System;
using System.Drawing;
using System.Security.Permissions;
using System.Runtime.InteropServices;

namespace XMsgLib.Dlg.DlgClasses
{
  //-------- our windows

  class MsgboxChildWindow : MsgboxBaseWindow
  { public int ctrlid;
    /// <summary>
    /// Nonzero means customcaption should replace the window text; SetButtonCaption writes the
    /// caption only when this is set.
    /// </summary>
    public int isuserdefinedwindowtext;

    /// <summary>
    /// Owned font description; AssignCtrlFont rebuilds it, SetWindowFont sends its handle to the
    /// window, and Dispose releases it.
    /// </summary>
    internal CtrlFont ctrlfont;
    /// <summary>
    /// Packed ARGB value from Color.ToArgb; MsgboxStaticWindow.FontColorTweaked treats zero as no
    /// color set.
    /// </summary>
    public int ctrlfontcolor;

    /// <summary>
    /// Cursor shown while the mouse is over the control; if it is zero or not a valid pointer,
    /// CtrlCursorSet leaves the cursor alone.
    /// </summary>
    public IntPtr hcursor;
    /// <summary>
    /// Balloon tooltip window; CreateTooltip destroys and recreates it.
    /// </summary>
    public IntPtr tt_hwnd;

    /// <summary>
    /// Target passed to ShellExecute on click; empty means the control is not a link.
    /// </summary>
    public string href = "";
    public string customcaption = "";
    public string tt_text = "";

    public MsgboxChildWindow()
    { hcursor = IntPtr.Zero;
      ctrlfont = new CtrlFont();
    }

    /// <summary>
    /// The tooltip window and the font are released on both the disposing and finalizer paths,
    /// while the strings are cleared only when disposing.
    /// </summary>
    protected override void Dispose(bool disposing)
    { if (disposing)
      { href = "";
        tt_text = "";
      }
      hcursor = IntPtr.Zero;
      if (NativeMethods.WindowExists(tt_hwnd)) NativeMethods.DestroyWindow(tt_hwnd);
      ctrlfont.Dispose();
      base.Dispose(disposing);
    }

    /// <summary>
    /// Only the tooltip window is destroyed here; the control window itself is not destroyed, and
    /// its handle is just detached by assigning zero.
    /// </summary>
    public void DestroyChildWindow()
    { if (NativeMethods.WindowExists(tt_hwnd))
      { NativeMethods.DestroyWindow(tt_hwnd);
      }
      AssignHWnd(IntPtr.Zero);
    }

    public void AssignCustomCaption(string newcaption)
    { customcaption = newcaption;
    }

    /// <summary>
    /// Rebuilds the tooltip from tt_text. Any previous tooltip window is destroyed first, so
    /// repeated calls do not stack tooltips, and nothing is created when the control has no window
    /// or the text is empty.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void CreateTooltip()
    { NativeMethods.TOOLINFO ti;

      if (!NativeMethods.WindowExists(hwnd))
      { /* control is undefined */
      }
      else
      { if (NativeMethods.WindowExists(tt_hwnd))
          NativeMethods.DestroyWindow(tt_hwnd);
        if (tt_text.Length == 0)
        { /* tooltip is undefined */
        }
        else
        { tt_hwnd = NativeMethods.CreateWindowEx(0, "tooltips_class32", "", NativeMethods.WS_POPUP|NativeMethods.TTS_ALWAYSTIP|NativeMethods.TTS_NOPREFIX|NativeMethods.TTS_BALLOON, NativeMethods.CW_USEDEFAULT, NativeMethods.CW_USEDEFAULT, NativeMethods.CW_USEDEFAULT, NativeMethods.CW_USEDEFAULT, hParent, IntPtr.Zero, NativeMethods.GetModuleHandle(null), IntPtr.Zero);
          if (!NativeMethods.WindowExists(tt_hwnd))
          { /* couldn't create winHandle */
            return;
          }
          else
          { ti = new NativeMethods.TOOLINFO();
            // cbSize must be filled before TTM_ADDTOOLW so the tooltip control can tell which
            // TOOLINFO layout it received.
            ti.cbSize = Marshal.SizeOf(ti);
            ti.hwnd = hParent;
            // TTF_IDISHWND makes uId the control's handle instead of a numeric id, and
            // TTF_SUBCLASS lets the tooltip watch the control's mouse messages itself, so no
            // message relay is needed.
            ti.uFlags = NativeMethods.TTF_IDISHWND|NativeMethods.TTF_SUBCLASS;
            ti.uId = hwnd;
            ti.lpszText = tt_text;
            NativeMethods.SendMessage(tt_hwnd, NativeMethods.TTM_ADDTOOLW, IntPtr.Zero, ref ti);
            // Caps the tip width at 260 pixels so long text wraps onto several lines instead of
            // forming one wide balloon.
            NativeMethods.SendMessage(tt_hwnd, NativeMethods.TTM_SETMAXTIPWIDTH, IntPtr.Zero, new IntPtr(260));
          }
        }
      }
    }

    /// <summary>
    /// A null argument throws NullReferenceException here, because ToString is called on it.
    /// </summary>
    public void AssignCtrlToolTip(string newtooltip)
    { tt_text = newtooltip.ToString();
    }

    /// <summary>
    /// After the base class stores the handle, reads the control id from the live window. When a
    /// link target is already set, it loads the hand cursor and adds SS_NOTIFY so a static control
    /// reports clicks to its parent. Set href before the window is assigned, otherwise the cursor
    /// and notify style are not applied.
    /// </summary>
    public override void AssignHWnd(IntPtr hWindow)
    { base.AssignHWnd(hWindow);

      if (NativeMethods.WindowExists(hwnd))
      { ctrlid = NativeMethods.GetDlgCtrlID(hwnd);
        if (href.Length > 0)
        { hcursor = NativeMethods.LoadCursor(IntPtr.Zero, NativeMethods.IDC_HAND);
          int Style = NativeMethods.GetWindowLong(hwnd, NativeMethods.GWL_STYLE);
          NativeMethods.SetWindowLong(hwnd, NativeMethods.GWL_STYLE, new IntPtr(Style | NativeMethods.SS_NOTIFY));
        }
      }
      
    }

    /// <summary>
    /// A blank or whitespace-only target clears the link, its tooltip and its cursor. Any other
    /// target is stored untrimmed and also becomes the tooltip text; the hand cursor is loaded
    /// later, in AssignHWnd.
    /// </summary>
    public void AssignCtrlHref(string newhref)
    { if (newhref.Trim().Length==0)
      { href = "";
        AssignCtrlToolTip("");
        hcursor=IntPtr.Zero;
      }
      else
      { href=newhref;
        AssignCtrlToolTip(href);
      }
    }

    /// <summary>
    /// Sets the cursor only when one is loaded and the screen cursor position lies inside the
    /// control's window rectangle; returns true when it did so.
    /// </summary>
    public bool CtrlCursorSet()
    { if (!NativeMethods.ValidPointer(hcursor))
        return(false);

      NativeMethods.POINT pt = new NativeMethods.POINT(0, 0);
      NativeMethods.RECT rc = new NativeMethods.RECT(0, 0, 0, 0);
      NativeMethods.GetCursorPos(ref pt);
      NativeMethods.GetWindowRect(hwnd, ref rc);
      // Right and bottom edges are excluded: with left 100 and right 180, x 179 is inside and x
      // 180 is outside.
      if (pt.x >= rc.left && pt.x < rc.right && pt.y >= rc.top && pt.y < rc.bottom)
      { NativeMethods.SetCursor(hcursor);
        return(true);
      }
      return(false);
    }

    /// <summary>
    /// wParam carries the notification code in its high word and lParam the sending control. Code
    /// zero from this control counts as a click, and the click opens href through the shell when a
    /// link is set. Returns true for any click on this control, link or not.
    /// </summary>
    public virtual bool CtrlClickProcessed(int wParam, IntPtr lParam)
    { long lvalue = (wParam&0xffff0000)>>16;
      if(lvalue==0 && lParam == hwnd && NativeMethods.WindowExists(hwnd))
      { if (href.Length > 0)
          NativeMethods.ShellExecute(IntPtr.Zero, "open", href, null, null, NativeMethods.SW_SHOW);
        return(true);
      }
      return(false);
    }

    /// <summary>
    /// Resets the font description, fills it from the arguments, then creates a new font handle and
    /// returns it; the window is not updated until SetWindowFont runs. A size of zero keeps the
    /// size left by ResetObject, and only newfontbold equal to 1 selects bold.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public IntPtr AssignCtrlFont(String newfontname, int newfontsize, int newfontitalic, int newfontbold, int newfontunderlined, int newfontstrikeout, int newfontcharset)
    { ctrlfont.ResetObject();
      if(newfontname.Length == 0)
        ctrlfont.AssignFontName("");
      else
        ctrlfont.AssignFontName(newfontname);

      if(newfontsize != 0)
        ctrlfont.fontsize = newfontsize;

      ctrlfont.fontitalic = newfontitalic;
      if (newfontbold == 1)
        ctrlfont.fontweight = NativeMethods.FW_BOLD;
      else
        ctrlfont.fontweight = NativeMethods.FW_NORMAL;
      ctrlfont.fontunderlined = newfontunderlined;
      ctrlfont.fontstrikeout = newfontstrikeout;
      ctrlfont.fontcharset = newfontcharset;
      return(ctrlfont.CreateCtrlFont());
    }

    /// <summary>
    /// The last argument 1 asks the control to redraw with the new font at once; nothing is sent
    /// when there is no window or no valid font handle.
    /// </summary>
    public void SetWindowFont()
    { if (NativeMethods.WindowExists(hwnd))
      { if (NativeMethods.ValidPointer(ctrlfont.hfont))
          NativeMethods.SendMessage(hwnd, NativeMethods.WM_SETFONT, ctrlfont.hfont, new IntPtr(1));
      }
    }

    /// <summary>
    /// Moves and sizes the control in parent client coordinates, then calls RequeryWindow so the
    /// base class state reflects the new placement.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void SetClientWindowPos(int X, int Y, int Width, int Height, uint uFlags)
    { if (!NativeMethods.WindowExists(hwnd))
      { /* control is undefined */
      }
      else
      { NativeMethods.SetWindowPos(hwnd, IntPtr.Zero, X, Y, Width, Height, uFlags);
        RequeryWindow();
      }
    }
  }

  /// <summary>
  /// r is used in two ways: left and top hold the position, while right and bottom hold width and
  /// height once CalculateCtrlSize has run, matching the x, y, width and height arguments of
  /// CreateWindowEx.
  /// </summary>
  class AuxCtrl : MsgboxChildWindow
  { internal NativeMethods.RECT r;

    public void AssignCtrlCaption(string newcaption)
    { customcaption = newcaption;
    }

    public void AssignCtrlPosition(int X, int Y)
    { r.left=X;
      r.top =Y;
    }

    /// <summary>
    /// Measures customcaption in a memory DC compatible with the parent's window DC, using the
    /// control's font when one exists. Stores the resulting width and height in r.right and
    /// r.bottom, with the width capped to fit the parent's client area. The previous font is
    /// selected back before the DC is deleted.
    /// </summary>
    public void CalculateCtrlSize(IntPtr hParentHWnd)
    {
      IntPtr hdc;
      IntPtr hdcScreen, hFontPrevious;

      hdcScreen = NativeMethods.GetWindowDC(hParentHWnd);
      hdc = NativeMethods.CreateCompatibleDC(hdcScreen);
      hFontPrevious = IntPtr.Zero;
      if (ctrlfont.hfont != IntPtr.Zero)
        hFontPrevious = NativeMethods.SelectObject(hdc, ctrlfont.hfont);

      uint uFormat = NativeMethods.DT_LEFT|NativeMethods.DT_NOPREFIX|NativeMethods.DT_SINGLELINE|NativeMethods.DT_CALCRECT;
      // With DT_CALCRECT, DrawText draws nothing; it only extends r.right and r.bottom from r.left
      // and r.top to fit the single line.
      NativeMethods.DrawText(hdc, customcaption, -1, ref r, uFormat);

      if (hFontPrevious != IntPtr.Zero)
        NativeMethods.SelectObject(hdc, hFontPrevious);

      NativeMethods.DeleteDC(hdc);
      NativeMethods.ReleaseDC(hParentHWnd, hdcScreen);

      NativeMethods.RECT rcClient = new NativeMethods.RECT(0,0,0,0);
      NativeMethods.GetClientRect(hParentHWnd, ref rcClient);

      // Example: after measuring, left 10 and right 110 give a width of 101.
      int nEditWidth = r.right-r.left+1;
      // Example: client right 400, scroll bar width 17 and left 10 cap the width at 400 - 34 - 10
      // = 356, so a text measured at 500 gets width 356.
      nEditWidth = Math.Min(nEditWidth, rcClient.right - NativeMethods.GetSystemMetrics(NativeMethods.SM_CXHSCROLL)*2 - r.left);
      int nEditHeight = r.bottom-r.top+1;
      r.right = nEditWidth;
      r.bottom = nEditHeight;

    }
  }

  /// <summary>
  /// Pairs a bold label with an edit box; ctrlactive decides whether InsertControl creates either
  /// window.
  /// </summary>
  class TextInput : BaseDisposable
  { public bool ctrlactive;
    public LabelCtrl labelctrl;
    public TextBox textbox;

    public TextInput()
    { labelctrl = new LabelCtrl();
      textbox = new TextBox();
    }

    public void AssignCaption(string newcaption)
    { labelctrl.customcaption=newcaption;
    }

    public void InsertControl(IntPtr hParentHWnd)
    { if (ctrlactive)
      { labelctrl.InsertControl(hParentHWnd);
        textbox.InsertControl(hParentHWnd);
      }
    }

    /// <summary>
    /// Copies the edit box's current text into customcaption. TextBox.InsertControl overwrites
    /// customcaption with defaultvalue, so read the saved value before inserting again.
    /// </summary>
    public void SaveInputValue()
    { textbox.RequeryWindow();
      textbox.customcaption = textbox.windowtext;
    }
  }

  class LabelCtrl : AuxCtrl
  {
    /// <summary>
    /// Bold font, at default position 10, 2 in parent client coordinates.
    /// </summary>
    public LabelCtrl()
    { AssignCtrlFont("", 0, 0, 1, 0, 0, NativeMethods.DEFAULT_CHARSET);
      r.left = 10;
      r.top = 2;
    }

    public void InsertControl(IntPtr hParentHWnd)
    {
      // An empty caption creates no window, and the handle is left as it was.
      if(customcaption.Length == 0) return;

      CalculateCtrlSize(hParentHWnd);

      uint uStyle = NativeMethods.WS_CHILD|NativeMethods.WS_VISIBLE|NativeMethods.SS_LEFTNOWORDWRAP|NativeMethods.SS_NOPREFIX;
      uint uStyleEx = NativeMethods.WS_EX_NOPARENTNOTIFY;

      AssignHWnd(NativeMethods.CreateWindowEx(uStyleEx, "STATIC", customcaption, uStyle, (uint)r.left, (uint)r.top, (uint)r.right, (uint)r.bottom, hParentHWnd, IntPtr.Zero, NativeMethods.GetModuleHandle(null), IntPtr.Zero));
      SetWindowFont();
    }
  }

  class TextBox : AuxCtrl
  { public int ctrlstyle;
    public string defaultvalue;

    public TextBox()
    { ctrlstyle = 0;
      defaultvalue="";
      AssignCtrlFont("", 0, 0, 0, 0, 0, NativeMethods.DEFAULT_CHARSET);
      r.left = 10;
      r.top = 2;
    }

    protected override void Dispose(bool disposing)
    { if (disposing)
      { defaultvalue="";
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// The edit starts with defaultvalue as its text. Its width is whatever r.right already holds,
    /// capped to the client width less one scroll bar width and the left offset; r.bottom is used
    /// unchanged as the height.
    /// </summary>
    public void InsertControl(IntPtr hParentHWnd)
    {
      customcaption = defaultvalue;

      NativeMethods.RECT rcClient = new NativeMethods.RECT();
      NativeMethods.GetClientRect(hParentHWnd, ref rcClient);
      r.right = Math.Min(r.right, rcClient.right - NativeMethods.GetSystemMetrics(NativeMethods.SM_CXHSCROLL) - r.left);

      uint uCtrlStyle = NativeMethods.WS_CHILD|NativeMethods.WS_VISIBLE|NativeMethods.WS_TABSTOP|NativeMethods.ES_LEFT|NativeMethods.ES_LEFT;
      uCtrlStyle|=(uint)ctrlstyle;

      // Multiline edits scroll vertically and single-line edits scroll horizontally, so text
      // longer than the box can still be typed.
      if ((ctrlstyle&NativeMethods.ES_MULTILINE) != 0)
        uCtrlStyle = uCtrlStyle|NativeMethods.ES_AUTOVSCROLL;
      else
        uCtrlStyle = uCtrlStyle|NativeMethods.ES_AUTOHSCROLL;

      uint uCtrlStyleEx = NativeMethods.WS_EX_NOPARENTNOTIFY|NativeMethods.WS_EX_STATICEDGE;

      AssignHWnd(NativeMethods.CreateWindowEx(uCtrlStyleEx, "EDIT", customcaption, uCtrlStyle, (uint)r.left, (uint)r.top, (uint)r.right, (uint)r.bottom, hParentHWnd, IntPtr.Zero, NativeMethods.GetModuleHandle(null), IntPtr.Zero));
      SetWindowFont();
    }
  }

  class CheckBox : AuxCtrl
  { public bool checkstate;

    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public CheckBox()
    { ctrlfontcolor = Color.FromArgb(128, 48, 48).ToArgb();
      AssignCtrlFont("", 0, 0, 0, 0, 0, NativeMethods.DEFAULT_CHARSET);
    }

    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void InsertControl(IntPtr hParentHWnd)
    {
      if (customcaption.Length == 0) return;
      CalculateCtrlSize(hParentHWnd);

      uint uStyle = NativeMethods.WS_CHILD|NativeMethods.WS_VISIBLE|NativeMethods.WS_TABSTOP|NativeMethods.BS_AUTOCHECKBOX;
      uint uStyleEx = NativeMethods.WS_EX_NOPARENTNOTIFY;

      // Adds twice the check mark width to the measured text width so the box and its caption both
      // fit.
      AssignHWnd(NativeMethods.CreateWindowEx(uStyleEx, "BUTTON", customcaption, uStyle, (uint)r.left, (uint)r.top, (uint)(r.right+NativeMethods.GetSystemMetrics(NativeMethods.SM_CYMENUCHECK)*2), (uint)r.bottom, hParentHWnd, IntPtr.Zero, NativeMethods.GetModuleHandle(null), IntPtr.Zero));

      SetWindowFont();

      // checkstate is applied after creation; later clicks toggle it in CtrlClickProcessed,
      // mirroring BS_AUTOCHECKBOX's own toggling without querying the window.
      if (checkstate)
        NativeMethods.SendMessage(hwnd, NativeMethods.BM_SETCHECK, new IntPtr(1), IntPtr.Zero);
    }

    public override bool CtrlClickProcessed(int wParam, IntPtr lParam)
    { long lvalue = (wParam&0xffff0000)>>16;
      if(lvalue==0 && lParam == hwnd && NativeMethods.WindowExists(hwnd))
      { checkstate = !checkstate;
        return(true);
      }
      return(false);
    }
  }

  /// <summary>
  /// Link label: hand cursor from construction, underlined font and a blue-ish text color.
  /// </summary>
  class HRefLabel : AuxCtrl
  {
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public HRefLabel()
    { hcursor = NativeMethods.LoadCursor(IntPtr.Zero, NativeMethods.IDC_HAND);
      AssignCtrlFont("", 0, 0, 0, 1, 0, NativeMethods.DEFAULT_CHARSET);
      ctrlfontcolor = Color.FromArgb(128, 128, 255).ToArgb();
      r.left = 10;
      r.top = 2;
    }

    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void InsertControl(IntPtr hParentHWnd)
    {
      if (customcaption.Length == 0) return;

      CalculateCtrlSize(hParentHWnd);

      uint uStyle = NativeMethods.WS_CHILD|NativeMethods.WS_VISIBLE|NativeMethods.SS_LEFTNOWORDWRAP|NativeMethods.SS_NOPREFIX;
      uint uStyleEx = NativeMethods.WS_EX_NOPARENTNOTIFY;

      AssignHWnd(NativeMethods.CreateWindowEx(uStyleEx, "STATIC", customcaption, uStyle, (uint)r.left, (uint)r.top, (uint)r.right, (uint)r.bottom, hParentHWnd, IntPtr.Zero, NativeMethods.GetModuleHandle(null), IntPtr.Zero));

      SetWindowFont();
    }
  }

  /// <summary>
  /// createdinternally records whether this object made its window, so DestroyStaticWindow destroys
  /// only windows it created and leaves assigned ones alone.
  /// </summary>
  class MsgboxStaticWindow : MsgboxChildWindow
  { public bool createdinternally;
    public bool textenabled;

    public bool FontColorTweaked()
    {
      return (ctrlfontcolor==0)?false:true;
    }

    public void DestroyStaticWindow()
    { if (createdinternally && NativeMethods.WindowExists(hwnd))
      { NativeMethods.DestroyWindow(hwnd);
        AssignHWnd(IntPtr.Zero);
        createdinternally = false;
      }
    }

    /// <summary>
    /// Creates a 10 by 10 static window at the origin, passing ctrlid as the child id; sizing is
    /// left to later calls. textenabled adds SS_NOPREFIX, so ampersands show literally, and
    /// SS_NOTIFY, so clicks are reported to the parent.
    /// </summary>
    public void CreateWindowInternally(IntPtr hParentHwnd, int ctrlid, bool textenabled)
    { this.ctrlid=ctrlid;
      this.textenabled = textenabled;
      // Cleared first so a failed creation leaves the flag false and no window gets destroyed
      // later.
      createdinternally = false;

      uint uStyle = NativeMethods.WS_CHILD|NativeMethods.WS_VISIBLE;
      if (textenabled) uStyle|=NativeMethods.SS_NOPREFIX|NativeMethods.SS_NOTIFY;

      uint uStyleEx = NativeMethods.WS_EX_NOPARENTNOTIFY;

      IntPtr childid = new IntPtr(ctrlid);
      IntPtr hWnd = NativeMethods.CreateWindowEx(uStyleEx, "STATIC", "", uStyle, 0, 0, 10, 10, hParentHwnd, childid, NativeMethods.GetModuleHandle(null), IntPtr.Zero);
      if (NativeMethods.IsWindow(hWnd)!=0)
      { AssignHWnd(hWnd);
        createdinternally = true;
      }
    }
  }

  class MsgboxButton : MsgboxChildWindow
  { public bool enabled;
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public MsgboxButton()
    { enabled=true;
      AssignCtrlFont("", 0, 0, 0, 0, 0, NativeMethods.DEFAULT_CHARSET);
    }

    /// <summary>
    /// With force set, the button is enabled regardless of its flag; otherwise the window's state
    /// follows enabled.
    /// </summary>
    public void EnableButton(bool force)
    { if (NativeMethods.WindowExists(hwnd))
      { if(force)
          NativeMethods.EnableWindow(hwnd, true);
        else
        { if (!enabled)
            NativeMethods.EnableWindow(hwnd, false);
          else
            NativeMethods.EnableWindow(hwnd, true);
        }
      }
    }

    public void AssignButtonCaption(string newcaption)
    { customcaption = newcaption;
    }

    /// <summary>
    /// Writes through SetDlgItemText on the parent using ctrlid, so it depends on AssignHWnd having
    /// read the id from the live window.
    /// </summary>
    public void SetButtonCaption()
    { if(NativeMethods.WindowExists(hwnd))
        if(isuserdefinedwindowtext != 0)
          NativeMethods.SetDlgItemText(hParent, ctrlid, customcaption);
    }

    /// <summary>
    /// Shifts the button horizontally by moveX from its current screen position, but sets an
    /// absolute client y of absY. Only x of the converted point is used, and size and z order are
    /// kept.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void MoveButton(int moveX, int absY)
    { if (NativeMethods.WindowExists(hwnd))
      { NativeMethods.GetWindowRect(hwnd,ref rect);
        NativeMethods.POINT pt = new NativeMethods.POINT(rect.left+moveX, 0);
        NativeMethods.ScreenToClient(hParent, ref pt);
        NativeMethods.SetWindowPos(hwnd, IntPtr.Zero, pt.x, absY, 0, 0, NativeMethods.SWP_NOSIZE|NativeMethods.SWP_NOZORDER);
        RequeryWindow();
      }
    }
  }
}
