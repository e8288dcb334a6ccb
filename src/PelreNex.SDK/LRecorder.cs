/*
 * Wraps a native recorder behind a handle. A caller sets a source handle and a file name, then
 * configures it through format structs, key/value props and a custom parameter string before
 * Start. It can be paused and stopped later. GetStats gathers size, written duration, dropped and
 * buffered frame counts, and a timecode from one native call into a Stats value. Because it
 * implements ILObject, its handle can also be passed as a source elsewhere.
 */
using System;

namespace PelreNex.SDK
{
    public class LRecorder : ILObject, IDisposable
    {
        private IntPtr _handle;

        /// <summary>
        /// A snapshot filled by GetStats. As a struct, it is passed by ref so that the caller's own
        /// copy is written.
        /// </summary>
        public struct Stats
        {
            public long fileSizeBytes;
            public double durationWrittenMs;
            public int droppedFrames;
            public int bufferedFrames;
            public string timecode;
        }

        public LRecorder()
        {
            _handle = NativeMethods.RecorderCreate();
        }

        ~LRecorder()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The zero check and reset keep the native destroy from running twice across Dispose and
        /// the finalizer.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.RecorderDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        /// <summary>
        /// Only source.Handle is passed; a null source throws NullReferenceException before the
        /// native call.
        /// </summary>
        public void SetSource(ILObject source)
        {
            NativeMethods.RecorderSetSource(_handle, source.Handle);
        }

        public void FileNameSet(string filePath)
        {
            NativeMethods.RecorderFileNameSet(_handle, filePath);
        }

        public void Start()
        {
            NativeMethods.RecorderStart(_handle);
        }

        public void Stop()
        {
            NativeMethods.RecorderStop(_handle);
        }

        public void StatusGet(ref int status)
        {
            NativeMethods.RecorderStatusGet(_handle, ref status);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.RecorderSetProps(_handle, key, value);
        }

        public void SetVideoFormat(VideoFormatProps props)
        {
            NativeMethods.RecorderSetVideoFormat(_handle, props);
        }

        public void SetAudioFormat(AudioFormatProps props)
        {
            NativeMethods.RecorderSetAudioFormat(_handle, props);
        }

        public void CustomSet(string params_str)
        {
            NativeMethods.RecorderCustomSet(_handle, params_str);
        }

        public void Pause(bool pause)
        {
            // Sends 1 for true and 0 for false.
            NativeMethods.RecorderPause(_handle, pause ? 1 : 0);
        }

        public void GetStats(ref Stats stats)
        {
            // The locals start at zero and are copied into stats only after the native call
            // returns. Any value the native call leaves unwritten therefore reaches the caller as
            // zero.
            long size = 0;
            double duration = 0;
            int dropped = 0;
            int buffered = 0;
            // The timecode buffer holds 64 characters, and that capacity is passed as its size.
            var tmBuffer = new System.Text.StringBuilder(64);
            
            NativeMethods.RecorderGetStats(_handle, ref size, ref duration, ref dropped, ref buffered, tmBuffer, tmBuffer.Capacity);
            
            stats.fileSizeBytes = size;
            stats.durationWrittenMs = duration;
            stats.droppedFrames = dropped;
            stats.bufferedFrames = buffered;
            stats.timecode = tmBuffer.ToString();
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
