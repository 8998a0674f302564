/*
 * Exercises DlgIcons, DlgIcon, DlgColors and DlgBrush against small files made by Dialog.TempFile.
 * Each loader stores its handle in a slot chosen by a style's icon bits or by a colour index, and
 * returns it. It returns zero when the source, style or index cannot be used. Handles the classes
 * load themselves are released on reset, while handles passed in by the caller and system-colour
 * brushes are left alive. The tests show this by whether a later DeleteObject or DestroyIcon still
 * succeeds. A stored brush only counts as valid once user-defined backcolours are switched on.
 */
using System;
using Xunit;
using XMsgLib.Dlg;
using XMsgLib.Dlg.DlgClasses;
using static XMsgLib.Dlg.DlgClasses.NativeMethods;

namespace XMsgLib.Tests
{
    /// <summary>Icons and backgrounds.</summary>
    public class ResourceTests
    {
        [Fact]
        public void IconsAreLoadedIntoTheStylesSlotAndSetOnAStaticWindow()
        {
            string ico = Dialog.TempFile(".ico");
            var icons = new DlgIcons(FixedValues.ICON_COUNT);
            // ExtractIcon makes a handle that the caller owns, which is handed over as the user
            // icon.
            IntPtr own = ExtractIcon(IntPtr.Zero, ico, 0);
            icons.LoadIconFromHicon((int)XMessageBoxIcon.UserIcon, own);
            IntPtr stop = icons.LoadIconFromResourceFile((int)XMessageBoxIcon.Stop, ico, 0);
            IntPtr question = icons.LoadIconFromFileType((int)XMessageBoxIcon.Question, "notes.txt");
            IntPtr warning = icons.LoadIconFromIconFile((int)XMessageBoxIcon.Warning, ico);
            // The slots are ordered user icon, stop, question, warning and information; the
            // information slot stays empty.
            Assert.Equal(new[] { own, stop, question, warning, IntPtr.Zero }, Array.ConvertAll(icons.dlgicon, slot => slot.hIcon));
            Assert.DoesNotContain(IntPtr.Zero, new[] { own, stop, question, warning });

            IntPtr dlg = Dialog.Create();
            IntPtr icon = Dialog.Child(dlg, "STATIC", "", 0x14, 10, 10, 32, 32);
            icons.dwStyle = (int)XMessageBoxIcon.Warning;
            // Without isuserdefined, a stock style's icon is not set, as the next test shows.
            icons.isuserdefined = true;
            // SetIcon answers the slot it used, which is the exclamation slot for a warning style.
            Assert.Equal(FixedValues.ICON_ID_EXCLAMATION, icons.SetIcon(icon));
            // STM_GETICON reads back the handle that was put on the static window.
            Assert.Equal(warning, SendMessage(icon, Dialog.STM_GETICON, IntPtr.Zero, IntPtr.Zero));
            DestroyWindow(dlg);
        }

        [Fact]
        public void TheStylesIconBitsPickTheSlotAndAStyleWithoutThemIsIgnored()
        {
            string ico = Dialog.TempFile(".ico");
            var icons = new DlgIcons(FixedValues.ICON_COUNT);
            const int MB_OKCANCEL = 1, MB_DEFBUTTON2 = 0x100;
            // MB_OKCANCEL (1) and MB_DEFBUTTON2 (0x100) fall outside MB_ICONMASK (0xF0), so only
            // the information bits pick the slot.
            Assert.NotEqual(IntPtr.Zero, icons.LoadIconFromIconFile((int)XMessageBoxIcon.Information | MB_OKCANCEL | MB_DEFBUTTON2, ico));
            Assert.NotEqual(IntPtr.Zero, icons.dlgicon[FixedValues.ICON_ID_ASTERISK].hIcon);
            // A style with no icon bits selects no slot and loads nothing.
            Assert.Equal(IntPtr.Zero, icons.LoadIconFromIconFile(MB_OKCANCEL, ico));
            // A missing file gives zero and leaves the stop slot empty.
            Assert.Equal(IntPtr.Zero, icons.LoadIconFromIconFile((int)XMessageBoxIcon.Stop, ico + ".missing"));
            Assert.Equal(new[] { false, false, false, false, true }, Array.ConvertAll(icons.dlgicon, slot => slot.hIcon != IntPtr.Zero));

            // a stock style's icon is set only when isuserdefined; the user icon always is
            IntPtr dlg = Dialog.Create();
            IntPtr stat = Dialog.Child(dlg, "STATIC", "", 0x14, 10, 10, 32, 32);
            icons.dwStyle = (int)XMessageBoxIcon.Information;
            icons.SetIcon(stat);
            // isuserdefined was never set on this instance, so the information icon is not put on
            // the window.
            Assert.Equal(IntPtr.Zero, SendMessage(stat, Dialog.STM_GETICON, IntPtr.Zero, IntPtr.Zero));
            IntPtr user = icons.LoadIconFromIconFile((int)XMessageBoxIcon.UserIcon, ico);
            icons.dwStyle = (int)XMessageBoxIcon.UserIcon;
            icons.SetIcon(stat);
            // The user icon is applied without isuserdefined.
            Assert.Equal(user, SendMessage(stat, Dialog.STM_GETICON, IntPtr.Zero, IntPtr.Zero));
            DestroyWindow(dlg);
        }

        [Fact]
        public void AnOwnIconIsDestroyedOnResetABorrowedOneIsNot()
        {
            string ico = Dialog.TempFile(".ico");
            var owned = new DlgIcon();
            IntPtr fromFile = owned.LoadIconFromIconFile(ico);
            // The icon loaded from a file is owned, so ResetObject destroys it and the later
            // DestroyIcon fails.
            owned.ResetObject();
            Assert.Equal(IntPtr.Zero, owned.hIcon);
            Assert.False(DestroyIcon(fromFile));

            var borrowed = new DlgIcon();
            IntPtr callers = ExtractIcon(IntPtr.Zero, ico, 0);
            borrowed.LoadIconFromHicon(callers);
            borrowed.Dispose();
            // A handle given through LoadIconFromHicon is borrowed: Dispose leaves it, and the
            // caller's DestroyIcon succeeds.
            Assert.True(DestroyIcon(callers));
        }

        [Fact]
        public void EveryKindOfBrushLoadsAndIsUsableOnceSwitchedOn()
        {
            string bmp = Dialog.TempFile(".bmp"), dll = Dialog.TempFile(".dll");
            var colors = new DlgColors(FixedValues.DLGCOLOR_COUNT);
            DlgBrush brush = colors.dlgcolor[FixedValues.DLGCOLOR_MAIN].brush;
            const int main = FixedValues.DLGCOLOR_MAIN, COLOR_BTNFACE = 15, WHITE_BRUSH = 0, HS_CROSS = 4;
            IntPtr bitmap = LoadImage(IntPtr.Zero, bmp, (int)Win32.IMAGE_BITMAP, 0, 0, Win32.LR_LOADFROMFILE);
            IntPtr callers = CreateSolidBrush(0x00FF00);
            var origins = new System.Collections.Generic.List<int>();
            IntPtr dc = CreateCompatibleDC(IntPtr.Zero), white = GetStockObject(WHITE_BRUSH);
            SelectObject(dc, white);
            // Each returned handle must be the brush's hBrush and must select into the DC as a
            // brush. SelectObject returning white proves the swap took place, and white is
            // reselected for the next load.
            Action<IntPtr> loaded = h =>
            {
                Assert.NotEqual(IntPtr.Zero, h);
                Assert.Equal(h, brush.hBrush);
                Assert.Equal(white, SelectObject(dc, h)); // it paints as a brush
                SelectObject(dc, white);
                origins.Add(brush.BrushOrg);
            };
            loaded(colors.LoadBackcolorFromSolidColor(main, 0x0000FF));
            loaded(colors.LoadBackcolorFromSystemColor(main, COLOR_BTNFACE));
            // The stock brush is loaded on the DlgBrush directly rather than through DlgColors.
            loaded(brush.LoadBackcolorFromStockObjects(WHITE_BRUSH));
            loaded(colors.LoadBackcolorFromHatchBrush(main, HS_CROSS, 0));
            loaded(colors.LoadBackcolorFromResourceFile(main, dll, 101));
            loaded(colors.LoadBackcolorFromBitmapFile(main, bmp));
            loaded(colors.LoadBackcolorFromHbitmap(main, bitmap));
            loaded(colors.LoadBackcolorFromHbrush(main, callers));
            // Equal values pair the system-colour and stock-object brushes (2) and the bitmap-file
            // and HBITMAP brushes (5); every other source has its own value.
            Assert.Equal(new[] { 1, 2, 2, 3, 4, 5, 5, 6 }, origins);

            // A loaded brush is not yet valid. EnableUdfBackcolors(true) makes it valid, and
            // ResetBackcolor makes it invalid again.
            Assert.False(colors.dlgcolor[main].BrushValid());
            colors.EnableUdfBackcolors(true);
            Assert.True(colors.dlgcolor[main].BrushValid());
            colors.ResetBackcolor(main);
            Assert.False(colors.dlgcolor[main].BrushValid());
        }

        [Fact]
        public void OwnBrushesAreReleasedCallerAndSystemOnesKept()
        {
            var colors = new DlgColors(FixedValues.DLGCOLOR_COUNT);
            IntPtr solid = colors.LoadBackcolorFromSolidColor(0, 0x123456);
            colors.ResetBackcolor(0);
            // The solid brush was created by the class, so the reset deleted it.
            Assert.False(DeleteObject(solid));

            IntPtr callers = CreateSolidBrush(0x654321);
            colors.LoadBackcolorFromHbrush(1, callers);
            colors.dlgcolor[1].Dispose();
            // The caller's brush survives Dispose of its slot.
            Assert.True(DeleteObject(callers));

            colors.LoadBackcolorFromSystemColor(2, 5);
            // System-colour brushes are marked not to be released.
            Assert.False(colors.dlgcolor[2].brush.releasehandle);
            // A resource file that cannot be loaded gives a zero handle.
            Assert.Equal(IntPtr.Zero, colors.LoadBackcolorFromResourceFile(2, "/nonexistent/res.dll", 1));
        }

        [Fact]
        public void AnOutOfRangeColourIndexGivesAZeroHandle()
        {
            var colors = new DlgColors(FixedValues.DLGCOLOR_COUNT);
            // DLGCOLOR_COUNT is one past the last slot, so it is refused with zero, and so is -1.
            Assert.Equal(IntPtr.Zero, colors.LoadBackcolorFromSolidColor(FixedValues.DLGCOLOR_COUNT, 0xFF));
            Assert.Equal(IntPtr.Zero, colors.LoadBackcolorFromHbrush(-1, CreateSolidBrush(0xFF)));
            Assert.Equal(0, colors.ResetBackcolor(7));
        }
    }
}
