/*
 * Wraps a native media reader that inspects a file. Open returns true for any non-zero native
 * result, after which the getters report duration, frame rate, frame size, file length, codecs,
 * container, bitrates and channel count. Unlike the other wrappers, it does not implement
 * ILObject, so it cannot be handed to the mixer, output or other methods that take a source. Close
 * and Dispose are separate: Close calls the native close, while Dispose destroys the handle.
 */
using System;

namespace PelreNex.SDK
{
    public class LReader : IDisposable
    {
        private IntPtr _handle;

        public LReader()
        {
            _handle = NativeMethods.ReaderCreate();
        }

        ~LReader()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Resetting to zero after destroy means a second Dispose or the finalizer skips the native
        /// destroy.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.ReaderDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public bool Open(string filePath)
        {
            return NativeMethods.ReaderOpen(_handle, filePath) != 0;
        }

        public void Close()
        {
            NativeMethods.ReaderClose(_handle);
        }

        public double GetDurationMs()
        {
            return NativeMethods.ReaderDurationGet(_handle);
        }

        public double GetFps()
        {
            return NativeMethods.ReaderFpsGet(_handle);
        }

        public int GetWidth()
        {
            return NativeMethods.ReaderWidthGet(_handle);
        }

        public int GetHeight()
        {
            return NativeMethods.ReaderHeightGet(_handle);
        }

        /// <summary>
        /// File length and both bitrates come back as long, so values beyond the int range fit.
        /// </summary>
        public long GetFileLen()
        {
            return NativeMethods.ReaderFileLenGet(_handle);
        }

        public string GetVideoCodec()
        {
            // Codec and container names are read into 64-character buffers whose capacity is
            // passed as the size. The returned string is whatever the native call wrote.
            var sb = new System.Text.StringBuilder(64);
            NativeMethods.ReaderVideoCodecGet(_handle, sb, sb.Capacity);
            return sb.ToString();
        }

        public string GetAudioCodec()
        {
            var sb = new System.Text.StringBuilder(64);
            NativeMethods.ReaderAudioCodecGet(_handle, sb, sb.Capacity);
            return sb.ToString();
        }

        public string GetContainer()
        {
            var sb = new System.Text.StringBuilder(64);
            NativeMethods.ReaderContainerGet(_handle, sb, sb.Capacity);
            return sb.ToString();
        }

        public long GetBitrate()
        {
            return NativeMethods.ReaderBitrateGet(_handle);
        }

        public long GetAudioBitrate()
        {
            return NativeMethods.ReaderAudioBitrateGet(_handle);
        }

        public int GetAudioChannels()
        {
            return NativeMethods.ReaderAudioChannelsGet(_handle);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
