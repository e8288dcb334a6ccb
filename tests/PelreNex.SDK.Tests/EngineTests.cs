/*
 * Exercises the engine-side PelreNex.SDK objects: licensing, live input, output, recorder, replay,
 * streaming, stream playback and file conversion. Device enumeration is checked against one device
 * with one channel. Indexes outside that range are expected to give zero counts or empty strings
 * rather than throw. Through StatusGet, the tests expect 1 while running, 2 while paused, and 0
 * when stopped, finished or never started. Timing checks use Thread.Sleep with wide ranges, and
 * the replay figures assume 25 frames per second, i.e. 40 ms per frame.
 */
using System;
using System.IO;
using System.Threading;
using PelreNex.SDK;
using Xunit;

namespace PelreNex.SDK.Tests
{
    public class EngineTests
    {
        [Fact]
        public void LicenceIsRefused()
        {
            // Initialize accepts arbitrary text, and such text is expected to leave the product
            // unlicensed, with both the expiration and holder queries returning an empty string.
            LLicenseManager.Initialize("any licence text");
            Assert.False(LLicenseManager.IsLicensed("Playout"));
            Assert.Equal("", LLicenseManager.GetUpdateExpirationDate("Playout"));
            Assert.Equal("", LLicenseManager.GetIssuedTo("Playout"));
        }

        [Fact]
        public void LiveListsItsDeviceChannelAndFormatsAndNothingOutsideThem()
        {
            using (var live = new LLive())
            {
                // count starts at -1, so each assertion proves that the call actually wrote
                // through the ref parameter.
                int count = -1;
                live.DeviceGetCount(ref count);
                Assert.Equal(1, count);
                live.DeviceGetByIndex(0, out string name, out string desc);
                Assert.NotEqual("", name);
                Assert.NotEqual("", desc);
                live.DeviceGetByIndex(1, out name, out desc);
                Assert.Equal("", name + desc);
                live.DeviceChannelGetCount(0, ref count);
                Assert.Equal(1, count);
                live.DeviceChannelGetCount(1, ref count);
                Assert.Equal(0, count);
                live.DeviceChannelGetByIndex(0, 0, out name);
                Assert.NotEqual("", name);
                live.DeviceFormatVideoGetCount(0, 0, ref count);
                Assert.True(count > 0);
                // count - 1 is the last valid format index and count is one past it. With 10
                // formats, for example, index 9 yields a name and index 10 yields an empty string.
                live.DeviceFormatVideoGetByIndex(0, 0, count - 1, out name);
                Assert.NotEqual("", name);
                live.DeviceFormatVideoGetByIndex(0, 0, count, out name);
                Assert.Equal("", name);
                live.DeviceFormatVideoGetCount(0, 1, ref count);
                Assert.Equal(0, count);
                // Selection goes device, then channel, then video format, each at index 0, before
                // the formats are set and Start runs.
                live.DeviceSet(0);
                live.DeviceChannelSet(0);
                live.DeviceFormatVideoSet(0);
                live.SetProps("deinterlace", "true");
                live.SetVideoFormat(new VideoFormatProps { setVideoFormat = vF_Type.vF_HD1080_25p });
                live.SetAudioFormat(new AudioFormatProps { setAudioFormat = aF_Type.aF__16B_48K_2CH });
                live.Start();
                live.Stop();
            }
        }

        [Fact]
        public void OutputTakesADeviceAndASource()
        {
            using (var output = new LOutput())
            using (var file = new LFile())
            {
                int count = -1;
                output.DeviceGetCount(ref count);
                Assert.Equal(1, count);
                output.DeviceGetByIndex(0, out string name, out string desc);
                Assert.NotEqual("", name);
                output.DeviceChannelGetCount(0, ref count);
                output.DeviceChannelGetByIndex(0, count - 1, out name);
                Assert.NotEqual("", name);
                output.DeviceFormatVideoGetCount(0, 0, ref count);
                output.DeviceFormatVideoGetByIndex(0, 0, 0, out name);
                Assert.NotEqual("", name);
                output.DeviceSet(0);
                output.DeviceChannelSet(0);
                output.DeviceFormatVideoSet(0);
                output.SetSource(file);
                output.SetProps("audio", "true");
                output.Start();
                output.Stop();
            }
        }

        [Fact]
        public void RecorderCountsTheTimeRecordedLessPauses()
        {
            string path = Path.GetTempFileName();
            // The target is pre-filled with 1234 bytes, and fileSizeBytes is later expected to
            // report exactly that size.
            File.WriteAllBytes(path, new byte[1234]);
            using (var recorder = new LRecorder())
            using (var file = new LFile())
            {
                int status = -1;
                recorder.SetSource(file);
                recorder.Start();
                recorder.StatusGet(ref status);
                Assert.Equal(0, status);

                recorder.FileNameSet(path);
                // Only fps is set, and the test's own frame count below computes frames at 50 per
                // second.
                recorder.SetVideoFormat(new VideoFormatProps { fps = 50 });
                recorder.Start();
                recorder.StatusGet(ref status);
                Assert.Equal(1, status);
                Thread.Sleep(300);
                recorder.Pause(true);
                recorder.StatusGet(ref status);
                Assert.Equal(2, status);
                var stats = new LRecorder.Stats();
                recorder.GetStats(ref stats);
                double paused = stats.durationWrittenMs;
                Assert.InRange(paused, 250, 1000);
                Thread.Sleep(200);
                recorder.Pause(false);
                recorder.Stop();
                recorder.StatusGet(ref status);
                Assert.Equal(0, status);
                recorder.GetStats(ref stats);
                // The 200 ms spent paused must not count, so the final duration may exceed the
                // value read at pause time by at most 100 ms.
                Assert.InRange(stats.durationWrittenMs, paused, paused + 100);
                Assert.Equal(1234, stats.fileSizeBytes);
                Assert.Equal(0, stats.droppedFrames + stats.bufferedFrames);
                // Frames are the written duration at 50 fps. For example, 320 ms gives 320 * 50 /
                // 1000 = 16, which is expected as 00:00:00:16.
                int frames = (int)(stats.durationWrittenMs * 50 / 1000);
                Assert.Equal($"00:00:00:{frames:00}", stats.timecode);
            }
            File.Delete(path);
        }

        [Fact]
        public void ReplayRecordsSeeksStepsAndExportsWithinTheRecording()
        {
            using (var replay = new LReplay())
            {
                // Recording refuses to start until a record path is set.
                Assert.False(replay.StartRecording());
                replay.SetRecordPath(Path.GetTempPath());
                replay.SetExportPath(Path.GetTempPath());
                Assert.True(replay.StartRecording());
                Thread.Sleep(600);
                replay.StopRecording();
                double duration = replay.GetDurationMs();
                int total = replay.GetTotalFrames();
                Assert.InRange(duration, 550, 1500);
                // The frame total is the duration at 25 fps, truncated. For example, 600 ms gives
                // 15 frames.
                Assert.Equal((int)(duration * 25 / 1000), total);

                // At 40 ms per frame, frame 5 maps to 200 ms and 00:00:00:05, and 400 ms maps back
                // to frame 10.
                replay.PosSet(5);
                Assert.Equal(5, replay.GetCurrentFrame());
                Assert.Equal(200, replay.GetPosMs());
                Assert.Equal("00:00:00:05", replay.GetPosTC());
                replay.PosSetMs(400);
                Assert.Equal(10, replay.GetCurrentFrame());
                replay.PosSetTC("00:00:00:02");
                Assert.Equal(2, replay.GetCurrentFrame());
                replay.StepForward(3);
                Assert.Equal(5, replay.GetCurrentFrame());
                // Stepping back 10 from frame 5 clamps at frame 0, and seeking 100 frames past the
                // end clamps to the recorded duration.
                replay.StepBackward(10);
                Assert.Equal(0, replay.GetCurrentFrame());
                replay.PosSet(total + 100);
                Assert.Equal(duration, replay.GetPosMs());

                replay.PosSet(0);
                replay.SetSpeed(1);
                replay.Play();
                Thread.Sleep(200);
                replay.Pause();
                double pos = replay.GetPosMs();
                Assert.InRange(pos, 150, duration);
                Thread.Sleep(100);
                Assert.Equal(pos, replay.GetPosMs());

                // An export range must lie within 0..total and be non-empty. total + 1 runs past
                // the end and 3..3 is empty, so both are refused, as is a negative start in
                // milliseconds.
                Assert.True(replay.ExportRange(0, total));
                Assert.False(replay.ExportRange(0, total + 1));
                Assert.False(replay.ExportRange(3, 3));
                Assert.True(replay.ExportRangeMs(100, duration));
                Assert.False(replay.ExportRangeMs(-1, 100));
                replay.ClearRecording();
                Assert.Equal(0, replay.GetTotalFrames());
                Assert.False(replay.ExportRange(0, 1));
            }
        }

        [Fact]
        public void StreamStartsOnlyWithAUrlAndASource()
        {
            using (var stream = new LStream())
            using (var file = new LFile())
            {
                int status = -1;
                stream.StreamObject(file);
                // A source alone is not enough, so Start fails until a URL is set. It then
                // succeeds with status 1, and status returns to 0 after Stop.
                Assert.False(stream.Start());
                stream.StreamUrlSet("rtmp://localhost/live");
                stream.StreamKeySet("key");
                stream.SetProps("bitrate", "4000");
                Assert.True(stream.Start());
                stream.StatusGet(ref status);
                Assert.Equal(1, status);
                stream.Stop();
                stream.StatusGet(ref status);
                Assert.Equal(0, status);
            }
        }

        [Fact]
        public void StreamPlayPlaysAUrlAndStops()
        {
            using (var play = new LStreamPlay())
            {
                int status = -1;
                // Play before any URL is set leaves the status at 0.
                play.Play();
                play.StatusGet(ref status);
                Assert.Equal(0, status);
                play.StreamUrlSet("srt://localhost:9000");
                play.SetProps("latency", "200");
                play.Play();
                play.StatusGet(ref status);
                Assert.Equal(1, status);
                play.Stop();
                play.StatusGet(ref status);
                Assert.Equal(0, status);
            }
        }

        [Fact]
        public void ConvertNeedsAnOutputAndAnInput()
        {
            using (var convert = new LConvert())
            {
                int status = -1;
                convert.SetFilePath(Path.Combine(Path.GetTempPath(), "out.mp4"));
                Assert.False(convert.Start());
                Assert.Equal(0, convert.GetProgress());
                convert.AddInputFile(MediaTests.Media("clip1080p25.mp4"));
                convert.SetProps("codec", "h264");
                // Straight after Start returns, the test expects progress at 100 and status at 0.
                // Clearing the inputs afterwards puts Start back to failing.
                Assert.True(convert.Start());
                Assert.Equal(100, convert.GetProgress());
                convert.StatusGet(ref status);
                Assert.Equal(0, status);
                convert.ClearInputFiles();
                Assert.False(convert.Start());
                convert.Stop();
            }
        }
    }
}
