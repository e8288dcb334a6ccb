/*
 * Wraps a native signal source behind a handle. It is set either to a colour given as a hex string
 * or to an image path, then started and stopped. It implements ILObject, so its handle can be
 * given to any method that takes a source, and it is destroyed once by Dispose or the finalizer.
 */
using System;

namespace PelreNex.SDK
{
    public class LSignal : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LSignal()
        {
            _handle = NativeMethods.SignalCreate();
        }

        ~LSignal()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The handle is cleared after the destroy call, so a repeated release does nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.SignalDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void SetColor(string hex)
        {
            NativeMethods.SignalSetColor(_handle, hex);
        }

        public void SetImage(string path)
        {
            NativeMethods.SignalSetImage(_handle, path);
        }

        public bool Start()
        {
            // Any non-zero native result maps to true.
            return NativeMethods.SignalStart(_handle) != 0;
        }

        public void Stop()
        {
            NativeMethods.SignalStop(_handle);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
