/*
 * Wraps a native conversion job behind a handle. A caller sets an output path and queues input
 * files, then starts the job and polls status and progress. SetProps passes free-form key/value
 * settings through unchanged. The handle is created in the constructor and released once by
 * Dispose or the finalizer.
 */
using System;

namespace PelreNex.SDK
{
    public class LConvert : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LConvert()
        {
            _handle = NativeMethods.ConvertCreate();
        }

        ~LConvert()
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
            // Resetting to zero after the destroy call keeps a second Dispose or the finalizer
            // from releasing the handle again.
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.ConvertDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void SetFilePath(string filePath)
        {
            NativeMethods.ConvertSetFilePath(_handle, filePath);
        }

        public void AddInputFile(string filePath)
        {
            NativeMethods.ConvertAddInputFile(_handle, filePath);
        }

        public void ClearInputFiles()
        {
            NativeMethods.ConvertClearInputFiles(_handle);
        }

        public bool Start()
        {
            // A non-zero result from the native start call maps to true.
            return NativeMethods.ConvertStart(_handle) != 0;
        }

        public void Stop()
        {
            NativeMethods.ConvertStop(_handle);
        }

        /// <summary>
        /// The native call receives the caller's variable by reference and reports the status
        /// there.
        /// </summary>
        public void StatusGet(ref int status)
        {
            NativeMethods.ConvertStatusGet(_handle, ref status);
        }

        public double GetProgress()
        {
            return NativeMethods.ConvertProgressGet(_handle);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.ConvertSetProps(_handle, key, value);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
