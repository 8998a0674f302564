/*
 * Groups the dialog's child-window wrappers into indexed arrays. DlgButtons manages the message
 * box buttons, DlgStaticWindows owns static windows, and DlgColors holds background brushes per
 * slot. Settings are stored per index through range-checked Assign methods before any windows
 * exist. After the dialog is created, LocateButtons binds the standard buttons to dialog items,
 * and the layout helpers measure them so InsertAuxButtons can create extra buttons that copy the
 * rightmost standard button's style and size. Loops up to MbButtonCount cover the standard
 * buttons, while loops up to BtnCount cover every slot.
 */
using System;
using System.Security.Permissions;

namespace XMsgLib.Dlg.DlgClasses
{
  //-------- our groups

  class DlgButtons
  {
    /// <summary>
    /// Slot i has control id i + MbButton1; InsertAuxButton and AuxBtnClickProcessed rely on this
    /// mapping between ids and slots.
    /// </summary>
    public MsgboxButton[] dlgbutton;
    protected int BtnCount;

    /// <summary>
    /// The first eleven slots get placeholder captions and the next three get empty ones, so
    /// BtnCount must be at least 14.
    /// </summary>
    public DlgButtons(int BtnCount)
    { this.BtnCount = BtnCount;
      dlgbutton = new MsgboxButton[BtnCount];
      for(int i=0; i<BtnCount; i++)
      { dlgbutton[i] = new MsgboxButton();
        dlgbutton[i].ctrlid = i+NativeMethods.MbButton1;
      }
      dlgbutton[0].AssignButtonCaption("button 01");
      dlgbutton[1].AssignButtonCaption("button 02");
      dlgbutton[2].AssignButtonCaption("button 03");
      dlgbutton[3].AssignButtonCaption("button 04");
      dlgbutton[4].AssignButtonCaption("button 05");
      dlgbutton[5].AssignButtonCaption("button 06");
      dlgbutton[6].AssignButtonCaption("button 07");
      dlgbutton[7].AssignButtonCaption("button 08");
      dlgbutton[8].AssignButtonCaption("button 09");
      dlgbutton[9].AssignButtonCaption("button 10");
      dlgbutton[10].AssignButtonCaption("button 11");
      dlgbutton[11].AssignButtonCaption("");
      dlgbutton[12].AssignButtonCaption("");
      dlgbutton[13].AssignButtonCaption("");
    }

    /// <summary>
    /// Detaches the standard slots and destroys their tooltips; slots beyond MbButtonCount are not
    /// touched here.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void DestroyButtons()
    { for(int i=0; i<NativeMethods.MbButtonCount; i++)
        dlgbutton[i].DestroyChildWindow();
    }

    /// <summary>
    /// Binds each standard slot to the dialog item with the matching id; GetDlgItem returns zero
    /// for a missing item, and the WindowExists checks elsewhere then skip that slot.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void LocateButtons(IntPtr hParentHWnd)
    { for(int i=0; i<NativeMethods.MbButtonCount; i++)
        dlgbutton[i].AssignHWnd(NativeMethods.GetDlgItem(hParentHWnd, i+NativeMethods.MbButton1));
    }

    /// <summary>
    /// An empty caption clears the user-defined flag, so SetButtonCaption leaves the dialog's own
    /// text in place; out-of-range indexes are ignored.
    /// </summary>
    public void AssignButtonCaption(int btnindex, string newcaption)
    { if(btnindex>=0 && btnindex<BtnCount)
      { if(newcaption.Length == 0)
        { dlgbutton[btnindex].isuserdefinedwindowtext = 0;
          dlgbutton[btnindex].AssignButtonCaption("");
        }
        else
        { dlgbutton[btnindex].isuserdefinedwindowtext = 1;
          dlgbutton[btnindex].AssignButtonCaption(newcaption);
        }
      }
    }

    public void AssignButtonEnabled(int btnindex, bool enabled)
    { if(btnindex>=0 && btnindex<BtnCount)
        dlgbutton[btnindex].enabled = enabled;
    }

    public void AssignButtonToolTip(int btnindex, string newtooltip)
    { if(btnindex>=0 && btnindex<BtnCount)
        dlgbutton[btnindex].AssignCtrlToolTip(newtooltip);
    }

    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public IntPtr AssignButtonFont(int btnindex, string newfontname, int newfontsize, int newfontitalic, int newfontbold, int newfontunderlined, int newfontstrikeout, int newfontcharset)
    { if(btnindex>=0 && btnindex<BtnCount)
        return(dlgbutton[btnindex].AssignCtrlFont(newfontname, newfontsize, newfontitalic, newfontbold, newfontunderlined, newfontstrikeout, newfontcharset));
      return(IntPtr.Zero);
    }

    /// <summary>
    /// Applies each button's enabled flag. If no existing button other than index 8 is still
    /// enabled, it force-enables the first existing one outside index 8. Example: buttons 0 and 1
    /// exist and both are disabled, so button 0 is enabled.
    /// </summary>
    public void EnableButtons()
    { for(int i=0; i<BtnCount; i++)
        dlgbutton[i].EnableButton(false);

      for(int i=0; i<BtnCount; i++)
        if(i!=8 && NativeMethods.WindowExists(dlgbutton[i].hwnd) && dlgbutton[i].enabled)
          return;

      for(int i=0; i<BtnCount; i++)
        if(i!=8 && NativeMethods.WindowExists(dlgbutton[i].hwnd))
        { dlgbutton[i].EnableButton(true);
          break;
        }
    }

    public void EnableButtonCaptions(bool enabled)
    { for(int i=0; i<BtnCount; i++)
        dlgbutton[i].isuserdefinedwindowtext = enabled?1:0;
    }

    public void SetButtonCaptions()
    { for(int i=0; i<BtnCount; i++)
        dlgbutton[i].SetButtonCaption();
    }

    public void SetButtonFonts()
    { for(int i=0; i<BtnCount; i++)
        dlgbutton[i].SetWindowFont();
    }

    /// <summary>
    /// Returns the existing standard button with the largest parentpos.x. It returns -1 when none
    /// exists or all sit at x 0, because the comparison must beat a starting value of 0.
    /// GetStdHeight, GetAuxWidth and InsertAuxButtons index with the result, so a standard button
    /// with positive x must exist.
    /// </summary>
    public int GetRightButtonId()
    { int maxX=0;
      int maxId=-1;

      for(int i=0; i<NativeMethods.MbButtonCount; i++)
        if(NativeMethods.WindowExists(dlgbutton[i].hwnd) && maxX<dlgbutton[i].parentpos.x)
        { maxX = dlgbutton[i].parentpos.x;
          maxId = i;
        }
      return(maxId);
    }

    /// <summary>
    /// moveY is passed as an absolute client y, so every standard button ends up on the same row,
    /// shifted by moveX.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void MoveButtons(int moveX, int moveY)
    { for(int i=0; i<NativeMethods.MbButtonCount; i++)
        dlgbutton[i].MoveButton(moveX, moveY);
    }

    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void CreateTooltips()
    { for(int i=0; i<NativeMethods.MbButtonCount; i++)
        dlgbutton[i].CreateTooltip();
    }

    /// <summary>
    /// Restores the tooltip, caption, enabled flag and default font for every slot, and clears all
    /// caption flags.
    /// </summary>
    public void ResetButtons()
    { // internals
      for(int i=0; i<BtnCount; i++)
      { dlgbutton[i].AssignCtrlToolTip("");
        dlgbutton[i].AssignButtonCaption("");
        dlgbutton[i].enabled = true;
        dlgbutton[i].AssignCtrlFont("", 0, 0, 0, 0, 0, NativeMethods.DEFAULT_CHARSET);
        EnableButtonCaptions(false);
      }
    }

    /// <summary>
    /// Clears only the tooltip text; existing tooltip windows keep their text until CreateTooltip
    /// runs again.
    /// </summary>
    public void ResetTooltips()
    { // internals
      for(int i=0; i<FixedValues.BUTTON_TYPE_COUNT; i++)
        dlgbutton[i].AssignCtrlToolTip("");
    }

    public int GetStdHeight()
    { int nId = GetRightButtonId();
      return(dlgbutton[nId].GetClientHeight());
    }

    /// <summary>
    /// Span from the leftmost left edge to the rightmost right edge of the existing standard
    /// buttons, taken from their cached rect. Example: lefts 20 and 110 with rights 95 and 300 give
    /// 300 - 20 + 1 = 281.
    /// </summary>
    public int GetStdWidth()
    { int nMin=4095*16;
      int nMax=0;

      for(int i=0; i<NativeMethods.MbButtonCount; i++)
        if(NativeMethods.WindowExists(dlgbutton[i].hwnd))
        { nMin = Math.Min(nMin,dlgbutton[i].rect.left);
          nMax = Math.Max(nMax,dlgbutton[i].rect.right);
        }
      return(nMax-nMin+1);
    }

    /// <summary>
    /// Reserves one standard button width plus spacing for each auxiliary slot with a caption.
    /// Example: a width of 75 and two captioned slots give 2 × (75 + MbButtonSpacingX).
    /// </summary>
    public int GetAuxWidth()
    { int nId = GetRightButtonId();
      int nWidth=0;
      int nBtnWidth = dlgbutton[nId].GetClientWidth();

      for(int i=NativeMethods.MbButtonAUX1; i<BtnCount; i++)
        if(dlgbutton[i].customcaption.Length>0)
          nWidth+=nBtnWidth+NativeMethods.MbButtonSpacingX;
      return(nWidth);
    }

    /// <summary>
    /// Adds two scroll bar widths as margin around the standard and auxiliary button widths.
    /// </summary>
    public int GetAllWidth()
    { return(GetAuxWidth()+NativeMethods.GetSystemMetrics(NativeMethods.SM_CXHSCROLL)*2+GetStdWidth());
    }

    /// <summary>
    /// Copies style, extended style, width, height and top from the template button. x =
    /// MbButtonMarginX + (width + MbButtonSpacingX) × auxbtnpos, so position 2 with width 75 lands
    /// at MbButtonMarginX + 2 × (75 + MbButtonSpacingX).
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void InsertAuxButton(int btnindex, int auxbtnpos, int stdbtnid)
    {
      uint uStyle = (uint)NativeMethods.GetWindowLong(dlgbutton[stdbtnid].hwnd, NativeMethods.GWL_STYLE);
      uint uStyleEx = (uint)NativeMethods.GetWindowLong(dlgbutton[stdbtnid].hwnd, NativeMethods.GWL_EXSTYLE);
      int btnX = dlgbutton[stdbtnid].GetClientWidth();
      int btnY = dlgbutton[stdbtnid].GetHeight();
      IntPtr hParentHWnd = dlgbutton[stdbtnid].hParent;

      NativeMethods.RECT rect;
      rect = new NativeMethods.RECT();
      rect.left = NativeMethods.MbButtonMarginX+(btnX+NativeMethods.MbButtonSpacingX)*auxbtnpos;
      rect.top = dlgbutton[stdbtnid].parentpos.y;
      // right and bottom hold width and height here, as CreateWindowEx takes them.
      rect.right = btnX;
      rect.bottom = btnY;

      IntPtr ctrlid = new IntPtr(btnindex+NativeMethods.MbButton1);
      dlgbutton[btnindex].AssignHWnd(NativeMethods.CreateWindowEx(uStyleEx, "BUTTON", dlgbutton[btnindex].customcaption, uStyle, (uint)rect.left, (uint)rect.top, (uint)rect.right, (uint)rect.bottom, hParentHWnd, ctrlid, NativeMethods.GetModuleHandle(null), IntPtr.Zero));
    }

    /// <summary>
    /// Positions count only slots that have captions, so empty slots leave no gap; each new button
    /// then gets its tooltip, font and enabled state.
    /// </summary>
    [SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode=true)]
    public void InsertAuxButtons()
    { int auxbtnpos=0;
      int stdbtnid=GetRightButtonId();

      for(int i=NativeMethods.MbButtonAUX1; i<BtnCount; i++)
        if(dlgbutton[i].customcaption.Length!=0)
        { InsertAuxButton(i, auxbtnpos++, stdbtnid);
          dlgbutton[i].CreateTooltip();
          dlgbutton[i].SetWindowFont();
          dlgbutton[i].EnableButton(false);
        }
    }

    /// <summary>
    /// Returns ctrlid when it falls in the checked auxiliary range and the sender handle matches
    /// that slot's window; otherwise returns 0.
    /// </summary>
    public int AuxBtnClickProcessed(int ctrlid, IntPtr btnhwnd)
    { if(ctrlid>NativeMethods.MbButtonCount && ctrlid<=BtnCount)
        if(btnhwnd == dlgbutton[ctrlid-NativeMethods.MbButton1].hwnd)
          return(ctrlid);
      return(0);
    }
  }

  /// <summary>
  /// Disposing destroys only those static windows the items created themselves.
  /// </summary>
  class DlgStaticWindows : BaseDisposable
  {
    internal MsgboxStaticWindow[] stw;
    protected int WinCount;

    public DlgStaticWindows(int WinCount)
    { this.WinCount = WinCount;
      stw = new MsgboxStaticWindow[WinCount];
      for(int i=0; i<WinCount; i++)
        stw[i] = new MsgboxStaticWindow();
    }

    protected override void Dispose(bool disposing)
    { DestroyStaticWindows();
      base.Dispose (disposing);
    }

    public void DestroyStaticWindows()
    { for(int i=0; i<WinCount; i++)
        stw[i].DestroyStaticWindow();
    }
  }

  /// <summary>
  /// The brush is used only while isuserdefinedbackcolor is set and the brush handle is a valid
  /// pointer.
  /// </summary>
  class DlgColor : BaseDisposable
  { public bool isuserdefinedbackcolor;
    internal DlgBrush brush;

    public DlgColor()
    { brush = new DlgBrush();
    }

    protected override void Dispose(bool disposing)
    { brush.Dispose();
      base.Dispose(disposing);
    }

    public bool BrushValid()
    { return(isuserdefinedbackcolor && NativeMethods.ValidPointer(brush.hBrush));
    }
  }

  /// <summary>
  /// Each Load and Reset method forwards to the slot's brush; an out-of-range index returns 0 or
  /// IntPtr.Zero without touching any brush.
  /// </summary>
  class DlgColors
  { public DlgColor[] dlgcolor;
    protected int ClrCount;

    public DlgColors(int ClrCount)
    { this.ClrCount = ClrCount;
      dlgcolor = new DlgColor[ClrCount];
      for(int i=0; i<ClrCount; i++)
        dlgcolor[i] = new DlgColor();
    }

    /// <summary>
    /// Switches use of the custom brushes on or off for every slot without changing the brushes
    /// themselves.
    /// </summary>
    public void EnableUdfBackcolors(bool enable)
    { for(int i=0; i<ClrCount; i++)
        dlgcolor[i].isuserdefinedbackcolor = enable;
    }

    public int ResetBackcolor(int colorindex)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.ResetBackcolor());
      return(0);
    }

    public IntPtr LoadBackcolorFromSolidColor(int colorindex, int crColor)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.LoadBackcolorFromSolidColor(crColor));
      return(IntPtr.Zero);
    }

    public IntPtr LoadBackcolorFromSystemColor(int colorindex, int syscolorindex)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.LoadBackcolorFromSystemColor(syscolorindex));
      return(IntPtr.Zero);
    }

    public IntPtr LoadBackcolorFromHatchBrush(int colorindex, int hatchstyle, int crColor)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.LoadBackcolorFromHatchBrush(hatchstyle, crColor));
      return(IntPtr.Zero);
    }

    public IntPtr LoadBackcolorFromResourceFile(int colorindex, string resourcefile, int resourceindex)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.LoadBackcolorFromResourceFile(resourcefile, resourceindex));
      return(IntPtr.Zero);
    }

    public IntPtr LoadBackcolorFromBitmapFile(int colorindex, string bitmapfile)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.LoadBackcolorFromBitmapFile(bitmapfile));
      return(IntPtr.Zero);
    }

    public IntPtr LoadBackcolorFromHbitmap(int colorindex, IntPtr hbmp)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.LoadBackcolorFromHbitmap(hbmp));
      return(IntPtr.Zero);
    }

    public IntPtr LoadBackcolorFromHbrush(int colorindex, IntPtr hNewBrush)
    { if(colorindex>=0 && colorindex<ClrCount)
        return(dlgcolor[colorindex].brush.LoadBackcolorFromHbrush(hNewBrush));
      return(IntPtr.Zero);
    }
  }
}
