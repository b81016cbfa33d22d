/*
 * Holds the product's fixed name, version, description, maker and web pages as compile-time
 * constants, which are handed together to the licence check.
 */
namespace AppInfo
{
    /// <summary>
    /// The product information passed to the licence check.
    /// </summary>
    public static class App
    {
        public const string AppName = "CSFFmpeg";
        /// <summary>
        /// Because these are const, their values are copied into every assembly compiled against
        /// them, so a change only reaches callers once they are rebuilt.
        /// </summary>
        public const string AppVersion = "1.0.0";
        public const string AppDescription = "Pure FFmpeg wrapper for C# and VB .NET";
        public const string AppCompany = "Torsavan";
        public const string AppRegisterLicense = "https://www.ffmpeg-wrapper.example/developers/cs-ffmpeg/?cmd=order";
        public const string AppWebsite = "https://www.ffmpeg-wrapper.example";
        public const string AppHomepage = "https://www.ffmpeg-wrapper.example/developers/cs-ffmpeg/";
    }
}
