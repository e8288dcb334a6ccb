/*
 * Wraps a native outgoing stream. A caller sets the URL and key, picks which source handle to send
 * with StreamObject, applies key/value props, and then starts it. Start maps any non-zero native
 * result to true, and the status is read back through a ref argument. The handle is destroyed once
 * by Dispose or the finalizer.
 */
using System;

namespace PelreNex.SDK
{
    public class LStream : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LStream()
        {
            _handle = NativeMethods.StreamCreate();
        }

        ~LStream()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The handle is cleared right after the destroy call, so a second release skips it.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.StreamDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void StreamUrlSet(string url)
        {
            NativeMethods.StreamUrlSet(_handle, url);
        }

        public void StreamKeySet(string key)
        {
            NativeMethods.StreamKeySet(_handle, key);
        }

        public bool Start()
        {
            return NativeMethods.StreamStart(_handle) != 0;
        }

        public void Stop()
        {
            NativeMethods.StreamStop(_handle);
        }

        public void StatusGet(ref int status)
        {
            NativeMethods.StreamStatusGet(_handle, ref status);
        }

        public void StreamObject(ILObject source)
        {
            // Only the source's handle is passed; a null source throws NullReferenceException
            // first.
            NativeMethods.StreamObject(_handle, source.Handle);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.StreamSetProps(_handle, key, value);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
