/*
 * Wraps a native multiview display. SetupGrid lays out the grid from an orientation and a base
 * count. Sources are placed at row/column cells with a size and a label. Program and preview can
 * be set either as whole sources or as grid cells. Removal, tally clearing and renaming all
 * address a cell by row and column. The handle is created in the constructor and destroyed once by
 * Dispose or the finalizer.
 */
using System;

namespace PelreNex.SDK
{
    public class LMultiview : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LMultiview()
        {
            _handle = NativeMethods.MultiviewCreate();
        }

        ~LMultiview()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The zero check and reset let Dispose and the finalizer both run without destroying the
        /// handle twice.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.MultiviewDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void SetupGrid(int orientation, int baseCount)
        {
            NativeMethods.MultiviewSetupGrid(_handle, orientation, baseCount);
        }

        public void SetPVWSource(ILObject source)
        {
            NativeMethods.MultiviewSetPvwSource(_handle, source.Handle);
        }

        public void SetPGMSource(ILObject source)
        {
            NativeMethods.MultiviewSetPgmSource(_handle, source.Handle);
        }

        /// <summary>
        /// Only source.Handle is passed; a null source throws NullReferenceException before any
        /// native call.
        /// </summary>
        public void SetGridPos(ILObject source, int row, int col, int size, string name)
        {
            NativeMethods.MultiviewSetGridPos(_handle, source.Handle, row, col, size, name);
        }

        public void RemoveGridPos(int row, int col)
        {
            NativeMethods.MultiviewRemoveGridPos(_handle, row, col);
        }

        /// <summary>
        /// The PGM and PVW cell setters take a position only, unlike SetPGMSource and SetPVWSource,
        /// which take a source handle.
        /// </summary>
        public void SetGridPGM(int row, int col)
        {
            NativeMethods.MultiviewSetGridPgm(_handle, row, col);
        }

        public void SetGridPVW(int row, int col)
        {
            NativeMethods.MultiviewSetGridPvw(_handle, row, col);
        }

        public void ClearTally(int row, int col)
        {
            NativeMethods.MultiviewClearTally(_handle, row, col);
        }

        public void SetGridName(int row, int col, string name)
        {
            NativeMethods.MultiviewSetGridName(_handle, row, col, name);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
