/*
 * Wraps a native preview that renders into a window given by its handle. PreviewEnable attaches it
 * to a parent window and turns audio and video on or off. PreviewObject picks which source's
 * handle is shown. The other calls set props, status text, a name, audio and mute, or clear the
 * preview.
 */
using System;

namespace PelreNex.SDK
{
    public class LPreview : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LPreview()
        {
            _handle = NativeMethods.PreviewCreate();
        }

        ~LPreview()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The handle is destroyed at most once, whether release comes from Dispose or from the
        /// finalizer.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.PreviewDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void PreviewEnable(IntPtr parentWindowHandle, bool audio, bool video)
        {
            // Both flags are sent as 1 or 0, and parentWindowHandle is passed through untouched.
            NativeMethods.PreviewEnable(_handle, parentWindowHandle, audio ? 1 : 0, video ? 1 : 0);
        }

        public void PreviewObject(ILObject source)
        {
            // A null source throws NullReferenceException before the native call.
            NativeMethods.PreviewObject(_handle, source.Handle);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.PreviewSetProps(_handle, key, value);
        }

        public void SetStatus(string status)
        {
            NativeMethods.PreviewSetStatus(_handle, status);
        }

        public void SetName(string name)
        {
            NativeMethods.PreviewSetName(_handle, name);
        }

        public void Clear()
        {
            NativeMethods.PreviewClear(_handle);
        }

        public void SetAudio(bool enable)
        {
            NativeMethods.PreviewSetAudio(_handle, enable ? 1 : 0);
        }

        public void Mute(bool isMute)
        {
            NativeMethods.PreviewMute(_handle, isMute ? 1 : 0);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
