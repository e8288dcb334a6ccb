/*
 * Wraps a native mixer that composes layers keyed by string ids. Sources are attached through
 * another wrapper's ILObject handle, or as an image by file path. Each layer is then placed,
 * sized, faded, shown or hidden, ordered by z-index, rounded and given audio settings through the
 * same id. AddDSK takes two sources, one for fill and one for key. The mixer is itself an
 * ILObject, so its handle can be given to any method that takes a source.
 */
using System;

namespace PelreNex.SDK
{
    public class LMixer : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LMixer()
        {
            _handle = NativeMethods.MixerCreate();
        }

        ~LMixer()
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
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.MixerDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        /// <summary>
        /// Only source.Handle is passed, and the mixer keeps no reference to the source object. If
        /// that source is disposed later, its native handle is destroyed even though the mixer was
        /// given it. A null source throws NullReferenceException before the native call.
        /// </summary>
        public void AddLayer(string layerId, ILObject source)
        {
            NativeMethods.MixerAddLayer(_handle, layerId, source.Handle);
        }

        public void RemoveLayer(string layerId)
        {
            NativeMethods.MixerRemoveLayer(_handle, layerId);
        }

        public void SetLayerPos(string layerId, float x, float y)
        {
            NativeMethods.MixerSetLayerPos(_handle, layerId, x, y);
        }

        public void SetLayerSize(string layerId, float w, float h)
        {
            NativeMethods.MixerSetLayerSize(_handle, layerId, w, h);
        }

        public void SetLayerAlpha(string layerId, int alpha)
        {
            NativeMethods.MixerSetLayerAlpha(_handle, layerId, alpha);
        }

        /// <summary>
        /// The visibility and audio flags are sent as 1 or 0, while alpha, gain and z-index pass
        /// through unchanged.
        /// </summary>
        public void SetLayerVisible(string layerId, bool visible)
        {
            NativeMethods.MixerSetLayerVisible(_handle, layerId, visible ? 1 : 0);
        }

        public void SetLayerZIndex(string layerId, int zIndex)
        {
            NativeMethods.MixerSetLayerZIndex(_handle, layerId, zIndex);
        }

        public void SetLayerAudio(string layerId, bool audioEnabled, int gain)
        {
            NativeMethods.MixerSetLayerAudio(_handle, layerId, audioEnabled ? 1 : 0, gain);
        }

        public void AddDSK(string layerId, ILObject fillSource, ILObject keySource)
        {
            // Both handles are read before the call, so a null fill or key source throws before
            // anything reaches the native side.
            NativeMethods.MixerAddDSK(_handle, layerId, fillSource.Handle, keySource.Handle);
        }

        public void AddImage(string layerId, string filePath)
        {
            NativeMethods.MixerAddImage(_handle, layerId, filePath);
        }

        public void SetLayerBorderRadius(string layerId, int radiusPercent)
        {
            NativeMethods.MixerSetLayerBorderRadius(_handle, layerId, radiusPercent);
        }

        public void SetVideoFormat(VideoFormatProps props)
        {
            NativeMethods.MixerSetVideoFormat(_handle, props);
        }

        public IntPtr Handle => _handle;
    }
}
