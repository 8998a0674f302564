/*
 * Support types for dialog code: a disposable base that routes explicit disposal and finalization
 * through one overridable Dispose(bool), a holder for a dialog's result values, and a holder for
 * position, alignment and maximum size. Both holders start zeroed and can be reset to zero.
 */
using System;

namespace XMsgLib.Dlg.DlgClasses
{
    #region Support Classes
    internal class BaseDisposable : IDisposable
    {
        public void Dispose()
        {
            // Cleanup runs with disposing true, then the finalizer is suppressed so it is not
            // repeated.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Does nothing by default; subclasses override it, and disposing is false only when the
        /// finalizer calls it.
        /// </summary>
        protected virtual void Dispose(bool disposing) { }

        ~BaseDisposable()
        {
            Dispose(false);
        }
    }

    internal class DlgReturn
    {
        public int returnedvalue;
        public long elapsedtime;
        public bool closedontimeout;
        public int auxctnctrlid;

        public DlgReturn()
        {
            ResetObject();
        }

        ~DlgReturn()
        {
            ResetObject();
        }

        public void ResetObject()
        {
            returnedvalue = 0;
            elapsedtime = 0;
            closedontimeout = false;
            auxctnctrlid = 0;
        }
    }

    internal class DlgPosition
    {
        public int isuserdefined;
        internal NativeMethods.POINT position;
        internal NativeMethods.POINT align;
        internal NativeMethods.POINT maxdim;

        internal DlgPosition()
        {
            // The POINT fields are assigned before ResetObject, which writes their x and y
            // members.
            position = new NativeMethods.POINT(0, 0);
            align = new NativeMethods.POINT(0, 0);
            maxdim = new NativeMethods.POINT(0, 0);
            ResetObject();
        }

        private void ResetObject()
        {
            ResetPosition();
            ResetMaxSize();
        }

        public void ResetMaxSize()
        {
            maxdim.x = 0;
            maxdim.y = 0;
        }

        /// <summary>
        /// Clears the user-defined flag, position and alignment but leaves maxdim, which only
        /// ResetMaxSize clears.
        /// </summary>
        public void ResetPosition()
        {
            isuserdefined = 0;
            position.x = 0;
            position.y = 0;
            align.x = 0;
            align.y = 0;
        }
    }
    #endregion
}
