namespace CSFFmpeg
{
    /// <summary>
    /// The patterns that read the media duration and the current time from ffmpeg's output lines.
    /// </summary>
    public static class RegexPatterns
    {
        public enum RegexKey { Duration, Time }

        public enum RegexGroup { Two = 2 }

        public class RegexPattern
        {
            public class RegexSearchPattern
            {
                public string OriginalKey { get; set; }
                public string ReplaceKey { get; set; }
                public string RegexSearchKey { get; set; }
            }

            /// <summary>
            /// Each pattern first folds runs of white space to one space; group 2 of the search is
            /// the time alone, for example 00:00:20.03.
            /// </summary>
            public RegexSearchPattern GetValue(RegexKey regexKey)
            {
                return new RegexSearchPattern
                {
                    OriginalKey = @"\s+",
                    ReplaceKey = " ",
                    RegexSearchKey = (regexKey == RegexKey.Duration ? @"(Duration: )" : @"(time=)") + @"(\d+:\d{2}:\d{2}\.\d+)"
                };
            }
        }
    }
}
