' Opens a media file through CSFFmpeg, writes each stream's index and duration and any "title" tag
' to the debug output, then shows the whole result in a property grid.
Imports CSFFmpeg

Namespace CSFFmpegExample
Public Partial Class frmMediaProperties
    Inherits Form
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Async Sub LoadMediaFile(MediaFile As String)
        Dim libsPath As String = ""
        Dim mediaFFmpeg As New CSFFmpeg.CSFFmpeg("UserName", "RegKey", libsPath)
        Dim MediaProperties = Await mediaFFmpeg.Open(MediaFile)
        ' A missing Format is taken as a failed open; returning here leaves the grid unchanged.
        If MediaProperties.Format Is Nothing Then
            MessageBox.Show("Cannot open media file")
            Return
        End If

        ' The CSMediaProperties namespace provides the MediaProperties class to read the properties of a media file.
        For Each stream In MediaProperties.Streams.Stream
            Debug.WriteLine("stream.Duration index " & stream.Index)
            Debug.WriteLine(stream.Duration)
        Next

        ' Object.Equals compares the key exactly, so a tag named "Title" would not match.
        If MediaProperties.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "title")) IsNot Nothing Then
            ' Get the title tag value
            Debug.WriteLine("ID3 tag title")
            Debug.WriteLine(MediaProperties.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "title")).Value)
        End If

        propertyGrid1.SelectedObject = MediaProperties
        propertyGrid1.ExpandAllGridItems()
    End Sub
End Class
End Namespace
