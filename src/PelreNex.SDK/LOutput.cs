/*
 * Wraps a native output device behind a handle. Enumeration runs in levels: first count devices
 * and read each name and description, then count and name a device's channels, then count and name
 * the video formats of a device and channel. The Set calls choose a device, a channel and a format
 * by index. SetSource picks which ILObject's handle feeds the output, and Start and Stop control
 * it. The handle is created in the constructor and destroyed once by Dispose or the finalizer.
 */
using System;

namespace PelreNex.SDK
{
    public class LOutput : ILObject, IDisposable
    {
        private IntPtr _handle;

        public LOutput()
        {
            _handle = NativeMethods.OutputCreate();
        }

        ~LOutput()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Clearing the handle after destroy means repeated disposal reaches the native destroy
        /// only once.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_handle != IntPtr.Zero)
            {
                NativeMethods.OutputDestroy(_handle);
                _handle = IntPtr.Zero;
            }
        }

        public void DeviceGetCount(ref int count)
        {
            NativeMethods.OutputDeviceGetCount(_handle, ref count);
        }

        /// <summary>
        /// The name and the description use buffers of 256 and 512 characters, whose capacities are
        /// passed as their sizes. Both out values are set after the call.
        /// </summary>
        public void DeviceGetByIndex(int index, out string name, out string desc)
        {
            var sbName = new System.Text.StringBuilder(256);
            var sbDesc = new System.Text.StringBuilder(512);
            NativeMethods.OutputDeviceGetByIndex(_handle, index, sbName, sbName.Capacity, sbDesc, sbDesc.Capacity);
            name = sbName.ToString();
            desc = sbDesc.ToString();
        }

        public void DeviceSet(int deviceIndex)
        {
            NativeMethods.OutputDeviceSet(_handle, deviceIndex);
        }

        /// <summary>
        /// The device is given by index here, separate from any device chosen through DeviceSet.
        /// </summary>
        public void DeviceChannelGetCount(int deviceIndex, ref int count)
        {
            NativeMethods.OutputDeviceChannelGetCount(_handle, deviceIndex, ref count);
        }

        public void DeviceChannelGetByIndex(int deviceIndex, int channelIndex, out string name)
        {
            var sb = new System.Text.StringBuilder(256);
            NativeMethods.OutputDeviceChannelGetByIndex(_handle, deviceIndex, channelIndex, sb, sb.Capacity);
            name = sb.ToString();
        }

        /// <summary>
        /// Only the channel index is passed, with no device index alongside it.
        /// </summary>
        public void DeviceChannelSet(int channelIndex)
        {
            NativeMethods.OutputDeviceChannelSet(_handle, channelIndex);
        }

        public void DeviceFormatVideoGetCount(int deviceIndex, int channelIndex, ref int count)
        {
            NativeMethods.OutputFormatGetCount(_handle, deviceIndex, channelIndex, ref count);
        }

        public void DeviceFormatVideoGetByIndex(int deviceIndex, int channelIndex, int formatIndex, out string name)
        {
            var sb = new System.Text.StringBuilder(256);
            NativeMethods.OutputFormatGetByIndex(_handle, deviceIndex, channelIndex, formatIndex, sb, sb.Capacity);
            name = sb.ToString();
        }

        public void DeviceFormatVideoSet(int formatIndex)
        {
            NativeMethods.OutputFormatSet(_handle, formatIndex);
        }

        public void Start()
        {
            NativeMethods.OutputStart(_handle);
        }

        public void Stop()
        {
            NativeMethods.OutputStop(_handle);
        }

        /// <summary>
        /// Only the source's handle is forwarded. Disposing the source afterwards destroys that
        /// handle whatever the output is doing, and a null source throws NullReferenceException.
        /// </summary>
        public void SetSource(ILObject source)
        {
            NativeMethods.OutputSetSource(_handle, source.Handle);
        }

        public void SetProps(string key, string value)
        {
            NativeMethods.OutputSetProps(_handle, key, value);
        }

        public IntPtr Handle => _handle;
    }
}
