/*
 * Wraps a native stinger clip. Load reads a file at a target width, height and frame rate, and
 * returns true for any non-zero native result. PlayOnce and Stop drive playback, and StatusGet
 * reports the state through a ref argument. Clear calls the native clear, and the handle itself is
 * destroyed once by Dispose or the finalizer.
 */
using System;

namespace PelreNex.SDK
{
    public class LStinger : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LStinger()
        {
            _handle = NativeMethods.StingerCreate();
        }

        ~LStinger()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The zero check and reset keep Dispose and the finalizer from destroying the handle
        /// twice.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.StingerDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public bool Load(string path, int targetWidth, int targetHeight, double fps)
        {
            // The target size and frame rate go to the native loader exactly as given.
            return NativeMethods.StingerLoad(_handle, path, targetWidth, targetHeight, fps) != 0;
        }

        public void Clear()
        {
            NativeMethods.StingerClear(_handle);
        }

        public void PlayOnce()
        {
            NativeMethods.StingerPlayOnce(_handle);
        }

        public void Stop()
        {
            NativeMethods.StingerStop(_handle);
        }

        public void StatusGet(ref int status)
        {
            NativeMethods.StingerStatusGet(_handle, ref status);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
