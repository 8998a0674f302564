using System;
using System.IO;
using System.Runtime.InteropServices;
using Xunit;
using static XMsgLib.Dlg.DlgClasses.NativeMethods;

// The Win32 stand-in keeps one window and object table: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace XMsgLib.Tests
{
    /// <summary>Makes the windows that the message box hands the dialog classes.</summary>
    internal static class Dialog
    {
        internal const int GWL_ID = -12, WM_GETFONT = 0x31, BM_GETCHECK = 0xF0, STM_GETICON = 0x171;
        internal const uint WS_DISABLED = 0x08000000;

        /// <summary>A dialog at 100,100, 300 x 120, with 75 x 23 buttons of the given ids at y 90.</summary>
        internal static IntPtr Create(params int[] buttonIds)
        {
            IntPtr dlg = CreateWindowEx(0, "#32770", "Test", WS_POPUP | WS_VISIBLE, 100, 100, 300, 120, IntPtr.Zero, IntPtr.Zero, GetModuleHandle(null), IntPtr.Zero);
            for (int i = 0; i < buttonIds.Length; i++)
                Child(dlg, "BUTTON", "Button" + buttonIds[i], buttonIds[i], 20 + 85 * i, 90, 75, 23);
            return dlg;
        }

        internal static IntPtr Child(IntPtr parent, string cls, string text, int id, int x, int y, int w, int h)
        {
            return CreateWindowEx(0, cls, text, WS_CHILD | WS_VISIBLE, (uint)x, (uint)y, (uint)w, (uint)h, parent, new IntPtr(id), GetModuleHandle(null), IntPtr.Zero);
        }

        internal static string Text(IntPtr hwnd)
        {
            var text = new System.Text.StringBuilder(256);
            GetWindowText(hwnd, text, text.Capacity);
            return text.ToString();
        }

        internal static bool Enabled(IntPtr hwnd) { return (GetWindowLong(hwnd, GWL_STYLE) & WS_DISABLED) == 0; }

        /// <summary>A file that exists, for the loaders that read one.</summary>
        internal static string TempFile(string extension)
        {
            string path = Path.Combine(Path.GetTempPath(), "xmsglib-test" + extension);
            File.WriteAllText(path, "x");
            return path;
        }

        [DllImport("libc")] private static extern int dup(int fd);
        [DllImport("libc")] private static extern int dup2(int fd, int fd2);

        /// <summary>What native code prints to standard output while action runs.</summary>
        internal static string NativeOutput(Action action)
        {
            string path = Path.GetTempFileName();
            using (FileStream file = File.Open(path, FileMode.Create))
            {
                int saved = dup(1);
                dup2((int)file.SafeFileHandle.DangerousGetHandle(), 1);
                try { action(); }
                finally { dup2(saved, 1); }
            }
            return File.ReadAllText(path);
        }
    }
}
