/*
 * Exercises the PelreNex.SDK composition objects: mixer, switcher, multiview, signal, stinger,
 * animation and character generator. Each test creates its objects in using blocks, so they are
 * disposed at the end of the test. The mixer, switcher and multiview tests assert nothing and pass
 * as long as no call throws. The other tests check return values, status codes or file contents.
 * Clip paths come from MediaTests.Media, and scratch files come from Path.GetTempFileName and are
 * deleted after their using blocks close.
 */
using System.IO;
using System.Threading;
using PelreNex.SDK;
using Xunit;

namespace PelreNex.SDK.Tests
{
    public class CompositionTests
    {
        [Fact]
        public void MixerLayersSourcesAnImageAndAKey()
        {
            using (var mixer = new LMixer())
            using (var fill = new LFile())
            using (var key = new LFile())
            {
                // The fill file is attached both through AddLayer and as the AddDSK fill, so the
                // test expects one source object shared by two layers not to throw.
                mixer.SetVideoFormat(new VideoFormatProps { setVideoFormat = vF_Type.vF_HD1080_25p });
                mixer.AddLayer("cam", fill);
                mixer.AddImage("logo", MediaTests.Media("clip1080p25.mp4"));
                mixer.AddDSK("dsk", fill, key);
                mixer.SetLayerPos("cam", 0.5f, 0.5f);
                mixer.SetLayerSize("cam", 0.25f, 0.25f);
                mixer.SetLayerAlpha("cam", 128);
                mixer.SetLayerVisible("logo", false);
                mixer.SetLayerZIndex("logo", 2);
                mixer.SetLayerAudio("cam", true, 80);
                mixer.SetLayerBorderRadius("cam", 10);
                // Removal comes after every setter, so each setter above runs against a layer that
                // still exists.
                mixer.RemoveLayer("cam");
            }
        }

        [Fact]
        public void SwitcherCutsFadesAndWipes()
        {
            using (var switcher = new LSwitcher())
            using (var a = new LFile())
            using (var b = new LFile())
            using (var cg = new LCharacter())
            {
                switcher.SetProgram(a);
                switcher.SetPreview(b);
                switcher.Cut();
                switcher.Fade(500);
                switcher.Wipe(500, 1);
                switcher.SetCg(cg);
                switcher.SetProps("audio_follow_video", "true");
            }
        }

        [Fact]
        public void MultiviewPlacesSourcesInAGrid()
        {
            using (var multiview = new LMultiview())
            using (var a = new LFile())
            using (var b = new LFile())
            {
                multiview.SetupGrid(0, 4);
                multiview.SetPVWSource(a);
                multiview.SetPGMSource(b);
                // Cell (1,0) is occupied first, so the tally, clear, rename and removal calls
                // below all address a placed source.
                multiview.SetGridPos(a, 1, 0, 1, "CAM 1");
                multiview.SetGridPGM(1, 0);
                multiview.SetGridPVW(1, 0);
                multiview.ClearTally(1, 0);
                multiview.SetGridName(1, 0, "CAM A");
                multiview.RemoveGridPos(1, 0);
            }
        }

        [Fact]
        public void SignalStartsOnAColourOrAReadableImage()
        {
            // GetTempFileName creates an empty file, so this path exists, while appending .missing
            // gives one that does not. Start is expected to fail with no source and with the
            // absent path, and to succeed with the existing one.
            string image = Path.GetTempFileName();
            using (var signal = new LSignal())
            {
                Assert.False(signal.Start());
                signal.SetImage(image + ".missing");
                Assert.False(signal.Start());
                signal.SetImage(image);
                Assert.True(signal.Start());
                signal.Stop();
            }
            using (var signal = new LSignal())
            {
                signal.SetColor("#000000");
                Assert.True(signal.Start());
            }
            File.Delete(image);
        }

        [Fact]
        public void StingerPlaysOnceForTheClipsLength()
        {
            using (var stinger = new LStinger())
            {
                int status = -1;
                Assert.False(stinger.Load(MediaTests.Media("missing.mov"), 1920, 1080, 25));
                Assert.True(stinger.Load(MediaTests.Media("clip720p50.mkv"), 1280, 720, 50));
                stinger.PlayOnce();
                stinger.StatusGet(ref status);
                Assert.Equal(1, status);
                // The 2100 ms wait exceeds the roughly two-second clip (ReaderReadsTheFileItOpens
                // expects 1900 to 2100 ms for it). The status must therefore have dropped from 1
                // back to 0 by itself, with no Stop call.
                Thread.Sleep(2100);
                stinger.StatusGet(ref status);
                Assert.Equal(0, status);
                stinger.PlayOnce();
                stinger.Stop();
                stinger.StatusGet(ref status);
                Assert.Equal(0, status);
                // After Clear the stinger holds no clip, so PlayOnce leaves the status at 0.
                stinger.Clear();
                stinger.PlayOnce();
                stinger.StatusGet(ref status);
                Assert.Equal(0, status);
            }
        }

        [Fact]
        public void AnimationLoadsAReadableTemplate()
        {
            string json = Path.GetTempFileName();
            // A template with only an empty layers array is enough for LoadTemplate to succeed.
            // Every later call addresses it through slot 1.
            File.WriteAllText(json, "{\"layers\":[]}");
            using (var animation = new LAnimation())
            {
                Assert.False(animation.LoadTemplate(1, json + ".missing"));
                Assert.True(animation.LoadTemplate(1, json));
                animation.Update(1, "title", "Evening news");
                animation.UpdateImage(1, "image_0", json);
                animation.UpdateColor(1, "bar", "#FF0000");
                animation.AddMarker(1, "in", 0);
                animation.Play(1);
                animation.Stop(1);
                animation.Close(1);
            }
            File.Delete(json);
        }

        [Fact]
        public void CharacterSavesWhatItLoaded()
        {
            string xml = Path.GetTempFileName(), saved = xml + ".saved.xml";
            File.WriteAllText(xml, "<scene><item id=\"title\" group=\"lower\">News</item></scene>");
            using (var character = new LCharacter())
            {
                character.LoadFromXMLFile(xml);
                character.ShowItem("title", true);
                character.ShowItem("lower", false);
                character.Remove("title");
                character.ForceUpdate();
                character.SaveToXMLFile(saved);
            }
            // The saved text must equal the loaded file exactly, even though ShowItem, Remove and
            // ForceUpdate ran in between.
            Assert.Equal(File.ReadAllText(xml), File.ReadAllText(saved));
            File.Delete(xml);
            File.Delete(saved);
        }
    }
}
