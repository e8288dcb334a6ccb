/*
 * Wraps a native replay object behind an opaque handle. The constructor creates it, and every
 * other method forwards that handle and its arguments to a matching NativeMethods call. Dispose or
 * the finalizer destroys it. Calls that report success turn the native integer result into a bool,
 * with nonzero meaning true.
 */
using System;

namespace PelreNex.SDK
{
	public class LReplay : ILObject, IDisposable
	{
		/// <summary>
		/// Pointer to the native object. Zero means it is already destroyed, and Dispose checks
		/// this so the native destroy call runs at most once.
		/// </summary>
		private IntPtr _handle;

		public LReplay()
		{
			_handle = NativeMethods.ReplayCreate();
		}

		~LReplay()
		{
			// The finalizer passes false, but Dispose(bool) releases the handle the same way
			// either way, because the class holds no managed resources to skip.
			Dispose(false);
		}

		public void Dispose()
		{
			Dispose(true);
			// Once the handle is released explicitly, the finalizer has nothing left to do, so it
			// is suppressed.
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
			if (_handle != IntPtr.Zero)
			{
				NativeMethods.ReplayDestroy(_handle);
				// Resetting to zero makes a repeated Dispose call, or a later finalizer run, a
				// no-op.
				_handle = IntPtr.Zero;
			}
		}

		// File management
		public void SetRecordPath(string directory, string prefix = "replay")
		{
			NativeMethods.ReplaySetRecordPath(_handle, directory, prefix);
		}

		public void SetExportPath(string directory, string prefix = "export")
		{
			NativeMethods.ReplaySetExportPath(_handle, directory, prefix);
		}

		// Recording control
		public bool StartRecording()
		{
			return NativeMethods.ReplayStartRecording(_handle) != 0;
		}

		public void StopRecording()
		{
			NativeMethods.ReplayStopRecording(_handle);
		}

		public void ClearRecording()
		{
			NativeMethods.ReplayClearRecording(_handle);
		}

		// Playback control
		public void Play()
		{
			NativeMethods.ReplayPlay(_handle);
		}

		public void Pause()
		{
			NativeMethods.ReplayPause(_handle);
		}

		public void SetModeLive()
		{
			NativeMethods.ReplaySetModeLive(_handle);
		}

		public void SetModeTrim()
		{
			NativeMethods.ReplaySetModeTrim(_handle);
		}

		public void SetSpeed(double speed)
		{
			NativeMethods.ReplaySetSpeed(_handle, speed);
		}

		// Position management (frame-based)
		public void PosSet(int frameIndex)
		{
			NativeMethods.ReplayPosSet(_handle, frameIndex);
		}

		public void PosSetMs(double ms)
		{
			NativeMethods.ReplayPosSetMs(_handle, ms);
		}

		public void PosSetTC(string tc)
		{
			NativeMethods.ReplayPosSetTc(_handle, tc);
		}

		// Navigation
		public void StepForward(int frames = 1)
		{
			NativeMethods.ReplayStepForward(_handle, frames);
		}

		public void StepBackward(int frames = 1)
		{
			NativeMethods.ReplayStepBackward(_handle, frames);
		}

		// Getters
		public int GetTotalFrames()
		{
			return NativeMethods.ReplayTotalFramesGet(_handle);
		}

		public double GetDurationMs()
		{
			return NativeMethods.ReplayDurationGet(_handle);
		}

		public int GetCurrentFrame()
		{
			return NativeMethods.ReplayCurrentFrameGet(_handle);
		}

		public double GetPosMs()
		{
			return NativeMethods.ReplayPosMsGet(_handle);
		}

		public string GetPosTC()
		{
			// The buffer capacity is passed to the native call as the size limit for the timecode
			// text it writes.
			System.Text.StringBuilder sb = new System.Text.StringBuilder(64);
			NativeMethods.ReplayTimecodeGet(_handle, sb, sb.Capacity);
			return sb.ToString();
		}

		// Export operations
		public bool ExportRange(int inFrame, int outFrame, string outFilePath = "")
		{
			// Nonzero from the native export means success.
			return NativeMethods.ReplayExportRange(_handle, inFrame, outFrame, outFilePath) != 0;
		}

		public bool ExportRangeMs(double inMs, double outMs, string outFilePath = "")
		{
			return NativeMethods.ReplayExportRangeMs(_handle, inMs, outMs, outFilePath) != 0;
		}

		/// <summary>
		/// Satisfies ILObject so other SDK code can reach the raw native pointer.
		/// </summary>
		public IntPtr Handle { get { return _handle; } }
	}
}
