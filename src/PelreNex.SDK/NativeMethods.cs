/*
 * Declares the platform-invoke entry points through which managed code drives a native media
 * library. The library's features are grouped as licensing, file playback, live capture, mixing,
 * switching, output, recording, preview, stream playback, animation, character graphics,
 * conversion, multiview, signal generation, stingers, streaming, media reading and replay. Each
 * group follows one pattern: a Create call returns an opaque IntPtr handle, every setter, command
 * and getter of that group takes the handle first, and a Destroy call releases it. Several groups
 * take another object's handle as a source argument, so objects are combined by passing handles to
 * one another. The static constructor runs before the first call into the class, so it can extend
 * the Windows DLL search path before the library is first loaded.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace PelreNex.SDK
{
    /// <summary>
    /// Internal, so only code in this assembly can call these entry points directly. The class
    /// holds no managed state of its own; the only state it touches is the process-wide DLL search
    /// path that the static constructor may change.
    /// </summary>
    internal static class NativeMethods
    {
        /// <summary>
        /// Single library name used by every DllImport below and also the file the static
        /// constructor probes for on disk. No directory is given, so the loader's search order
        /// decides which copy is loaded, and renaming the library means changing only this
        /// constant.
        /// </summary>
        private const string DllName = "now2sdk.dll";

        /// <summary>
        /// Binds the Windows kernel32 function that sets one extra directory in the process DLL
        /// search path. SetLastError lets Marshal.GetLastWin32Error report the failure code, and
        /// CharSet.Auto lets the marshaller pick the wide or ANSI form of the function. The bool
        /// result is ignored by the only caller here.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        private static extern bool SetDllDirectory(string lpPathName);

        /// <summary>
        /// C# runs a static constructor before any static member is used, and these extern methods
        /// are static members, while the native library is only loaded on the first such call. So
        /// the search-path change made here always happens before the loader first looks for
        /// DllName.
        /// </summary>
        static NativeMethods()
        {
            // Any exception from the probing below is discarded. An exception escaping a static
            // constructor would turn every later call into this class into a
            // TypeInitializationException; swallowing it instead leaves the default DLL search
            // order in place and lets the load attempt proceed normally.
            try
            {
                // Try to setup DLL loader paths for standalone .exe test runs
                if (Path.DirectorySeparatorChar == '\\') // IsWindows heuristic
                {
                    // The application domain's base directory is used rather than the current
                    // working directory, so the probe gives the same result no matter where the
                    // process was started from.
                    string baseDir = AppDomain.CurrentDomain.BaseDirectory;
                    // First candidate: the library sitting directly next to the application, for
                    // example <base>\ followed by DllName.
                    string dllPath = Path.Combine(baseDir, DllName);
                    // When the library is already beside the application, the loader finds it
                    // there by default, so the search path is left untouched and nothing else is
                    // checked.
                    if (!File.Exists(dllPath))
                    {
                        // Fallback candidate: a subfolder named SDK under the same base directory,
                        // so a base of <base>\ is probed as <base>\SDK\ followed by DllName.
                        string sdkDir = Path.Combine(baseDir, "SDK");
                        // The directory is only added when the library file is actually present
                        // inside it, so an empty or absent SDK folder never changes the search
                        // path.
                        if (File.Exists(Path.Combine(sdkDir, DllName)))
                        {
                            // SetDllDirectory replaces any directory set by an earlier call in the
                            // same process rather than adding to a list, so a later call elsewhere
                            // with another folder would undo this one.
                            SetDllDirectory(sdkDir);
                        }
                    }
                }
            }
            catch {}
        }

        // --- License ---
        [DllImport(DllName, EntryPoint = "now2sdk_license_initialize", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void LicenseInitialize([MarshalAs(UnmanagedType.LPStr)] string licenseData);
        /// <summary>
        /// The module name goes in as a null-terminated ANSI string and the native int comes back
        /// unchanged; this declaration does no conversion to bool. Characters outside the active
        /// ANSI code page are not preserved by LPStr marshalling.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_license_is_licensed", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int LicenseIsLicensed([MarshalAs(UnmanagedType.LPStr)] string moduleName);
        /// <summary>
        /// Output-string contract used throughout this file: the caller allocates a StringBuilder
        /// whose capacity is at least bufLen and passes that same number, the native side writes a
        /// null-terminated ANSI string, and the marshaller copies it back. For example, new
        /// StringBuilder(256) with bufLen 256 leaves room for 255 characters plus the terminator.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_license_get_update_expiration_date", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void LicenseGetUpdateExpirationDate([MarshalAs(UnmanagedType.LPStr)] string moduleName, StringBuilder buf, int bufLen);
        /// <summary>
        /// Same buffer contract as the expiration-date getter, with the module name passed in the
        /// same way as to LicenseIsLicensed.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_license_get_issued_to", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void LicenseGetIssuedTo([MarshalAs(UnmanagedType.LPStr)] string moduleName, StringBuilder buf, int bufLen);

        // --- File ---
        [DllImport(DllName, EntryPoint = "now2sdk_file_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr FileCreate();
        /// <summary>
        /// Releases a handle obtained from FileCreate. Nothing in this class records which handles
        /// are still live, so keeping a handle from being used after this call, or from being
        /// destroyed twice, is left entirely to the caller.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileDestroy(IntPtr file);

        /// <summary>
        /// The filename is marshalled as ANSI, so a path containing characters outside the active
        /// code page reaches the native side altered.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_name_set", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void FileNameSet(IntPtr file, [MarshalAs(UnmanagedType.LPStr)] string filename);

        /// <summary>
        /// The props argument is marshalled according to the managed declaration of
        /// VideoFormatProps, so that declaration has to match the native layout field by field; the
        /// same type is shared with the Live, Mixer and Recorder setters, so a layout change
        /// affects all of them.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_set_video_format", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileSetVideoFormat(IntPtr file, VideoFormatProps props);

        /// <summary>
        /// Same contract as the video setter, using AudioFormatProps, which the Live and Recorder
        /// groups share as well.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_set_audio_format", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileSetAudioFormat(IntPtr file, AudioFormatProps props);

        /// <summary>
        /// Transport commands take only the handle and return nothing, so whether they took effect
        /// can only be learned afterwards through FileStatusGet.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_play", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FilePlay(IntPtr file);
        /// <summary>
        /// Pause and resume are separate entries here, unlike the recorder, which uses one entry
        /// with an int flag for both.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_pause", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FilePause(IntPtr file);
        [DllImport(DllName, EntryPoint = "now2sdk_file_resume", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileResume(IntPtr file);
        /// <summary>
        /// Stop has the same shape as the other transport commands: handle in, nothing out.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileStop(IntPtr file);

        /// <summary>
        /// Status comes back through a ref int: the caller's variable is passed by address and
        /// overwritten by the native side. The numeric codes are defined natively and are not
        /// interpreted in this class.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_status_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileStatusGet(IntPtr file, ref int status);

        /// <summary>
        /// The position is a plain double return with no separate error channel, so a failure can
        /// only show up in the value itself.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_pos_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double FilePosGet(IntPtr file);
        /// <summary>
        /// No range check happens here; a position before zero or beyond FileDurationGet is
        /// forwarded to the native side exactly as given.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_pos_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FilePosSet(IntPtr file, double pos);

        /// <summary>
        /// Duration and frame rate are plain double returns read straight from the native object,
        /// with no caching on the managed side.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_duration_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double FileDurationGet(IntPtr file);
        [DllImport(DllName, EntryPoint = "now2sdk_file_fps_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double FileFpsGet(IntPtr file);

        /// <summary>
        /// The rate is forwarded unchecked, so zero or negative values reach the native side as
        /// given.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_rate_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileRateSet(IntPtr file, double rate);
        /// <summary>
        /// Returns the rate currently held natively, which is not necessarily the last value passed
        /// to FileRateSet.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_rate_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double FileRateGet(IntPtr file);

        /// <summary>
        /// In and out points, named in milliseconds, are sent in one call, so the pair is always
        /// updated together rather than through two separate setters.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_in_out_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileInOutSet(IntPtr file, double inMs, double outMs);
        /// <summary>
        /// Three ref doubles let one call return the in point, out point and duration at once; all
        /// three caller variables are overwritten in place.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_in_out_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern void FileInOutGet(IntPtr file, ref double inMs, ref double outMs, ref double durationMs);

        /// <summary>
        /// Timecode text uses the same caller-sized StringBuilder contract as the licence getters.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_timecode_get", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void FileTimecodeGet(IntPtr file, StringBuilder buf, int bufLen);

        /// <summary>
        /// Width and height are separate int returns, so reading both takes two native calls.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_get_width", CallingConvention = CallingConvention.Cdecl)]
        public static extern int FileGetWidth(IntPtr file);
        [DllImport(DllName, EntryPoint = "now2sdk_file_get_height", CallingConvention = CallingConvention.Cdecl)]
        public static extern int FileGetHeight(IntPtr file);

        /// <summary>
        /// Generic key/value setter: both strings are marshalled as ANSI and their meaning is
        /// decided natively. The same key/value shape recurs for Live, Switcher, Output, Recorder,
        /// Preview, StreamPlay, Convert and Stream.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_file_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void FileSetProps(IntPtr file, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);

        // --- Live / Capture ---
        [DllImport(DllName, EntryPoint = "now2sdk_live_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr LiveCreate();
        /// <summary>
        /// Releases a handle from LiveCreate; as with every Destroy entry here, lifetime tracking
        /// is left to the caller.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveDestroy(IntPtr live);

        /// <summary>
        /// Device enumeration is index based: read the count into a ref int, then query each index
        /// from 0 to count minus 1. With a count of 3 the valid indexes are 0, 1 and 2.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_device_get_count", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveDeviceGetCount(IntPtr live, ref int count);
        /// <summary>
        /// Two output buffers, each with its own length, receive the device's name and description;
        /// both follow the caller-sized StringBuilder contract, and the two lengths need not be
        /// equal.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_device_get_by_index", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void LiveDeviceGetByIndex(IntPtr live, int index, StringBuilder name, int nameLen, StringBuilder desc, int descLen);
        /// <summary>
        /// Selects a device by the same index used during enumeration.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_device_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveDeviceSet(IntPtr live, int deviceIndex);

        /// <summary>
        /// Channel enumeration names the device explicitly, so channels can be listed for any
        /// device index, not only the one passed to LiveDeviceSet.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_device_channel_get_count", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveDeviceChannelGetCount(IntPtr live, int deviceIndex, ref int count);
        /// <summary>
        /// Fills one channel name for a given device and channel pair, using the caller-sized
        /// buffer contract.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_device_channel_get_by_index", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void LiveDeviceChannelGetByIndex(IntPtr live, int deviceIndex, int channelIndex, StringBuilder name, int nameLen);
        /// <summary>
        /// Unlike the channel queries above, this setter takes no device index, only the channel
        /// index.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_device_channel_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveDeviceChannelSet(IntPtr live, int channelIndex);

        /// <summary>
        /// Formats are counted per device and channel pair, so both indexes must come from the
        /// earlier device and channel enumerations.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_format_get_count", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveFormatGetCount(IntPtr live, int deviceIndex, int channelIndex, ref int count);
        /// <summary>
        /// Fills one format name; the three indexes together select which format is described.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_format_get_by_index", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void LiveFormatGetByIndex(IntPtr live, int deviceIndex, int channelIndex, int formatIndex, StringBuilder name, int nameLen);
        /// <summary>
        /// Takes only a format index, in the same way as the device and channel setters.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_format_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveFormatSet(IntPtr live, int formatIndex);

        /// <summary>
        /// Start and stop take only the handle and report nothing back.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_start", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveStart(IntPtr live);
        [DllImport(DllName, EntryPoint = "now2sdk_live_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveStop(IntPtr live);

        /// <summary>
        /// Key/value setter for live objects, with the same ANSI string contract as FileSetProps.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void LiveSetProps(IntPtr live, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);
        /// <summary>
        /// Live capture accepts the shared VideoFormatProps and AudioFormatProps types, with the
        /// same layout requirement as the file setters.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_live_set_video_format", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveSetVideoFormat(IntPtr live, VideoFormatProps props);
        [DllImport(DllName, EntryPoint = "now2sdk_live_set_audio_format", CallingConvention = CallingConvention.Cdecl)]
        public static extern void LiveSetAudioFormat(IntPtr live, AudioFormatProps props);

        // --- Mixer ---
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr MixerCreate();
        /// <summary>
        /// Releases a handle from MixerCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MixerDestroy(IntPtr mixer);

        /// <summary>
        /// Adds a layer keyed by a caller-chosen string id and fed by another object's handle.
        /// Because source is an untyped IntPtr, nothing here checks which kind of object it came
        /// from. Every other layer call below addresses the layer by this same string.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_add_layer", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerAddLayer(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, IntPtr source);
        /// <summary>
        /// Removes the layer with the given string id; the source handle that fed it is not
        /// destroyed by this declaration and stays owned by the caller.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_remove_layer", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerRemoveLayer(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId);

        /// <summary>
        /// Position is given as two floats, x and y, for the layer named by layerId.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_layer_pos", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerSetLayerPos(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, float x, float y);
        /// <summary>
        /// Size is given as two floats, w and h, in the same way as the position.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_layer_size", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerSetLayerSize(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, float w, float h);
        /// <summary>
        /// Alpha is an int; this declaration performs no clamping, so any value is forwarded.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_layer_alpha", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerSetLayerAlpha(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, int alpha);
        /// <summary>
        /// Visibility is passed as an int rather than a bool, so the caller converts a bool to an
        /// integer before calling.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_layer_visible", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerSetLayerVisible(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, int visible);
        /// <summary>
        /// Stacking order is an int per layer id; no uniqueness check is made here, so two layers
        /// may be given the same value.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_layer_z_index", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerSetLayerZIndex(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, int zIndex);
        /// <summary>
        /// One call sets both the audio-enabled int flag and the int gain for a layer.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_layer_audio", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerSetLayerAudio(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, int audioEnabled, int gain);

        /// <summary>
        /// The mixer takes only a video format; there is no audio format setter in this group.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_video_format", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MixerSetVideoFormat(IntPtr mixer, VideoFormatProps props);

        /// <summary>
        /// A DSK layer takes two handles, one for fill and one for key, both untyped IntPtr values
        /// under one layer id.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_add_dsk", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerAddDSK(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, IntPtr fillSource, IntPtr keySource);
        /// <summary>
        /// Adds a layer sourced from an image file path rather than from another object's handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_add_image", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerAddImage(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, [MarshalAs(UnmanagedType.LPStr)] string filePath);
        /// <summary>
        /// The radius parameter is named as a percentage and passed as an int without range checks.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_mixer_set_layer_border_radius", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MixerSetLayerBorderRadius(IntPtr mixer, [MarshalAs(UnmanagedType.LPStr)] string layerId, int radiusPercent);

        // --- Switcher ---
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr SwitcherCreate();
        /// <summary>
        /// Releases a handle from SwitcherCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SwitcherDestroy(IntPtr switcher);

        /// <summary>
        /// Preview and program each take a source handle, so switching works by passing handles of
        /// other objects.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_set_preview", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SwitcherSetPreview(IntPtr switcher, IntPtr source);
        /// <summary>
        /// Program source is set directly, independent of any transition call.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_set_program", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SwitcherSetProgram(IntPtr switcher, IntPtr source);

        /// <summary>
        /// Cut takes only the handle and no duration.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_cut", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SwitcherCut(IntPtr switcher);
        /// <summary>
        /// Fade takes its duration, named in milliseconds, as an int.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_fade", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SwitcherFade(IntPtr switcher, int durationMs);
        /// <summary>
        /// The wipe type is an int code whose values are defined natively; this class declares no
        /// enum for it.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_wipe", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SwitcherWipe(IntPtr switcher, int durationMs, int wipeType);

        /// <summary>
        /// The CG source is another object's handle, passed untyped like the preview and program
        /// sources.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_set_cg", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SwitcherSetCg(IntPtr switcher, IntPtr cgSource);
        /// <summary>
        /// Key/value setter for the switcher, with the same ANSI string contract as the others.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_switcher_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void SwitcherSetProps(IntPtr switcher, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);

        // --- Output ---
        [DllImport(DllName, EntryPoint = "now2sdk_output_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr OutputCreate();
        /// <summary>
        /// Releases a handle from OutputCreate. The Output group below repeats the Live group's
        /// enumeration pattern.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputDestroy(IntPtr output);

        /// <summary>
        /// Device count comes back through a ref int; valid indexes then run from 0 to count minus
        /// 1.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_device_get_count", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputDeviceGetCount(IntPtr output, ref int count);
        /// <summary>
        /// Name and description buffers each carry their own length.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_device_get_by_index", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void OutputDeviceGetByIndex(IntPtr output, int index, StringBuilder name, int nameLen, StringBuilder desc, int descLen);
        /// <summary>
        /// Selects the output device by enumeration index.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_device_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputDeviceSet(IntPtr output, int deviceIndex);

        /// <summary>
        /// Channel count names the device explicitly, like the Live equivalent.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_device_channel_get_count", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputDeviceChannelGetCount(IntPtr output, int deviceIndex, ref int count);
        /// <summary>
        /// Fills one channel name for a device and channel pair.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_device_channel_get_by_index", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void OutputDeviceChannelGetByIndex(IntPtr output, int deviceIndex, int channelIndex, StringBuilder name, int nameLen);
        /// <summary>
        /// The channel setter takes only the channel index.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_device_channel_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputDeviceChannelSet(IntPtr output, int channelIndex);

        /// <summary>
        /// Formats are counted per device and channel pair.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_format_get_count", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputFormatGetCount(IntPtr output, int deviceIndex, int channelIndex, ref int count);
        /// <summary>
        /// Fills one format name selected by device, channel and format indexes.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_format_get_by_index", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void OutputFormatGetByIndex(IntPtr output, int deviceIndex, int channelIndex, int formatIndex, StringBuilder name, int nameLen);
        /// <summary>
        /// The format setter takes only the format index.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_format_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputFormatSet(IntPtr output, int formatIndex);

        /// <summary>
        /// Start and stop take only the handle and return nothing.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_start", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputStart(IntPtr output);
        [DllImport(DllName, EntryPoint = "now2sdk_output_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputStop(IntPtr output);

        /// <summary>
        /// Connects another object's handle as the output's source.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_set_source", CallingConvention = CallingConvention.Cdecl)]
        public static extern void OutputSetSource(IntPtr output, IntPtr source);
        /// <summary>
        /// Key/value setter for outputs.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_output_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void OutputSetProps(IntPtr output, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);

        // --- Recorder ---
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr RecorderCreate();
        /// <summary>
        /// Releases a handle from RecorderCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderDestroy(IntPtr recorder);

        /// <summary>
        /// The recorder's input is another object's handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_set_source", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderSetSource(IntPtr recorder, IntPtr source);
        /// <summary>
        /// The target filename is marshalled as ANSI, with the same code-page limit as the other
        /// path arguments.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_file_name_set", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void RecorderFileNameSet(IntPtr recorder, [MarshalAs(UnmanagedType.LPStr)] string filename);

        /// <summary>
        /// Start and stop return nothing; the result is read back through RecorderStatusGet or
        /// RecorderGetStats.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_start", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderStart(IntPtr recorder);
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderStop(IntPtr recorder);
        /// <summary>
        /// Status is returned through a ref int that the native side overwrites.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_status_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderStatusGet(IntPtr recorder, ref int status);

        /// <summary>
        /// Key/value setter for recorders.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void RecorderSetProps(IntPtr recorder, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);
        /// <summary>
        /// Video and audio formats use the shared props types.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_set_video_format", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderSetVideoFormat(IntPtr recorder, VideoFormatProps props);
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_set_audio_format", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderSetAudioFormat(IntPtr recorder, AudioFormatProps props);
        /// <summary>
        /// Takes a single parameter string, passed as ANSI, whose format is parsed natively.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_custom_set", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void RecorderCustomSet(IntPtr recorder, [MarshalAs(UnmanagedType.LPStr)] string params_str);

        /// <summary>
        /// One entry handles both pausing and resuming, selected by the int argument.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_pause", CallingConvention = CallingConvention.Cdecl)]
        public static extern void RecorderPause(IntPtr recorder, int pause);
        /// <summary>
        /// Returns several statistics in one call: a long file size named in bytes, a double
        /// duration, two int frame counters and a timecode string. The four ref variables are
        /// overwritten in place, and the timecode buffer follows the caller-sized StringBuilder
        /// contract with tcLen.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_recorder_get_stats", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void RecorderGetStats(IntPtr recorder, ref long fileSizeInBytes, ref double durationWrittenMs, ref int droppedFrames, ref int bufferedFrames, StringBuilder timecode, int tcLen);

        // --- Preview ---
        [DllImport(DllName, EntryPoint = "now2sdk_preview_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr PreviewCreate();
        /// <summary>
        /// Releases a handle from PreviewCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_preview_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void PreviewDestroy(IntPtr preview);

        /// <summary>
        /// Takes a parent window handle as an IntPtr plus separate int flags for audio and video.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_preview_enable", CallingConvention = CallingConvention.Cdecl)]
        public static extern void PreviewEnable(IntPtr preview, IntPtr parentWindowHandle, int audio, int video);
        /// <summary>
        /// Attaches another object's handle as the thing being previewed.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_preview_object", CallingConvention = CallingConvention.Cdecl)]
        public static extern void PreviewObject(IntPtr preview, IntPtr source);
        /// <summary>
        /// Key/value setter for previews.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_preview_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void PreviewSetProps(IntPtr preview, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);
        /// <summary>
        /// Status and name are single ANSI strings passed to the preview.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_preview_set_status", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void PreviewSetStatus(IntPtr preview, [MarshalAs(UnmanagedType.LPStr)] string status);
        [DllImport(DllName, EntryPoint = "now2sdk_preview_set_name", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void PreviewSetName(IntPtr preview, [MarshalAs(UnmanagedType.LPStr)] string name);

        /// <summary>
        /// Clear takes only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_preview_clear", CallingConvention = CallingConvention.Cdecl)]
        public static extern void PreviewClear(IntPtr preview);
        /// <summary>
        /// Audio enable and mute are separate int-flag entries.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_preview_set_audio", CallingConvention = CallingConvention.Cdecl)]
        public static extern void PreviewSetAudio(IntPtr preview, int enable);
        [DllImport(DllName, EntryPoint = "now2sdk_preview_mute", CallingConvention = CallingConvention.Cdecl)]
        public static extern void PreviewMute(IntPtr preview, int isMute);

        // --- StreamPlay ---
        [DllImport(DllName, EntryPoint = "now2sdk_streamplay_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr StreamPlayCreate();
        /// <summary>
        /// Releases a handle from StreamPlayCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_streamplay_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamPlayDestroy(IntPtr sp);
        /// <summary>
        /// The URL is marshalled as ANSI, so characters outside the active code page are not
        /// preserved.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_streamplay_url_set", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void StreamPlayUrlSet(IntPtr sp, [MarshalAs(UnmanagedType.LPStr)] string url);
        /// <summary>
        /// Play and stop take only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_streamplay_play", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamPlayPlay(IntPtr sp);
        [DllImport(DllName, EntryPoint = "now2sdk_streamplay_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamPlayStop(IntPtr sp);
        /// <summary>
        /// Status is returned through a ref int.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_streamplay_status_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamPlayStatusGet(IntPtr sp, ref int status);
        /// <summary>
        /// Key/value setter for stream playback.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_streamplay_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void StreamPlaySetProps(IntPtr sp, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);

        // --- Animation ---
        [DllImport(DllName, EntryPoint = "now2sdk_animation_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr AnimationCreate();
        /// <summary>
        /// Releases a handle from AnimationCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void AnimationDestroy(IntPtr anim);
        /// <summary>
        /// Loads a template file into one layer and returns the native int unchanged. Layers in
        /// this group are int ids, unlike the Mixer's string ids, and each call below selects its
        /// layer by that int.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_load_template", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int AnimationLoadTemplate(IntPtr anim, int layerId, [MarshalAs(UnmanagedType.LPStr)] string jsonPath);
        /// <summary>
        /// Sets one key/value pair on the given animation layer.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_update", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void AnimationUpdate(IntPtr anim, int layerId, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);
        /// <summary>
        /// Replaces an image asset, identified by an asset id string, with a file path.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_update_image", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void AnimationUpdateImage(IntPtr anim, int layerId, [MarshalAs(UnmanagedType.LPStr)] string assetId, [MarshalAs(UnmanagedType.LPStr)] string imagePath);
        /// <summary>
        /// Takes two hex colour strings and a property name for a named layer inside the animation
        /// layer.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_update_color", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void AnimationUpdateColor(IntPtr anim, int layerId, [MarshalAs(UnmanagedType.LPStr)] string layerName, [MarshalAs(UnmanagedType.LPStr)] string hexColor1, [MarshalAs(UnmanagedType.LPStr)] string hexColor2, [MarshalAs(UnmanagedType.LPStr)] string propertyName);
        /// <summary>
        /// Adds a named marker at an int frame number.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_add_marker", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void AnimationAddMarker(IntPtr anim, int layerId, [MarshalAs(UnmanagedType.LPStr)] string name, int frame);
        /// <summary>
        /// Play, stop and close each act on one int layer id of the same handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_play", CallingConvention = CallingConvention.Cdecl)]
        public static extern void AnimationPlay(IntPtr anim, int layerId);
        [DllImport(DllName, EntryPoint = "now2sdk_animation_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void AnimationStop(IntPtr anim, int layerId);
        /// <summary>
        /// Close targets a single layer rather than the whole object, which is released only by
        /// AnimationDestroy.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_animation_close", CallingConvention = CallingConvention.Cdecl)]
        public static extern void AnimationClose(IntPtr anim, int layerId);

        // --- Character ---
        [DllImport(DllName, EntryPoint = "now2sdk_character_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr CharacterCreate();
        /// <summary>
        /// Releases a handle from CharacterCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_character_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void CharacterDestroy(IntPtr ch);
        /// <summary>
        /// Shows or hides an item by an id or group string, with the int argument as the flag.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_character_show_item", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void CharacterShowItem(IntPtr ch, [MarshalAs(UnmanagedType.LPStr)] string idOrGroup, int show);
        /// <summary>
        /// Removes the item with the given id.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_character_remove", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void CharacterRemove(IntPtr ch, [MarshalAs(UnmanagedType.LPStr)] string id);
        /// <summary>
        /// Force update takes only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_character_force_update", CallingConvention = CallingConvention.Cdecl)]
        public static extern void CharacterForceUpdate(IntPtr ch);

        /// <summary>
        /// Loading and saving both take an ANSI file path.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_character_load_from_xml", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void CharacterLoadFromXml(IntPtr ch, [MarshalAs(UnmanagedType.LPStr)] string filePath);
        [DllImport(DllName, EntryPoint = "now2sdk_character_save_to_xml", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void CharacterSaveToXml(IntPtr ch, [MarshalAs(UnmanagedType.LPStr)] string filePath);

        // --- Convert ---
        [DllImport(DllName, EntryPoint = "now2sdk_convert_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ConvertCreate();
        /// <summary>
        /// Releases a handle from ConvertCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_convert_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ConvertDestroy(IntPtr conv);

        /// <summary>
        /// Sets a single file path, separate from the input list built by the calls that follow.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_convert_set_file_path", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ConvertSetFilePath(IntPtr conv, [MarshalAs(UnmanagedType.LPStr)] string filePath);
        /// <summary>
        /// Input files accumulate across repeated calls until ConvertClearInputFiles empties the
        /// list.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_convert_add_input_file", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ConvertAddInputFile(IntPtr conv, [MarshalAs(UnmanagedType.LPStr)] string filePath);
        [DllImport(DllName, EntryPoint = "now2sdk_convert_clear_input_files", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ConvertClearInputFiles(IntPtr conv);

        /// <summary>
        /// Start returns the native int unchanged; the running state is then read through the
        /// status and progress getters.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_convert_start", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ConvertStart(IntPtr conv);
        [DllImport(DllName, EntryPoint = "now2sdk_convert_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ConvertStop(IntPtr conv);
        /// <summary>
        /// Status is returned through a ref int.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_convert_status_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ConvertStatusGet(IntPtr conv, ref int status);
        /// <summary>
        /// Progress is a plain double return.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_convert_progress_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double ConvertProgressGet(IntPtr conv);

        /// <summary>
        /// Key/value setter for conversion.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_convert_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ConvertSetProps(IntPtr conv, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);

        // --- Multiview ---
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr MultiviewCreate();
        /// <summary>
        /// Releases a handle from MultiviewCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewDestroy(IntPtr mv);

        /// <summary>
        /// Grid setup takes an orientation code and a base count, both ints defined natively.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_setup_grid", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewSetupGrid(IntPtr mv, int orientation, int baseCount);
        /// <summary>
        /// Preview and program sources are other objects' handles.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_set_pvw_source", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewSetPvwSource(IntPtr mv, IntPtr source);
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_set_pgm_source", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewSetPgmSource(IntPtr mv, IntPtr source);
        /// <summary>
        /// Places a source handle at a row and column with an int size and an ANSI label.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_set_grid_pos", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MultiviewSetGridPos(IntPtr mv, IntPtr source, int row, int col, int size, [MarshalAs(UnmanagedType.LPStr)] string name);
        /// <summary>
        /// Grid cells are addressed by row and column, with no handle needed to remove one.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_remove_grid_pos", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewRemoveGridPos(IntPtr mv, int row, int col);
        /// <summary>
        /// Marks a cell as program by row and column.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_set_grid_pgm", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewSetGridPgm(IntPtr mv, int row, int col);
        /// <summary>
        /// Marks a cell as preview by row and column.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_set_grid_pvw", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewSetGridPvw(IntPtr mv, int row, int col);
        /// <summary>
        /// Clears the marking for one cell.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_clear_tally", CallingConvention = CallingConvention.Cdecl)]
        public static extern void MultiviewClearTally(IntPtr mv, int row, int col);
        /// <summary>
        /// Renames a cell by row and column.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_multiview_set_grid_name", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void MultiviewSetGridName(IntPtr mv, int row, int col, [MarshalAs(UnmanagedType.LPStr)] string name);

        // --- Signal ---
        [DllImport(DllName, EntryPoint = "now2sdk_signal_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr SignalCreate();
        /// <summary>
        /// Releases a handle from SignalCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_signal_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SignalDestroy(IntPtr sig);

        /// <summary>
        /// Colour is given as a hex string.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_signal_set_color", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void SignalSetColor(IntPtr sig, [MarshalAs(UnmanagedType.LPStr)] string hex);
        /// <summary>
        /// Image is given as an ANSI file path.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_signal_set_image", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void SignalSetImage(IntPtr sig, [MarshalAs(UnmanagedType.LPStr)] string path);

        /// <summary>
        /// Start returns the native int unchanged.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_signal_start", CallingConvention = CallingConvention.Cdecl)]
        public static extern int SignalStart(IntPtr sig);
        /// <summary>
        /// Stop takes only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_signal_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void SignalStop(IntPtr sig);

        // --- Stinger ---
        [DllImport(DllName, EntryPoint = "now2sdk_stinger_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr StingerCreate();
        /// <summary>
        /// Releases a handle from StingerCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stinger_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StingerDestroy(IntPtr st);

        /// <summary>
        /// Load takes a path plus the target width, height and frame rate, and returns the native
        /// int unchanged.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stinger_load", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int StingerLoad(IntPtr st, [MarshalAs(UnmanagedType.LPStr)] string path, int targetWidth, int targetHeight, double fps);
        /// <summary>
        /// Clear takes only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stinger_clear", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StingerClear(IntPtr st);

        /// <summary>
        /// Play-once and stop take only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stinger_play_once", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StingerPlayOnce(IntPtr st);
        [DllImport(DllName, EntryPoint = "now2sdk_stinger_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StingerStop(IntPtr st);
        /// <summary>
        /// Status is returned through a ref int.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stinger_status_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StingerStatusGet(IntPtr st, ref int status);

        // --- Stream ---
        [DllImport(DllName, EntryPoint = "now2sdk_stream_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr StreamCreate();
        /// <summary>
        /// Releases a handle from StreamCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stream_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamDestroy(IntPtr str);

        /// <summary>
        /// URL and key are set separately, each as an ANSI string.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stream_url_set", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void StreamUrlSet(IntPtr str, [MarshalAs(UnmanagedType.LPStr)] string url);
        /// <summary>
        /// The key string passes through this declaration without being logged or altered.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stream_key_set", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void StreamKeySet(IntPtr str, [MarshalAs(UnmanagedType.LPStr)] string key);

        /// <summary>
        /// Start returns the native int unchanged.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stream_start", CallingConvention = CallingConvention.Cdecl)]
        public static extern int StreamStart(IntPtr str);
        [DllImport(DllName, EntryPoint = "now2sdk_stream_stop", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamStop(IntPtr str);
        /// <summary>
        /// Status is returned through a ref int.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stream_status_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamStatusGet(IntPtr str, ref int status);

        /// <summary>
        /// Attaches another object's handle as the stream's source.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stream_object", CallingConvention = CallingConvention.Cdecl)]
        public static extern void StreamObject(IntPtr str, IntPtr source);
        /// <summary>
        /// Key/value setter for streams.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_stream_set_props", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void StreamSetProps(IntPtr str, [MarshalAs(UnmanagedType.LPStr)] string key, [MarshalAs(UnmanagedType.LPStr)] string value);

        // --- Reader ---
        [DllImport(DllName, EntryPoint = "now2sdk_reader_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ReaderCreate();
        /// <summary>
        /// Releases a handle from ReaderCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReaderDestroy(IntPtr reader);
        /// <summary>
        /// Open returns the native int unchanged; the getters below read the file opened here.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_open", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int ReaderOpen(IntPtr reader, [MarshalAs(UnmanagedType.LPStr)] string filePath);
        /// <summary>
        /// Close ends access to the opened file while the handle itself stays valid until
        /// ReaderDestroy.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_close", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReaderClose(IntPtr reader);
        /// <summary>
        /// Duration and frame rate are plain double returns.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_duration_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double ReaderDurationGet(IntPtr reader);
        [DllImport(DllName, EntryPoint = "now2sdk_reader_fps_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double ReaderFpsGet(IntPtr reader);
        /// <summary>
        /// Width and height are separate int returns.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_width_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ReaderWidthGet(IntPtr reader);
        [DllImport(DllName, EntryPoint = "now2sdk_reader_height_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ReaderHeightGet(IntPtr reader);
        /// <summary>
        /// File length is returned as a long, so sizes above the int range are kept.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_file_len_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern long ReaderFileLenGet(IntPtr reader);
        /// <summary>
        /// Codec and container names use the caller-sized StringBuilder contract.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_video_codec_get", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ReaderVideoCodecGet(IntPtr reader, StringBuilder buf, int bufLen);
        [DllImport(DllName, EntryPoint = "now2sdk_reader_audio_codec_get", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ReaderAudioCodecGet(IntPtr reader, StringBuilder buf, int bufLen);
        [DllImport(DllName, EntryPoint = "now2sdk_reader_container_get", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ReaderContainerGet(IntPtr reader, StringBuilder buf, int bufLen);
        /// <summary>
        /// Both bitrates are long returns.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_bitrate_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern long ReaderBitrateGet(IntPtr reader);
        [DllImport(DllName, EntryPoint = "now2sdk_reader_audio_bitrate_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern long ReaderAudioBitrateGet(IntPtr reader);
        /// <summary>
        /// Audio channel count is an int return.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_reader_audio_channels_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ReaderAudioChannelsGet(IntPtr reader);

        // --- Replay ---
        [DllImport(DllName, EntryPoint = "now2sdk_replay_create", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ReplayCreate();
        /// <summary>
        /// Releases a handle from ReplayCreate.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_destroy", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayDestroy(IntPtr rep);
        /// <summary>
        /// Record and export locations each take a directory and a filename prefix as two ANSI
        /// strings.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_set_record_path", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ReplaySetRecordPath(IntPtr rep, [MarshalAs(UnmanagedType.LPStr)] string directory, [MarshalAs(UnmanagedType.LPStr)] string prefix);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_set_export_path", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ReplaySetExportPath(IntPtr rep, [MarshalAs(UnmanagedType.LPStr)] string directory, [MarshalAs(UnmanagedType.LPStr)] string prefix);
        /// <summary>
        /// Start recording returns the native int unchanged.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_start_recording", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ReplayStartRecording(IntPtr rep);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_stop_recording", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayStopRecording(IntPtr rep);
        /// <summary>
        /// Stop and clear take only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_clear_recording", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayClearRecording(IntPtr rep);

        /// <summary>
        /// Play and pause take only the handle.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_play", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayPlay(IntPtr rep);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_pause", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayPause(IntPtr rep);

        /// <summary>
        /// Live and trim modes are switched by two separate entries rather than one flag.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_set_mode_live", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplaySetModeLive(IntPtr rep);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_set_mode_trim", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplaySetModeTrim(IntPtr rep);

        /// <summary>
        /// Speed is a double forwarded without range checks.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_set_speed", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplaySetSpeed(IntPtr rep, double speed);
        /// <summary>
        /// Position can be set by int frame index, by double milliseconds or by a timecode string.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_pos_set", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayPosSet(IntPtr rep, int frameIndex);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_pos_set_ms", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayPosSetMs(IntPtr rep, double ms);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_pos_set_tc", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ReplayPosSetTc(IntPtr rep, [MarshalAs(UnmanagedType.LPStr)] string tc);

        /// <summary>
        /// Stepping forward and backward takes an int frame count.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_step_forward", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayStepForward(IntPtr rep, int frames);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_step_backward", CallingConvention = CallingConvention.Cdecl)]
        public static extern void ReplayStepBackward(IntPtr rep, int frames);

        /// <summary>
        /// Total frames and current frame are int returns.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_total_frames_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ReplayTotalFramesGet(IntPtr rep);
        /// <summary>
        /// Duration and position in milliseconds are double returns.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_duration_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double ReplayDurationGet(IntPtr rep);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_current_frame_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern int ReplayCurrentFrameGet(IntPtr rep);
        [DllImport(DllName, EntryPoint = "now2sdk_replay_pos_ms_get", CallingConvention = CallingConvention.Cdecl)]
        public static extern double ReplayPosMsGet(IntPtr rep);
        /// <summary>
        /// Timecode text uses the caller-sized StringBuilder contract.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_timecode_get", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern void ReplayTimecodeGet(IntPtr rep, StringBuilder buf, int bufLen);

        /// <summary>
        /// Exports an in-to-out frame range to a file path and returns the native int unchanged.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_export_range", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int ReplayExportRange(IntPtr rep, int inFrame, int outFrame, [MarshalAs(UnmanagedType.LPStr)] string outFilePath);
        /// <summary>
        /// Same export as the frame-based entry, but the range is given as doubles named in
        /// milliseconds.
        /// </summary>
        [DllImport(DllName, EntryPoint = "now2sdk_replay_export_range_ms", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
        public static extern int ReplayExportRangeMs(IntPtr rep, double inMs, double outMs, [MarshalAs(UnmanagedType.LPStr)] string outFilePath);
    }
}
