/*
 * Wraps a native animation object behind a handle that the constructor creates and that Dispose or
 * the finalizer destroys once. Each public method forwards that handle and a layer id to the
 * matching native call, so one instance drives several layers told apart by the id. Because it
 * implements ILObject, the instance can be passed to any method that takes a source handle, such
 * as a mixer layer.
 */
using System;

namespace PelreNex.SDK
{
    public class LAnimation : ILObject, IDisposable
    {
        /// <summary>
        /// Native handle. It is reset to IntPtr.Zero after release, so a later Dispose or the
        /// finalizer skips the destroy call.
        /// </summary>
        private IntPtr _handle;

        public LAnimation()
        {
            _handle = NativeMethods.AnimationCreate();
        }

        ~LAnimation()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The disposing flag is not read, so the finalizer and Dispose release the handle in the
        /// same way. The zero check makes a second call skip the destroy.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.AnimationDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public bool LoadTemplate(int layerId, string jsonPath)
        {
            // Any non-zero native result counts as success.
            return NativeMethods.AnimationLoadTemplate(_handle, layerId, jsonPath) != 0;
        }

        public void Update(int layerId, string key, string value)
        {
            NativeMethods.AnimationUpdate(_handle, layerId, key, value);
        }

        public void UpdateImage(int layerId, string assetId, string imagePath)
        {
            NativeMethods.AnimationUpdateImage(_handle, layerId, assetId, imagePath);
        }

        public void UpdateColor(int layerId, string layerName, string hexColor1, string hexColor2 = "", string propertyName = "Color")
        {
            // When the last two arguments are omitted, an empty string and "Color" are forwarded
            // exactly as given.
            NativeMethods.AnimationUpdateColor(_handle, layerId, layerName, hexColor1, hexColor2, propertyName);
        }

        public void AddMarker(int layerId, string name, int frame)
        {
            NativeMethods.AnimationAddMarker(_handle, layerId, name, frame);
        }

        public void Play(int layerId)
        {
            NativeMethods.AnimationPlay(_handle, layerId);
        }

        public void Stop(int layerId)
        {
            NativeMethods.AnimationStop(_handle, layerId);
        }

        public void Close(int layerId)
        {
            NativeMethods.AnimationClose(_handle, layerId);
        }

        public IntPtr Handle
        {
            get { return _handle; }
        }
    }
}
