/*
 * Describes the shape of ffprobe's XML report so that XmlSerializer can fill objects from it: the
 * ffprobe root holds one format element and one streams element, which lists each stream. The
 * format and each stream inherit a tag list from MediaTagged, so key/value metadata is read the
 * same way for both. ExpandableObjectConverter lets a property grid unfold these nested objects.
 */
using System.ComponentModel;
using System.Xml.Serialization;

namespace CSMediaProperties
{
    /// <summary>
    /// The output of ffprobe -print_format xml -show_format -show_streams. Format stays null when
    /// ffprobe could not open the file.
    /// </summary>
    [XmlRoot("ffprobe")]
    public class MediaProperties
    {
        [XmlElement("format")]
        public MediaFormat Format { get; set; }

        [XmlElement("streams")]
        public MediaStreams Streams { get; set; }
    }

    /// <summary>
    /// Lets a property grid show this object as an expandable node rather than as a single text
    /// value.
    /// </summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class MediaFormat : MediaTagged
    {
        [XmlAttribute("filename")] public string FileName { get; set; }
        [XmlAttribute("format_name")] public string FormatName { get; set; }
        [XmlAttribute("format_long_name")] public string FormatLongName { get; set; }
        /// <summary>
        /// ffprobe writes this as a decimal string such as 3.000000, which XmlSerializer parses to
        /// 3.0 seconds.
        /// </summary>
        [XmlAttribute("duration")] public double Duration { get; set; }
        [XmlAttribute("size")] public long Size { get; set; }
        [XmlAttribute("bit_rate")] public long BitRate { get; set; }
        [XmlAttribute("nb_streams")] public int NbStreams { get; set; }
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class MediaStreams
    {
        [XmlElement("stream")] public MediaStream[] Stream { get; set; } = new MediaStream[0];
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class MediaStream : MediaTagged
    {
        [XmlAttribute("index")] public int Index { get; set; }
        [XmlAttribute("codec_name")] public string CodecName { get; set; }
        [XmlAttribute("codec_type")] public string CodecType { get; set; }
        [XmlAttribute("duration")] public double Duration { get; set; }
        [XmlAttribute("bit_rate")] public long BitRate { get; set; }
        /// <summary>
        /// An attribute absent from the XML leaves the default, so Width and Height read 0 for
        /// audio streams.
        /// </summary>
        [XmlAttribute("width")] public int Width { get; set; }
        [XmlAttribute("height")] public int Height { get; set; }
        /// <summary>
        /// SampleRate and Channels likewise stay 0 for video streams, which have neither attribute.
        /// </summary>
        [XmlAttribute("sample_rate")] public int SampleRate { get; set; }
        [XmlAttribute("channels")] public int Channels { get; set; }
    }

    public class MediaTagged
    {
        /// <summary>
        /// Starting empty means Tags is an empty array, not null, even when the XML has no tag
        /// elements.
        /// </summary>
        private MediaTag[] _tags = new MediaTag[0];

        /// <summary>
        /// XmlSerializer sets null for an element without tags, which the setter keeps empty.
        /// </summary>
        [XmlElement("tag")]
        public MediaTag[] Tags { get { return _tags; } set { _tags = value ?? new MediaTag[0]; } }
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class MediaTag
    {
        [XmlAttribute("key")] public string Key { get; set; }
        [XmlAttribute("value")] public string Value { get; set; }
    }
}
