/*
 * Wraps the ffmpeg and ffprobe command-line tools. GetArgs turns the public conversion properties
 * into an ffmpeg argument string, and RunAsync or Run hands that string, with the tool path, to a
 * shared CSCommand.CommandLine. Open runs ffprobe with XML output and deserializes its standard
 * output into a MediaProperties object. Run also subscribes to the process output, pulls duration
 * and time values out of each line through the RegexPatterns helpers, and turns them into
 * percentage progress events. Abort, Pause, Resume and Dispose act on whichever command object the
 * constructor or the latest Run created.
 */
using Torsavan.Lic;
using System;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Serialization;
using static CSFFmpeg.RegexPatterns;

namespace CSFFmpeg
{
    public class CSFFmpeg : IDisposable
    {
        /// <summary>
        /// One command object serves Open, Run and RunAsync. Each call overwrites Command and
        /// Arguments, so an instance runs one process at a time. Run starts a new one, so the
        /// handlers it adds serve only that run.
        /// </summary>
        private CSCommand.CommandLine _CSCommand;
        /// <summary>
        /// Total media length taken from a Duration line in Run's output handler. While it is zero,
        /// no progress percentage is raised.
        /// </summary>
        private TimeSpan _duration;

        /// <summary>
        /// The path and the file name of the ffmpeg.exe file with the libraries.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("The path and the file name of the ffmpeg.exe file with the libraries.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("FFmpegLibsPath")]
        public string FFmpegLibsPath { get; set; }

        /// <summary>
        /// Source file (-i).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Source file (-i).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("FileSource")]
        public string FileSource { get; set; } = "";

        /// <summary>
        /// Destination file.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Destination file.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("FileDestination")]
        public string FileDestination { get; set; } = "";

        /// <summary>
        /// Start from 00:01:00 (-ss).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Start from 00:01:00 (-ss).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("FromTime")]
        public TimeSpan FromTime { get; set; }

        /// <summary>
        /// Length of 00:01:00 (-t).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Length of 00:01:00 (-t).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("LengthTime")]
        public TimeSpan LengthTime { get; set; }

        /// <summary>
        /// Add additional argument to the command of the process .
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Add additional argument to the command of the process.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("ArgsAdditional")]
        public string ArgsAdditional { get; set; } = "";

        /// <summary>
        /// Set your own arguments to the command of the process .
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Set your own arguments to the command of the process.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("ArgsDirect")]
        public string ArgsDirect { get; set; } = "";

        /// <summary>
        /// The ffmpeg file name, the default is ffmpeg.exe.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("The ffmpeg file name, the default is ffmpeg.exe")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("FileNameFFmpeg")]
        public string FileNameFFmpeg { get; set; } = "ffmpeg.exe";

        /// <summary>
        /// The ffprobe file name, the default is ffprobe.exe.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("The ffprobe file name, the default is ffprobe.exe.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("FileNameFFprobe")]
        public string FileNameFFprobe { get; set; } = "ffprobe.exe";

        /// <summary>
        /// Video codec. 'copy' will copy from source (-c:v).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Video codec. 'copy' will copy from source (-c:v).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("VideoCodec")]
        public string VideoCodec { get; set; } = "";

        /// <summary>
        /// Video bitrate (-b:v).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Video bitrate (-b:v).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("VideoBitrate")]
        public string VideoBitrate { get; set; } = "";

        /// <summary>
        /// VideoFPS Frames per second (-r).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("VideoFPS Frames per second (-r).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("VideoFPS")]
        public string VideoFPS { get; set; } = "";

        /// <summary>
        /// The x resolution (-s[x]).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("The x resolution (-s[x]).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("VideoResolutionX")]
        public string VideoResolutionX { get; set; } = "";

        /// <summary>
        /// The y resolution (-s[y]).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("The y resolution (-s[y]).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("VideoResolutionY")]
        public string VideoResolutionY { get; set; } = "";

        /// <summary>
        /// Audio codec (-c:a). 'copy' will copy from source.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Audio codec (-c:a). 'copy' will copy from source.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("AudioCodec")]
        public string AudioCodec { get; set; } = "";

        /// <summary>
        /// Audio bitrate (-b:a).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Audio bitrate (-b:a).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("AudioBitrate")]
        public string AudioBitrate { get; set; } = "";

        /// <summary>
        /// Audio samples (-ar).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Audio samples (-ar).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("AudioSamplerate")]
        public string AudioSamplerate { get; set; } = "";

        /// <summary>
        /// Audio channels (-ac).
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("Audio channels (-ac).")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("AudioChannels")]
        public string AudioChannels { get; set; } = "";

        /// <summary>
        /// The user name.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("The user name.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("UserName")]
        public string UserName { get; set; } = "Your email";

        /// <summary>
        /// The user key.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.ReadOnly(false)]
        [System.ComponentModel.Description("The user key.")]
        [System.ComponentModel.Category("CSFFmpeg")]
        [System.ComponentModel.DisplayName("UserKey")]
        public string UserKey { get; set; } = "Your registration key";

        /// <summary>
        /// Makes the second and later calls to Dispose(bool) return without doing anything.
        /// </summary>
        private bool _disposed = false;

        public delegate void OperationDoneEventHandler(object sender);
        /// <summary>
        /// res carries one raw output line from the running process.
        /// </summary>
        public delegate void OperationOutputEventHandler(object sender, string res);
        /// <summary>
        /// res is the rounded percentage of processed time against the total duration. It is not
        /// clamped, so a time past the duration gives a value above 100.
        /// </summary>
        public delegate void OperationProgressEventHandler(object sender, int res);
        public delegate void OperationStartEventHandler(object sender);

        /// <summary>
        /// Empty arguments are stored as given. An empty LibsPath makes the tool folder derive from
        /// the entry assembly's folder.
        /// </summary>
        public CSFFmpeg(string UserName = "", string UserKey = "", string LibsPath = "")
        {
            this.UserName = UserName;
            this.UserKey = UserKey;


            if (LibsPath == "")
            {
                // If the directory comes back null, FFmpegLibsPath stays null and the existence
                // check below throws.
                string _dir = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location);
                if (_dir != null)
                {
                    // IntPtr.Size is 8 in a 64-bit process. An application in folder A then looks
                    // in A\CSPlugins\FFmpeg\x64, and a 32-bit process looks in
                    // A\CSPlugins\FFmpeg\x86.
                    FFmpegLibsPath = Path.Combine(_dir, Path.Combine(Path.Combine(@"CSPlugins", @"FFmpeg"),  IntPtr.Size == 8 ? @"x64" : @"x86")); 
                }
            }
            else FFmpegLibsPath = LibsPath;
              

            // The check uses the fixed name ffmpeg.exe and a backslash, not FileNameFFmpeg. Any
            // configured folder must therefore contain a file with exactly that name for the
            // constructor to succeed.
            if (File.Exists(FFmpegLibsPath + @"\ffmpeg.exe") == false) throw new ArgumentException("FFmpeg libraries cannot be found at:" + FFmpegLibsPath );

            // The command object is created before the license check, so Open and RunAsync can use
            // it right after construction.
            _CSCommand = new CSCommand.CommandLine();

            // The boolean result is discarded, so construction completes whatever the check
            // reports. Passing true lets LicenseLib show its registration window.
            CheckLicense(true);
        }

        public void OrderLicense()
        {
            // Process.Start with a single string hands the AppInfo registration value to the
            // shell's default handler.
            System.Diagnostics.Process.Start(AppInfo.App.AppRegisterLicense);
        }

        public bool CheckLicense(bool DisplayRegistrationWindow = true)
        {
            // Forwards the stored UserName and UserKey together with the AppInfo application
            // metadata, and returns LicenseLib's answer unchanged.
            return LicenseLib.CheckLicense(UserName, UserKey, AppInfo.App.AppName, AppInfo.App.AppVersion, AppInfo.App.AppDescription, AppInfo.App.AppCompany, AppInfo.App.AppRegisterLicense, AppInfo.App.AppWebsite, AppInfo.App.AppHomepage, DisplayRegistrationWindow, true);
        }

        /// <summary>
        /// Event that fires when the output is performed.
        /// </summary>
        public event OperationOutputEventHandler OperationOutput;
        /// <summary>
        /// Event that fires when the progress is updated.
        /// </summary>
        public virtual event OperationProgressEventHandler OperationProgress;
        
        /// <summary>
        /// Event that fires when the process is done.
        /// </summary>
        public event OperationDoneEventHandler OperationDone;

        /// <summary>
        /// Event that fires when the process start.
        /// </summary>
        public event OperationStartEventHandler OperationStart;

        /// <summary>
        /// A non-empty ArgsDirect is returned verbatim, and every check below is skipped, including
        /// the source-file test. Otherwise the order is fixed: -y, input, seek and length, video
        /// options, audio options, ArgsAdditional, then destination. For example, source a.mp4,
        /// VideoCodec copy, AudioCodec aac and destination b.mkv give -y -i "a.mp4" -c:v copy -c:a
        /// aac "b.mkv".
        /// </summary>
        public string GetArgs()
        {
            
            if (ArgsDirect != "") return ArgsDirect;

            string _args = "-y";
            // The source is validated before anything else is built. An empty path or a file that
            // does not exist throws an ArgumentException naming FileSource.
            if (FileSource == "" || !File.Exists(FileSource)) throw new ArgumentException("Source file is not existed.", nameof(FileSource));
            _args += " -i " + Convert.ToChar(34) + FileSource + Convert.ToChar(34);
            // Zero means unset, so neither option is emitted for a default TimeSpan. TimeSpan's
            // default text form is hh:mm:ss, so 90 seconds becomes -ss 00:01:30, and any fraction
            // adds seven digits after a dot.
            if (FromTime != TimeSpan.Zero) _args += " -ss " + FromTime;
            if (LengthTime != TimeSpan.Zero) _args += " -t " + LengthTime;
            
            if (VideoCodec != "") _args += " -c:v " + VideoCodec;
            if (VideoBitrate != "") _args += " -b:v " + VideoBitrate;
            if (VideoFPS != "") _args += " -r " + VideoFPS;
            // Only emitted when both dimensions are set; a single width or height is ignored.
            // Width 1280 and height 720 give -s 1280x720.
            if (VideoResolutionX != "" && VideoResolutionY != "") _args += " -s " + VideoResolutionX + "x" + VideoResolutionY;

            if (AudioCodec != "") _args += " -c:a " + AudioCodec;
            if (AudioBitrate != "") _args += " -b:a " + AudioBitrate;
            if (AudioSamplerate != "") _args += " -ar " + AudioSamplerate;
            if (AudioChannels != "") _args += " -ac " + AudioChannels;

            // Placed after all generated options and before the destination path, so these options
            // sit in the output position of the command line.
            if (ArgsAdditional != "") _args += " " + ArgsAdditional.Trim();

            // The destination is checked last, so a missing source is reported before an empty
            // destination.
            if (FileDestination == "") throw new ArgumentException("Destination file is empty.", nameof(FileDestination));
            // Character 34 is a double quote, which keeps paths containing spaces as one argument.
            _args += " " + Convert.ToChar(34) + FileDestination + Convert.ToChar(34);
            return _args;
        }

        /// <summary>
        /// Uses the shared command object and overwrites its Command and Arguments. The tool path
        /// is joined with a forward slash, and the awaited result is the process's standard output.
        /// If that text is not XML matching MediaProperties, XmlSerializer.Deserialize throws an
        /// InvalidOperationException.
        /// </summary>
        public async System.Threading.Tasks.Task<CSMediaProperties.MediaProperties> Open(string MediaFile)
        {
            _CSCommand.Command = FFmpegLibsPath + @"/" + FileNameFFprobe;
            _CSCommand.Arguments = @"-i " + Convert.ToChar(34) + MediaFile + Convert.ToChar(34) + @" -print_format xml -show_format -show_streams -hide_banner";
            string ret = await _CSCommand.StartAsyncStandard();

            System.Diagnostics.Debug.WriteLine("ret");
            System.Diagnostics.Debug.WriteLine(ret);
            XmlSerializer serializer = new XmlSerializer(typeof(CSMediaProperties.MediaProperties));
            System.Diagnostics.Debug.WriteLine("serializer");
            System.Diagnostics.Debug.WriteLine(serializer);

            
            
            // DtdProcessing.Prohibit makes the reader throw when it meets a DOCTYPE. A null
            // XmlResolver means no external resources are fetched while parsing.
            using (TextReader reader = new StringReader(ret))
            using (XmlReader xmlReader = XmlReader.Create(reader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
            {
                return (CSMediaProperties.MediaProperties)serializer.Deserialize(xmlReader);
            }
        }

        /// <summary>
        /// Looks up the pattern set for regexKey. It first rewrites the line with OriginalKey to
        /// ReplaceKey, then matches RegexSearchKey against the rewritten text and returns the text
        /// of the requested group. A null line, or a line the pattern does not match, yields an
        /// empty string, which callers treat as no value.
        /// </summary>
        private string GetRegexValue(string line, RegexKey regexKey, RegexGroup regexGroup)
        {
            string ret = "";
            string _replaced = "";

            RegexPattern _RegexPattern = new RegexPattern();
            RegexPattern.RegexSearchPattern _RegexSearchPattern = _RegexPattern.GetValue(regexKey);

            if (line != null)
            {
                _replaced = Regex.Replace(line, _RegexSearchPattern.OriginalKey, _RegexSearchPattern.ReplaceKey);
                Match match = Regex.Match(_replaced, _RegexSearchPattern.RegexSearchKey);
                ret = match.Groups[(int)regexGroup].Value;
            }
            return ret;
        }

        /// <summary>
        /// No output or progress handlers are attached here, so this path raises none of the
        /// class's events. The result is the process's standard output. Exceptions from GetArgs
        /// surface through the returned task.
        /// </summary>
        public async System.Threading.Tasks.Task<string> RunAsync()
        {
            _CSCommand.Command = FFmpegLibsPath + @"/" + FileNameFFmpeg;
            _CSCommand.Arguments = GetArgs();
            return await _CSCommand.StartAsyncStandard();
        }

        public void Run()
        {
            // Replaces the shared command object, so Abort, Pause, Resume and Dispose afterwards
            // act on this run's process. Handlers from earlier runs stay on the replaced object
            // and do not fire for this one.
            _CSCommand = new CSCommand.CommandLine();
            _CSCommand.Command = FFmpegLibsPath + @"/" + FileNameFFmpeg;
            _CSCommand.Arguments = GetArgs();

            System.Diagnostics.Debug.WriteLine("_CSCommand.Command");
            System.Diagnostics.Debug.WriteLine(_CSCommand.Command);
            System.Diagnostics.Debug.WriteLine("_CSCommand.Arguments");
            System.Diagnostics.Debug.WriteLine(_CSCommand.Arguments);

            // Handlers are attached before Start, so output lines produced right after launch are
            // not missed.
            _CSCommand.OperationDone += (s) =>
            {
                OperationDone?.Invoke(this);
            };

            // Each line reported by the command is first forwarded unchanged as OperationOutput.
            // Only then is it inspected for duration and time values.
            _CSCommand.OperationProgress += (object o, string s) =>
            {
                OperationOutput?.Invoke(this, s);

                // The Duration match fills _duration, which the progress percentage below divides
                // by, so the duration must be read before any time value can become a percentage,
                // and a time value without a duration gives none.
                string s_duration = GetRegexValue(s, RegexKey.Duration, RegexGroup.Two);
                if (s_duration != "")
                {
                    _duration = TimeSpan.Parse(s_duration);
                    // OperationStart is raised here as well as after Start below. Subscribers can
                    // therefore be called more than once per run, once for each Duration line
                    // seen.
                    OperationStart?.Invoke(this);
                }

                string s_time =  GetRegexValue(s, RegexKey.Time, RegexGroup.Two);
                // A time value is ignored until a duration has been read, which also avoids
                // dividing by zero.
                if (s_time != "" && _duration != TimeSpan.Zero)
                {
                    TimeSpan _time_current = TimeSpan.Parse(s_time);
                    // With a duration of 00:02:00 (120000 ms) and a time of 00:00:45 (45000 ms),
                    // the value is 100 × 45000 / 120000 = 37.5. Math.Round defaults to rounding
                    // halves to the even neighbour, so the result is 38.
                    int _time_progress = (int)Math.Round(100 * _time_current.TotalMilliseconds / _duration.TotalMilliseconds);
                    
                    // The percentage is also written to the console for every time line that
                    // yields a value.
                    Console.WriteLine(_time_progress.ToString() + @"%");

                    OperationProgress?.Invoke(this, _time_progress);
                }

            };

            _CSCommand.Start();
            // Raised after Start returns, in addition to any raise triggered by a Duration line in
            // the handler above.
            OperationStart?.Invoke(this);
        }

        public void Abort()
        {
            // Acts on the command object last created by the constructor or by Run.
            _CSCommand.Abort();
        }

        public void Pause()
        {
            // Suspends the process of the current command object; Resume continues the same one.
            _CSCommand.Suspend();
        }

        public void Resume()
        {
            _CSCommand.Resume();
        }

        public void Dispose()
        {
            // Runs the managed cleanup path, then tells the garbage collector not to finalize this
            // instance.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// disposing is true only when called from Dispose(). With false, the managed command
        /// object is left alone and only the flag is set.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_disposed)
                return;

            if (disposing)
            {
              
                //managed object here 
                _CSCommand.Dispose();

            }

            _disposed = true;
        }

    }
}
