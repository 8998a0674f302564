/*
 * Builds a real dialog window with OK and Cancel buttons, drives the dialog classes over it in the
 * order they need, and prints the geometry they produce. The extra controls are measured first.
 * Their sizes are fed into DlgDimensions, and the dialog is resized to the computed client size.
 * Only then are the link, check box and text input inserted at the computed positions. Buttons are
 * recaptioned and moved after layout, and the icon and background colour are set last.
 */
using System;
using XMsgLib.Dlg;
using XMsgLib.Dlg.DlgClasses;

namespace XMsgLib.Example
{
    /// <summary>
    /// Plays the extended message box that uses the dialog classes: makes a dialog with OK and
    /// Cancel, lays out the message given on the command line with an icon, a link, a check box,
    /// a text input and an auxiliary button, and prints what was computed.
    /// </summary>
    internal static class Program
    {
        /// <summary>
        /// Thin wrapper so every window here is made with no extended style and the exe's module
        /// handle.
        /// </summary>
        private static IntPtr Create(string cls, string text, uint style, uint x, uint y, uint w, uint h, IntPtr parent, int id)
        {
            // The control ID is passed in the menu argument, which is how a child window gets its
            // ID; the dialog itself passes 0.
            return NativeMethods.CreateWindowEx(0, cls, text, style, x, y, w, h, parent, new IntPtr(id), NativeMethods.GetModuleHandle(null), IntPtr.Zero);
        }

        private static void Main(string[] args)
        {
            // Command-line words are joined with single spaces; with no arguments a fixed greeting
            // is used.
            string message = args.Length > 0 ? string.Join(" ", args) : "Hello from the extended message box.";
            uint child = NativeMethods.WS_CHILD | NativeMethods.WS_VISIBLE | NativeMethods.WS_TABSTOP;
            // "#32770" is the system dialog class; IDs 1 and 2 on the two buttons are IDOK and
            // IDCANCEL, so the button classes can find them by ID.
            IntPtr dlg = Create("#32770", "XMsgLib example", NativeMethods.WS_POPUP | NativeMethods.WS_VISIBLE, 100, 100, 300, 120, IntPtr.Zero, 0);
            Create("BUTTON", "OK", child, 130, 90, 75, 23, dlg, 1);
            Create("BUTTON", "Cancel", child, 215, 90, 75, 23, dlg, 2);
            MsgboxBaseWindow window = new MsgboxBaseWindow();
            window.AssignHWnd(dlg);

            // Sized for all button types, standard and auxiliary, so MbButtonAUX1 below is a valid
            // index.
            DlgButtons buttons = new DlgButtons(FixedValues.BUTTON_TYPE_COUNT);
            buttons.LocateButtons(dlg);
            buttons.AssignButtonCaption(0, "Accept");
            buttons.AssignButtonToolTip(0, "Takes the answer");
            buttons.AssignButtonCaption(NativeMethods.MbButtonAUX1, "Details");
            buttons.SetButtonCaptions();

            CtrlFont font = new CtrlFont();
            font.CreateCtrlFont();
            TextInput input = new TextInput();
            // Without this flag TextInput.InsertControl creates neither the label nor the edit
            // box.
            input.ctrlactive = true;
            input.AssignCaption("Your answer:");
            CheckBox check = new CheckBox();
            check.AssignCtrlCaption("Do not show again");
            HRefLabel link = new HRefLabel();
            link.AssignCtrlCaption("More on the web");
            // The link must be set before InsertControl, because AssignHWnd only adds the hand
            // cursor and SS_NOTIFY when href is already non-empty; it also becomes the tooltip
            // text.
            link.AssignCtrlHref(FixedValues.XMSG_DEMO_HREF);
            // Measuring now leaves each control's width and height in r.right and r.bottom, which
            // the layout below reads as heights.
            input.labelctrl.CalculateCtrlSize(dlg);
            check.CalculateCtrlSize(dlg);
            link.CalculateCtrlSize(dlg);

            DlgDimensions dim = new DlgDimensions();
            dim.EnableIcon(true);
            NativeMethods.RECT work = window.monitorinfo.rcWork;
            dim.SetMonitorDimensions(work.right - work.left, work.bottom - work.top);
            dim.SetHRefCtrlHeight(link.r.bottom);
            dim.SetBtnHeight(buttons.GetStdHeight());
            dim.SetTotalBtnWidth(buttons.GetAllWidth());
            dim.SetChkboxHeight(check.r.bottom);
            // The text input height is the label height plus 24 pixels for the edit box itself.
            dim.SetTextInputDimensions(200, input.labelctrl.r.bottom + 24);
            dim.CalculateDimensions(message, dlg, font.hfont, 0, 0);
            // The dialog is resized before controls are inserted, because CalculateCtrlSize and
            // TextBox.InsertControl cap widths against the parent's current client rectangle.
            window.PositionWindow(100, 100, dim.DlgClientOptDimensions.cx, dim.DlgClientOptDimensions.cy, NativeMethods.SWP_NOZORDER, 1);

            // The link sits directly above the icon position, lifted by its own measured height.
            link.AssignCtrlPosition(dim.IconPos.cx, dim.IconPos.cy - link.r.bottom);
            link.InsertControl(dlg);
            check.AssignCtrlPosition(dim.ChkboxPos.cx, dim.ChkboxPos.cy);
            check.InsertControl(dlg);
            input.labelctrl.AssignCtrlPosition(dim.TextInputPos.cx, dim.TextInputPos.cy);
            // The edit box starts just below the label, since r.bottom holds the label's height.
            input.textbox.AssignCtrlPosition(dim.TextInputPos.cx, dim.TextInputPos.cy + input.labelctrl.r.bottom);
            input.textbox.r.right = dim.TextInputDimensions.cx;
            // What is left of the text input height after the label goes to the edit box.
            input.textbox.r.bottom = dim.TextInputDimensions.cy - input.labelctrl.r.bottom;
            input.InsertControl(dlg);

            MsgboxButton rightmost = buttons.dlgbutton[buttons.GetRightButtonId()];
            // Shifts the buttons so the rightmost one's last pixel column lands DLGSIZE_BTN_RIGHT
            // from the client's right edge; e.g. client 300, margin 10, button at 215 wide 75
            // gives 300-10-289 = 1.
            int moveX = dim.DlgClientOptDimensions.cx - FixedValues.DLGSIZE_BTN_RIGHT - (rightmost.parentpos.x + rightmost.GetWidth() - 1);
            buttons.MoveButtons(moveX, dim.ToolPos.cy + dim.vrt_BtnMarginTop);
            buttons.InsertAuxButtons();
            buttons.SetButtonFonts();
            buttons.CreateTooltips();
            buttons.EnableButtons();

            DlgStaticWindows statics = new DlgStaticWindows(FixedValues.STW_COUNT);
            statics.stw[FixedValues.STW_ICON].CreateWindowInternally(dlg, 0x14, false);
            statics.stw[FixedValues.STW_ICON].SetClientWindowPos(dim.IconPos.cx, dim.IconPos.cy, 32, 32, NativeMethods.SWP_NOZORDER);
            DlgIcons icons = new DlgIcons(FixedValues.ICON_COUNT);
            icons.dwStyle = (int)XMessageBoxIcon.UserIcon;
            icons.LoadIconFromFileType(icons.dwStyle, "message.txt");
            icons.SetIcon(statics.stw[FixedValues.STW_ICON].hwnd);
            DlgColors colors = new DlgColors(FixedValues.DLGCOLOR_COUNT);
            colors.EnableUdfBackcolors(true);
            colors.LoadBackcolorFromSolidColor(FixedValues.DLGCOLOR_MAIN, 0xF0F0F0);

            Console.WriteLine("message: " + message);
            Console.WriteLine("client size: {0} x {1}", dim.DlgClientOptDimensions.cx, dim.DlgClientOptDimensions.cy);
            Console.WriteLine("icon at {0},{1}; message at {2},{3}, {4} x {5}", dim.IconPos.cx, dim.IconPos.cy, dim.MsgPos.cx, dim.MsgPos.cy, dim.MsgOptDimensions.cx, dim.MsgOptDimensions.cy);
            Console.WriteLine("tool bar at {0},{1}; check box at {2},{3}; text input at {4},{5}, {6} x {7}", dim.ToolPos.cx, dim.ToolPos.cy, dim.ChkboxPos.cx, dim.ChkboxPos.cy, dim.TextInputPos.cx, dim.TextInputPos.cy, dim.TextInputDimensions.cx, dim.TextInputDimensions.cy);
            Console.WriteLine("label {0} x {1}; text box {2} x {3}; check box {4} x {5}; link {6} x {7}", input.labelctrl.r.right, input.labelctrl.r.bottom, input.textbox.r.right, input.textbox.r.bottom, check.r.right, check.r.bottom, link.r.right, link.r.bottom);
            // Buttons whose windows were never found or inserted are skipped.
            foreach (MsgboxButton button in buttons.dlgbutton)
                if (NativeMethods.WindowExists(button.hwnd))
                    Console.WriteLine("button {0} \"{1}\" at {2},{3}", button.ctrlid, button.windowtext, button.parentpos.x, button.parentpos.y);
            // Both checks report only whether a non-zero handle was obtained.
            Console.WriteLine("icon set: {0}; background brush usable: {1}", icons.dlgicon[0].hIcon != IntPtr.Zero, colors.dlgcolor[FixedValues.DLGCOLOR_MAIN].BrushValid());
        }
    }
}
