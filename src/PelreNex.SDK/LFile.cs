/*
 * Wraps a native file player behind a handle. A caller sets a file name, then controls playback
 * with play, pause, resume, stop and seek. It can query position, duration, frame rate, playback
 * rate, in/out points, timecode and frame size. Format structs and key/value props go to the
 * native side unchanged. Because it implements ILObject, its handle can be given to any method in
 * this SDK that takes a source, such as a mixer layer, an output or a recorder.
 */
using System;

namespace PelreNex.SDK
{
    public class LFile : ILObject, IDisposable
    {
        /// <summary>
        /// Native handle owned by this instance. It is zero once disposed, and after that the
        /// methods still pass zero to the native calls.
        /// </summary>
        private IntPtr _handle;

        public LFile()
        {
            _handle = NativeMethods.FileCreate();
        }

        ~LFile()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // The handle is destroyed at most once, because it is cleared right after the native
            // destroy.
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.FileDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void FileNameSet(string filePath)
        {
            NativeMethods.FileNameSet(_handle, filePath);
        }

        public void Play()
        {
            NativeMethods.FilePlay(_handle);
        }

        public void Pause()
        {
            NativeMethods.FilePause(_handle);
        }

        public void Resume()
        {
            NativeMethods.FileResume(_handle);
        }

        public void Stop()
        {
            NativeMethods.FileStop(_handle);
        }

        public void StatusGet(ref int status)
        {
            NativeMethods.FileStatusGet(_handle, ref status);
        }

        public void PosSet(double ms)
        {
            NativeMethods.FilePosSet(_handle, ms);
        }

        public double PosGet()
        {
            return NativeMethods.FilePosGet(_handle);
        }

        public double DurationGet()
        {
            return NativeMethods.FileDurationGet(_handle);
        }

        public double FpsGet()
        {
            return NativeMethods.FileFpsGet(_handle);
        }

        public void RateSet(double rate)
        {
            NativeMethods.FileRateSet(_handle, rate);
        }

        public double RateGet()
        {
            return NativeMethods.FileRateGet(_handle);
        }

        public void InOutSet(double inMs, double outMs)
        {
            NativeMethods.FileInOutSet(_handle, inMs, outMs);
        }

        /// <summary>
        /// The in point, out point and duration all come back through ref arguments of a single
        /// native call, so they are read together.
        /// </summary>
        public void InOutGet(ref double inMs, ref double outMs, ref double durationMs)
        {
            NativeMethods.FileInOutGet(_handle, ref inMs, ref outMs, ref durationMs);
        }

        public string TimecodeGet()
        {
            // The native call gets the builder and its capacity of 64 as the buffer size, and the
            // method returns whatever text the call wrote there.
            var sb = new System.Text.StringBuilder(64);
            NativeMethods.FileTimecodeGet(_handle, sb, sb.Capacity);
            return sb.ToString();
        }

        public int GetWidth()
        {
            return NativeMethods.FileGetWidth(_handle);
        }

        public int GetHeight()
        {
            return NativeMethods.FileGetHeight(_handle);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.FileSetProps(_handle, key, value);
        }

        public void SetVideoFormat(VideoFormatProps props)
        {
            // The props value is handed to the native call as is. The audio setter below works the
            // same way.
            NativeMethods.FileSetVideoFormat(_handle, props);
        }

        public void SetAudioFormat(AudioFormatProps props)
        {
            NativeMethods.FileSetAudioFormat(_handle, props);
        }

        public IntPtr Handle => _handle;
    }
}
