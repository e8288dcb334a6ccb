/*
 * Exercises media reading and playback in PelreNex.SDK. LReader probes file properties, LFile
 * plays, pauses, loops, seeks and reports timecode, and LPreview is attached to a playing file.
 * The Media helper resolves sample clips in a media folder beside the test assembly and is reused
 * by the other test classes. Because timing rests on Thread.Sleep, positions are checked against
 * windows, except where playback is paused or stopped and exact values are expected.
 */
using System;
using System.IO;
using System.Threading;
using PelreNex.SDK;
using Xunit;

namespace PelreNex.SDK.Tests
{
    public class MediaTests
    {
        /// <summary>
        /// Combines the base directory, media and the name without checking that the file exists,
        /// so names such as missing.mp4 yield well-formed but absent paths.
        /// </summary>
        internal static string Media(string name) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "media", name);

        [Fact]
        public void ReaderReadsTheFileItOpens()
        {
            using (var reader = new LReader())
            {
                Assert.True(reader.Open(Media("clip720p50.mkv")));
                Assert.InRange(reader.GetDurationMs(), 1900, 2100);
                // The third argument is the precision, so fps must equal 50 to three decimal
                // places.
                Assert.Equal(50, reader.GetFps(), 3);
                Assert.Equal(1280, reader.GetWidth());
                Assert.Equal(720, reader.GetHeight());
                Assert.Equal("h264", reader.GetVideoCodec());
                Assert.Equal("aac", reader.GetAudioCodec());
                Assert.Contains("matroska", reader.GetContainer());
                Assert.Equal(2, reader.GetAudioChannels());
                Assert.Equal(new FileInfo(Media("clip720p50.mkv")).Length, reader.GetFileLen());
                reader.Close();
                Assert.Equal(0, reader.GetHeight());
                Assert.Equal("", reader.GetVideoCodec());
            }
        }

        [Fact]
        public void ReaderFailsOnAMissingFileAndAnswersZero()
        {
            using (var reader = new LReader())
            {
                Assert.True(reader.Open(Media("clip1080p25.mp4")));
                // A failed Open is expected to discard the previously opened file, so every
                // property then reads 0 or empty.
                Assert.False(reader.Open(Media("missing.mp4")));
                Assert.Equal(0, reader.GetDurationMs());
                Assert.Equal(0, reader.GetWidth());
                Assert.Equal("", reader.GetContainer());
            }
        }

        [Fact]
        public void FilePlaysPausesResumesAndStops()
        {
            using (var file = new LFile())
            {
                file.FileNameSet(Media("clip1080p25.mp4"));
                Assert.Equal(1080, file.GetHeight());
                Assert.Equal(25, file.FpsGet(), 3);
                int status = -1;
                file.Play();
                Thread.Sleep(300);
                file.Pause();
                file.StatusGet(ref status);
                Assert.Equal(2, status);
                double paused = file.PosGet();
                Assert.InRange(paused, 250, 1000);
                Thread.Sleep(200);
                Assert.Equal(paused, file.PosGet());
                file.Resume();
                Thread.Sleep(200);
                Assert.InRange(file.PosGet(), paused + 150, paused + 1000);
                file.Stop();
                file.StatusGet(ref status);
                Assert.Equal(0, status);
                Assert.Equal(0, file.PosGet());
            }
        }

        [Fact]
        public void FileWrapsToTheInPointWithLoopAndStopsAtTheOutPointWithout()
        {
            using (var file = new LFile())
            {
                file.FileNameSet(Media("clip1080p25.mp4"));
                double inMs = -1, outMs = -1, duration = -1;
                file.InOutGet(ref inMs, ref outMs, ref duration);
                Assert.Equal(0, inMs);
                Assert.Equal(duration, outMs);
                Assert.InRange(duration, 2900, 3100);
                // The 300 ms window from 1000 to 1300 is shorter than the 450 ms sleep. With loop
                // on, the position must therefore have wrapped back toward the in point instead of
                // passing 1300.
                file.InOutSet(1000, 1300);
                file.PosSet(1000);
                file.SetProps("loop", "true");
                file.Play();
                Thread.Sleep(450);
                Assert.InRange(file.PosGet(), 1000, 1299);
                // With loop off, the next 350 ms carries playback past the out point, where it
                // must stop exactly at 1300 with status 0.
                file.SetProps("loop", "false");
                Thread.Sleep(350);
                Assert.Equal(1300, file.PosGet());
                int status = -1;
                file.StatusGet(ref status);
                Assert.Equal(0, status);
            }
        }

        [Fact]
        public void FileTimecodeFollowsPositionAndRate()
        {
            using (var file = new LFile())
            {
                file.FileNameSet(Media("clip1080p25.mp4"));
                // 3723480 ms is 1 h 2 min 3 s plus 480 ms. At 25 fps, 480 / 40 = 12 frames, which
                // gives 01:02:03:12.
                file.PosSet(3723 * 1000 + 480);
                Assert.Equal("01:02:03:12", file.TimecodeGet());
                file.PosSet(0);
                file.RateSet(2);
                Assert.Equal(2, file.RateGet());
                file.Play();
                Thread.Sleep(300);
                // At rate 2, 300 ms of wall time advances about 600 ms of media, hence the 550 to
                // 1500 window.
                Assert.InRange(file.PosGet(), 550, 1500);
            }
        }

        [Fact]
        public void PreviewShowsAPlayer()
        {
            using (var file = new LFile())
            using (var preview = new LPreview())
            {
                preview.PreviewEnable(IntPtr.Zero, true, true);
                preview.PreviewObject(file);
                preview.SetProps("name", "PGM");
                preview.SetStatus("program");
                preview.SetName("PGM");
                preview.SetAudio(false);
                preview.Mute(true);
                file.FileNameSet(Media("clip1080p25.mp4"));
                file.Play();
                Thread.Sleep(100);
                Assert.True(file.PosGet() > 0);
                preview.Clear();
            }
        }
    }
}
