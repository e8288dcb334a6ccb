/*
 * Declares sequential-layout video and audio format structs whose field order matches a native
 * layout, plus ILObject, which exposes an object's native handle.
 */
using System;
using System.Runtime.InteropServices;

namespace PelreNex.SDK
{
	[StructLayout(LayoutKind.Sequential)]
	public struct VideoFormatProps
	{
		public vF_Type setVideoFormat;
		public int width;
		public int height;
		public double fps;
		public cS_Type colorSpace;
	};

	[StructLayout(LayoutKind.Sequential)]
	public struct AudioFormatProps
	{
		public aF_Type setAudioFormat;
		public int bitsPerSample;
		public int sampleRate;
		public int channels;
	};

	public interface ILObject
	{
		IntPtr Handle { get; }
	}
}
