/*
 * Wraps a native live capture source behind a handle. Enumeration runs in levels: first count
 * devices and read each name and description, then count and name a device's channels, then count
 * and name the video formats of a device and channel. The Set calls pick a device, a channel and a
 * format by index, ready for Start. Text results come back through StringBuilder buffers whose
 * capacity is passed as their size. The handle is created in the constructor and destroyed once by
 * Dispose or the finalizer.
 */
using System;
using System.Text;

namespace PelreNex.SDK
{
    public class LLive : ILObject, IDisposable
    {
        /// <summary>
        /// Native handle. It is cleared to zero after destruction so that the destroy runs only
        /// once.
        /// </summary>
        private IntPtr _handle;

        public LLive()
        {
            _handle = NativeMethods.LiveCreate();
        }

        ~LLive()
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
                NativeMethods.LiveDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void DeviceGetCount(ref int count)
        {
            NativeMethods.LiveDeviceGetCount(_handle, ref count);
        }

        /// <summary>
        /// The name and the description get separate buffers of 256 and 512 characters. Both out
        /// strings are assigned only after the native call returns.
        /// </summary>
        public void DeviceGetByIndex(int index, out string name, out string desc)
        {
            var sbName = new StringBuilder(256);
            var sbDesc = new StringBuilder(512);
            NativeMethods.LiveDeviceGetByIndex(_handle, index, sbName, sbName.Capacity, sbDesc, sbDesc.Capacity);
            name = sbName.ToString();
            desc = sbDesc.ToString();
        }

        public void DeviceSet(int deviceIndex)
        {
            NativeMethods.LiveDeviceSet(_handle, deviceIndex);
        }

        /// <summary>
        /// Here the device is named by index instead of being taken from DeviceSet, so any device's
        /// channels can be listed.
        /// </summary>
        public void DeviceChannelGetCount(int deviceIndex, ref int count)
        {
            NativeMethods.LiveDeviceChannelGetCount(_handle, deviceIndex, ref count);
        }

        public void DeviceChannelGetByIndex(int deviceIndex, int channelIndex, out string name)
        {
            var sb = new StringBuilder(256);
            NativeMethods.LiveDeviceChannelGetByIndex(_handle, deviceIndex, channelIndex, sb, sb.Capacity);
            name = sb.ToString();
        }

        /// <summary>
        /// Only a channel index is passed, with no device index beside it. DeviceFormatVideoSet
        /// below likewise passes only a format index.
        /// </summary>
        public void DeviceChannelSet(int channelIndex)
        {
            NativeMethods.LiveDeviceChannelSet(_handle, channelIndex);
        }

        public void DeviceFormatVideoGetCount(int deviceIndex, int channelIndex, ref int count)
        {
            NativeMethods.LiveFormatGetCount(_handle, deviceIndex, channelIndex, ref count);
        }

        public void DeviceFormatVideoGetByIndex(int deviceIndex, int channelIndex, int formatIndex, out string name)
        {
            var sb = new StringBuilder(256);
            NativeMethods.LiveFormatGetByIndex(_handle, deviceIndex, channelIndex, formatIndex, sb, sb.Capacity);
            name = sb.ToString();
        }

        public void DeviceFormatVideoSet(int formatIndex)
        {
            NativeMethods.LiveFormatSet(_handle, formatIndex);
        }

        /// <summary>
        /// Start and Stop return nothing, so this wrapper does not report whether the native start
        /// succeeded.
        /// </summary>
        public void Start()
        {
            NativeMethods.LiveStart(_handle);
        }

        public void Stop()
        {
            NativeMethods.LiveStop(_handle);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.LiveSetProps(_handle, key, value);
        }

        public void SetVideoFormat(VideoFormatProps props)
        {
            NativeMethods.LiveSetVideoFormat(_handle, props);
        }

        public void SetAudioFormat(AudioFormatProps props)
        {
            NativeMethods.LiveSetAudioFormat(_handle, props);
        }

        public IntPtr Handle => _handle;
    }
}
