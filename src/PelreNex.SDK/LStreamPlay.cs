/*
 * Wraps a native player for an incoming stream. A caller sets the URL and any key/value props,
 * then plays and stops it and reads the status through a ref argument. It implements ILObject, so
 * its handle can feed a mixer layer or any other method that takes a source. The handle is
 * destroyed once by Dispose or the finalizer.
 */
using System;

namespace PelreNex.SDK
{
    public class LStreamPlay : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LStreamPlay()
        {
            _handle = NativeMethods.StreamPlayCreate();
        }

        ~LStreamPlay()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The zero check and reset mean the native destroy runs at most once.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.StreamPlayDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void StreamUrlSet(string url)
        {
            NativeMethods.StreamPlayUrlSet(_handle, url);
        }

        public void Play()
        {
            NativeMethods.StreamPlayPlay(_handle);
        }

        public void Stop()
        {
            NativeMethods.StreamPlayStop(_handle);
        }

        public void StatusGet(ref int status)
        {
            // The caller's variable goes to the native call by reference, and the status is
            // reported there.
            NativeMethods.StreamPlayStatusGet(_handle, ref status);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.StreamPlaySetProps(_handle, key, value);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
