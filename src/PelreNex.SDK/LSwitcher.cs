/*
 * Wraps a native switcher that holds a preview source and a program source, given as ILObject
 * handles. Cut, Fade and Wipe trigger transitions, with Fade and Wipe taking an integer duration
 * and Wipe also taking a type number. SetCg attaches an overlay source, and SetProps passes
 * key/value settings. The switcher is itself an ILObject, so its handle can be passed on as a
 * source.
 */
using System;

namespace PelreNex.SDK
{
    public class LSwitcher : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LSwitcher()
        {
            _handle = NativeMethods.SwitcherCreate();
        }

        ~LSwitcher()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Clearing the handle after destroy keeps Dispose and the finalizer from releasing it
        /// twice.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.SwitcherDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void SetPreview(ILObject source)
        {
            // Only source.Handle is forwarded; a null source throws NullReferenceException before
            // the native call.
            NativeMethods.SwitcherSetPreview(_handle, source.Handle);
        }

        public void SetProgram(ILObject source)
        {
            NativeMethods.SwitcherSetProgram(_handle, source.Handle);
        }

        public void Cut()
        {
            NativeMethods.SwitcherCut(_handle);
        }

        public void Fade(int durationMs)
        {
            NativeMethods.SwitcherFade(_handle, durationMs);
        }

        public void Wipe(int durationMs, int wipeType)
        {
            NativeMethods.SwitcherWipe(_handle, durationMs, wipeType);
        }

        public void SetCg(ILObject cgSource)
        {
            NativeMethods.SwitcherSetCg(_handle, cgSource.Handle);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.SwitcherSetProps(_handle, key, value);
        }

        public IntPtr Handle => _handle;
    }
}
