/*
 * Drives the wrapper end to end against real ffmpeg and ffprobe programs, making each test's input
 * files with ffmpeg itself. The constructor prepares the temporary folder and Dispose deletes it,
 * so each test starts from an empty folder. Watched records every output line, progress value,
 * start and completion, which tests then read or wait on with timeouts. Pause and abort tests
 * start a run read at real speed, wait until encoding output appears, and then act on the running
 * process.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Xunit;

namespace CSFFmpeg.Tests
{
    /// <summary>
    /// Each test gets a folder with ffmpeg.exe and ffprobe.exe linked to Debian's programs, passed
    /// as LibsPath, and makes its media there with ffmpeg.
    /// </summary>
    public class CSFFmpegTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance for each test, so every test gets its own uniquely named
        /// folder.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "csffmpeg-" + Guid.NewGuid().ToString("N"));
        private readonly List<string> _lines = new List<string>();
        private readonly List<int> _progress = new List<int>();
        /// <summary>
        /// Set by OperationDone, which is raised on a background thread, and waited on by tests
        /// with a timeout.
        /// </summary>
        private readonly ManualResetEventSlim _done = new ManualResetEventSlim();
        private int _starts;

        /// <summary>
        /// ln runs with _dir as its working directory, so both links land in the folder passed to
        /// the wrapper as its program path.
        /// </summary>
        public CSFFmpegTests()
        {
            Directory.CreateDirectory(_dir);
            Exec("ln", "-s /usr/bin/ffmpeg ffmpeg.exe");
            Exec("ln", "-s /usr/bin/ffprobe ffprobe.exe");
        }

        public void Dispose()
        {
            // Recursive deletion removes the links, the generated media and any subfolders.
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// Waits for the program to exit without reading its output or checking its exit code.
        /// </summary>
        private void Exec(string command, string arguments)
        {
            using (Process process = Process.Start(new ProcessStartInfo(command, arguments) { UseShellExecute = false, WorkingDirectory = _dir }))
                process.WaitForExit();
        }

        /// <summary>
        /// -y overwrites an existing file and -v error limits logging; the name goes last as the
        /// output, is written relative to _dir, and is returned as a full path.
        /// </summary>
        private string Media(string name, string arguments)
        {
            Exec("ffmpeg", "-v error -y " + arguments + " " + name);
            return Path.Combine(_dir, name);
        }

        /// <summary>
        /// Output lines arrive on background reader threads while the test thread reads them, so
        /// _lines is only touched under its lock.
        /// </summary>
        private CSFFmpeg Watched(string argsDirect = "")
        {
            CSFFmpeg ffmpeg = new CSFFmpeg("", "", _dir) { ArgsDirect = argsDirect };
            ffmpeg.OperationOutput += (s, line) => { lock (_lines) _lines.Add(line); };
            ffmpeg.OperationProgress += (s, percent) => _progress.Add(percent);
            ffmpeg.OperationStart += s => _starts++;
            ffmpeg.OperationDone += s => _done.Set();
            return ffmpeg;
        }

        private string[] Lines()
        {
            lock (_lines) return _lines.ToArray();
        }

        /// <summary>
        /// Polls every 50 ms until a line containing time= shows that encoding has begun, and gives
        /// up silently after 30 seconds.
        /// </summary>
        private void WaitForProgressLine()
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (!Lines().Any(l => l.Contains("time=")) && watch.Elapsed.TotalSeconds < 30) Thread.Sleep(50);
        }

        [Fact]
        public void Constructor_ThrowsWhenFFmpegIsMissing()
        {
            // A subfolder with no programs in it makes the constructor fail.
            string empty = Directory.CreateDirectory(Path.Combine(_dir, "empty")).FullName;
            Assert.Throws<ArgumentException>(() => new CSFFmpeg("", "", empty));
        }

        [Fact]
        public void GetArgs_BuildsTheCommandLineFromTheProperties()
        {
            string source = Media("in.wav", "-f lavfi -i sine=duration=1");
            CSFFmpeg ffmpeg = new CSFFmpeg("", "", _dir)
            {
                FileSource = source, FileDestination = "out.mp4", ArgsAdditional = " -t 5 ",
                VideoCodec = "libx264", VideoBitrate = "1M", VideoFPS = "25", VideoResolutionX = "1280", VideoResolutionY = "720",
                AudioCodec = "aac", AudioBitrate = "128k", AudioSamplerate = "44100", AudioChannels = "2"
            };
            // Order is -y, the quoted source, video options, audio options, the trimmed extra
            // arguments, then the quoted destination; width 1280 and height 720 combine into -s
            // 1280x720.
            Assert.Equal("-y -i \"" + source + "\" -c:v libx264 -b:v 1M -r 25 -s 1280x720 -c:a aac -b:a 128k -ar 44100 -ac 2 -t 5 \"out.mp4\"", ffmpeg.GetArgs());

            // -s needs both dimensions, so clearing one drops the option.
            ffmpeg.VideoResolutionY = "";
            Assert.DoesNotContain(" -s ", ffmpeg.GetArgs());

            ffmpeg.FromTime = TimeSpan.FromSeconds(1.5);
            ffmpeg.LengthTime = TimeSpan.FromMinutes(1);
            // 1.5 seconds renders as 00:00:01.5000000 and one minute as 00:01:00, both placed
            // right after the source.
            Assert.StartsWith("-y -i \"" + source + "\" -ss 00:00:01.5000000 -t 00:01:00 -c:v", ffmpeg.GetArgs());

            ffmpeg.ArgsDirect = "-version";
            // ArgsDirect replaces the whole built command line.
            Assert.Equal("-version", ffmpeg.GetArgs());
        }

        [Fact]
        public void GetArgs_RejectsAMissingSourceAndAnEmptyDestination()
        {
            CSFFmpeg ffmpeg = new CSFFmpeg("", "", _dir) { FileDestination = "out.mp4" };
            // ParamName shows which property the check rejected.
            Assert.Equal("FileSource", Assert.Throws<ArgumentException>(() => ffmpeg.GetArgs()).ParamName);
            ffmpeg.FileSource = Path.Combine(_dir, "missing.mp4");
            Assert.Equal("FileSource", Assert.Throws<ArgumentException>(() => ffmpeg.GetArgs()).ParamName);

            ffmpeg.FileSource = Media("in.wav", "-f lavfi -i sine=duration=1");
            ffmpeg.FileDestination = "";
            Assert.Equal("FileDestination", Assert.Throws<ArgumentException>(() => ffmpeg.GetArgs()).ParamName);
        }

        [Fact]
        public async Task Open_ReadsTheFormatStreamsAndTags()
        {
            CSFFmpeg ffmpeg = new CSFFmpeg("", "", _dir);
            // Makes a 3-second 160x120 test pattern with a sine audio track and a title tag.
            CSMediaProperties.MediaProperties media = await ffmpeg.Open(Media("t.mp4", "-f lavfi -i testsrc=duration=3:size=160x120:rate=10 -f lavfi -i sine=duration=3 -metadata title=\"Test Title\""));
            // Compares the duration rounded to one decimal place.
            Assert.Equal(3, media.Format.Duration, 1);
            Assert.Equal("Test Title", media.Format.Tags.First(tag => tag.Key == "title").Value);
            Assert.Equal(new[] { "video", "audio" }, media.Streams.Stream.Select(stream => stream.CodecType));
            Assert.Equal(160, media.Streams.Stream[0].Width);
            Assert.Equal(1, media.Streams.Stream[1].Index);

            // -fflags +bitexact and -map_metadata -1 keep tags out of the file, so both tag arrays
            // must come back empty rather than null.
            media = await ffmpeg.Open(Media("untagged.wav", "-f lavfi -i sine=duration=1 -fflags +bitexact -map_metadata -1"));
            Assert.Empty(media.Format.Tags);
            Assert.Empty(media.Streams.Stream[0].Tags);
        }

        [Fact]
        public async Task Open_GivesNoFormatForAFileThatIsNotMedia()
        {
            string text = Path.Combine(_dir, "notes.txt");
            File.WriteAllText(text, "not media");
            // ffprobe cannot open plain text, so no format element is read.
            Assert.Null((await new CSFFmpeg("", "", _dir).Open(text)).Format);
        }

        [Fact]
        public void Run_ReportsOutputStartProgressAndDone()
        {
            CSFFmpeg ffmpeg = Watched();
            ffmpeg.FileSource = Media("in.mp4", "-f lavfi -i testsrc=duration=3:size=160x120:rate=10");
            ffmpeg.FileDestination = Path.Combine(_dir, "out.avi");
            ffmpeg.Run();

            Assert.True(_done.Wait(TimeSpan.FromSeconds(60)));
            Assert.Contains(_lines, line => line.Contains("Duration: 00:00:03.00"));
            Assert.True(_starts >= 1);
            Assert.NotEmpty(_progress);
            // Progress must start below 100, never go down and end at exactly 100.
            Assert.True(_progress[0] < 100);
            Assert.Equal(_progress.OrderBy(p => p), _progress);
            Assert.Equal(100, _progress.Last());
            Assert.True(new FileInfo(ffmpeg.FileDestination).Length > 0);

            // A second run on the same instance reports each line once.
            _done.Reset();
            ffmpeg.Run();
            Assert.True(_done.Wait(TimeSpan.FromSeconds(60)));
            // Two runs should give exactly two Duration lines, one from each run.
            Assert.Equal(2, Lines().Count(line => line.Contains("Duration: 00:00:03.00")));
        }

        [Fact]
        public async Task RunAsync_ReturnsTheStandardOutput()
        {
            // -version makes ffmpeg print its version on standard output and exit.
            string output = await new CSFFmpeg("", "", _dir) { ArgsDirect = "-version" }.RunAsync();
            Assert.StartsWith("ffmpeg version", output);
        }

        [Fact]
        public void Pause_StopsTheRunUntilResume()
        {
            // -re reads the input at its real rate, so the 4-second source takes about 4 seconds
            // and leaves time to pause mid-run.
            CSFFmpeg ffmpeg = Watched("-re -f lavfi -i testsrc=duration=4:size=160x120:rate=10 -f null -");
            ffmpeg.Run();
            WaitForProgressLine();

            ffmpeg.Pause();
            // The short wait lets lines already in flight arrive before counting, so that only
            // lines arriving during the next 1.5 seconds count as output while paused.
            Thread.Sleep(300);
            int paused = Lines().Length;
            Thread.Sleep(1500);
            Assert.Equal(paused, Lines().Length);
            Assert.False(_done.IsSet);

            ffmpeg.Resume();
            Assert.True(_done.Wait(TimeSpan.FromSeconds(60)));
            // Lsize= appears in ffmpeg's closing summary, showing the resumed run finished
            // normally.
            Assert.Contains(_lines, line => line.Contains("Lsize="));
        }

        [Fact]
        public void Abort_EndsTheRunAndRaisesDone()
        {
            // A 60-second source read in real time is certain to be running when Abort is called.
            CSFFmpeg ffmpeg = Watched("-re -f lavfi -i testsrc=duration=60:size=160x120:rate=10 -f null -");
            ffmpeg.Run();
            WaitForProgressLine();

            ffmpeg.Abort();
            Assert.True(_done.Wait(TimeSpan.FromSeconds(10)));
            // A killed process prints no closing summary.
            Assert.DoesNotContain(_lines, line => line.Contains("Lsize="));
        }
    }
}
