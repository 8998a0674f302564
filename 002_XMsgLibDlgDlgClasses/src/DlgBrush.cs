/*
 * Holds one brush handle for a dialog background. The brush can come from a solid color, a stock
 * object, a system color, a hatch, a bitmap in a resource module, a bitmap file, a bitmap handle,
 * or an existing brush. Every Load method first calls ResetObject, which deletes the current brush
 * only when releasehandle is set. It then stores the new handle, whether this object must delete
 * it, and a BrushOrg code for the kind of source. Each Load method returns the stored handle,
 * which is zero if creation failed.
 */
using System;
using XMsgLib.Dlg.DlgClasses;

namespace XMsgLib.Dlg.DlgClasses
{
    internal class DlgBrush:BaseDisposable
    {
        public IntPtr hBrush;
        /// <summary>
        /// Code from FixedValues for the kind of source last loaded; ResetObject leaves it
        /// unchanged.
        /// </summary>
        public int BrushOrg;
        /// <summary>
        /// True when this object must call DeleteObject on hBrush; false for brushes owned by the
        /// system or by the caller.
        /// </summary>
        public bool releasehandle;
        public DlgBrush()
        {
            hBrush = IntPtr.Zero;
        }

        public DlgBrush(int syscolorindex)
        {
            hBrush = IntPtr.Zero;
            LoadBackcolorFromSystemColor(syscolorindex);
        }

        protected override void Dispose(bool disposing)
        {
            ResetObject();
            base.Dispose(disposing);
        }

        public void ResetObject()
        {
            if (hBrush != IntPtr.Zero)
            {
                if (releasehandle)
                {
                    NativeMethods.DeleteObject(hBrush);
                }
            }
            // The handle is cleared even when it is not owned, so a borrowed brush is dropped
            // without being deleted.
            hBrush = IntPtr.Zero;
            releasehandle = false;
        }

        public int ResetBackcolor()
        {
            ResetObject();
            // Always returns 0.
            return 0;
        }

        public IntPtr LoadBackcolorFromSolidColor(int crColor)
        {
            ResetObject();
            hBrush = NativeMethods.CreateSolidBrush(crColor);
            releasehandle = true;
            BrushOrg = FixedValues.BRUSH_ORG_SOLID;
            return hBrush; 
        }

        public IntPtr LoadBackcolorFromStockObjects(int stockobjectindex)
        {
            ResetObject();
            hBrush = NativeMethods.GetStockObject(stockobjectindex);
            releasehandle = true;
            BrushOrg = FixedValues.BRUSH_ORG_SYSTEM;
            return hBrush; 
        }

        public IntPtr LoadBackcolorFromSystemColor(int syscolorindex)
        {
            ResetObject();
            hBrush = NativeMethods.GetSysColorBrush(syscolorindex);
            // Brushes from GetSysColorBrush belong to the system, so they are never deleted here.
            releasehandle = false;
            BrushOrg = FixedValues.BRUSH_ORG_SYSTEM;
            return hBrush; 
        }

        public IntPtr LoadBackcolorFromHatchBrush(int hatchstyle, int crColor)
        {
            ResetObject();
            hBrush = NativeMethods.CreateHatchBrush(hatchstyle, crColor);
            releasehandle = true;
            BrushOrg = FixedValues.BRUSH_ORG_HATCH;
            return hBrush; 
        }

        /// <summary>
        /// The bitmap is loaded from the module, a pattern brush is built from it, and the bitmap
        /// and the module are freed straight after; hBrush stays zero when the library cannot be
        /// loaded.
        /// </summary>
        public IntPtr LoadBackcolorFromResourceFile(string resourcefile, int resourceindex)
        {
            ResetObject();
            IntPtr hModule = NativeMethods.LoadLibrary(resourcefile);
            if (hModule != IntPtr.Zero)// was the module loaded successfully?
            {
                // resourceindex is passed as an integer resource id; width and height 0 load the
                // bitmap at its own size.
                IntPtr hbitmap = NativeMethods.LoadImage(hModule, new IntPtr(resourceindex), (int)Win32.IMAGE_BITMAP, 0, 0, 0);
                hBrush = NativeMethods.CreatePatternBrush(hbitmap);
                // The pattern brush does not need the bitmap after it is created, so the bitmap
                // can be deleted at once.
                NativeMethods.DeleteObject(hbitmap);
                NativeMethods.FreeLibrary(hModule);
            }
            // Set even when no brush was made; ResetObject checks for a zero handle first, so
            // nothing is deleted in that case.
            releasehandle = true;
            BrushOrg = FixedValues.BRUSH_ORG_RES;
            return hBrush; 
        }

        /// <summary>
        /// The pattern brush is built from the loaded bitmap, which is then freed; if loading fails
        /// hBrush remains zero and ResetObject skips it.
        /// </summary>
        public IntPtr LoadBackcolorFromBitmapFile(string bitmapfile)
        {
            ResetObject();
            // LR_LOADFROMFILE makes bitmapfile a file path rather than a resource name in the
            // current module.
            IntPtr hbitmap = NativeMethods.LoadImage(NativeMethods.GetModuleHandle(null),
                bitmapfile, (int)Win32.IMAGE_BITMAP, 0, 0, Win32.LR_LOADFROMFILE);
            if (hbitmap != IntPtr.Zero)
            { 
                hBrush = NativeMethods.CreatePatternBrush(hbitmap);
                NativeMethods.DeleteObject(hbitmap);
            }
            releasehandle = true;
            BrushOrg = FixedValues.BRUSH_ORG_BITMAP;
            return hBrush;
        }

        public IntPtr LoadBackcolorFromHbitmap(IntPtr hbmp)
        {
            ResetObject();
            // hbmp is not deleted here and stays with the caller; only the new brush is owned.
            hBrush = NativeMethods.CreatePatternBrush(hbmp);
            releasehandle = true;
            BrushOrg = FixedValues.BRUSH_ORG_BITMAP;
            return hBrush;
        }
        public IntPtr LoadBackcolorFromHbrush(IntPtr hNewBrush)
        {
            ResetObject();
            hBrush = hNewBrush;
            // The caller's brush is borrowed and never deleted by this object.
            releasehandle = false;
            BrushOrg = FixedValues.BRUSH_ORG_BRUSH;
            return hBrush; 
        }
    }
}
