' A Windows form runs CSFFmpeg jobs built from the typed arguments, either event-driven through
' Run or awaited through RunAsync. The Run path stores a new instance in _CSFFmpeg and wires its
' output, start, progress and done events before calling Run. Stop, Pause and Resume act on
' whatever instance that field holds. RunAsync also stores its instance there, then disposes it
' and clears the field when it finishes. Opening a file reads its metadata with a separate local
' instance, and the media-properties button shows a dialog for the chosen path.
Option Strict On
Imports CSFFmpeg
Imports CSMediaProperties

Public Class frmMain
    ''' <summary>
    ''' Is Nothing before the first run and after RunAsync ends; after a Run job finishes, the Done
    ''' handler has disposed the instance it still references.
    ''' </summary>
    Private _CSFFmpeg As CSFFmpeg.CSFFmpeg

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub cmdMediaProperties_Click(sender As Object, e As EventArgs) Handles cmdMediaProperties.Click
        ' Object.Equals compares the string values, so an empty source box means no file was
        ' chosen and nothing opens.
        If Object.Equals(txtSource.Text, "") Then Exit Sub

        Dim form = New CSFFmpegExample.frmMediaProperties()
        form.LoadMediaFile(txtSource.Text)
        form.ShowDialog(Me)
    End Sub

    Private Sub cmdRun_Click(sender As Object, e As EventArgs) Handles cmdRun.Click
        Try
            Dim libsPath As String = ""
            _CSFFmpeg = New CSFFmpeg.CSFFmpeg("UserName", "RegKey", libsPath)
            _CSFFmpeg.ArgsDirect = txtArguments.Text

            AddHandler _CSFFmpeg.OperationOutput,
                Sub(source As Object, ByVal outputLine As String)
                    txtResults.AppendText(outputLine)
                    txtResults.AppendText(Environment.NewLine)
                    ' Moving the caret to the end of the text before ScrollToCaret keeps the
                    ' newest output line in view, and Refresh repaints at once.
                    txtResults.SelectionStart = txtResults.Text.Length()
                    txtResults.ScrollToCaret()
                    txtResults.Refresh()
                End Sub

            AddHandler _CSFFmpeg.OperationStart, Sub(source As Object) lblStatus.Text = "Start"

            ' The percent goes straight into ProgressBar.Value, which throws
            ' ArgumentOutOfRangeException if it falls outside the bar's Minimum..Maximum.
            AddHandler _CSFFmpeg.OperationProgress, Sub(source As Object, percent As Integer) progressBar1.Value = percent

            AddHandler _CSFFmpeg.OperationDone, Sub(source As Object)
                                                    ' Invoke runs the label update on the form's UI
                                                    ' thread before the finished instance is disposed
                                                    ' through the event's source.
                                                    Me.Invoke(New Action(Sub() lblStatus.Text = "Done"))
                                                    DirectCast(source, CSFFmpeg.CSFFmpeg).Dispose()
                                                End Sub

            _CSFFmpeg.Run()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try
    End Sub

    Private Sub cmdStop_Click(sender As Object, e As EventArgs) Handles cmdStop.Click
        Try
            ' With no job started, _CSFFmpeg is Nothing, and the empty Catch absorbs the resulting
            ' exception, as it does in Pause and Resume.
            _CSFFmpeg.Abort()
        Catch
        End Try
    End Sub

    Private Sub cmdPause_Click(sender As Object, e As EventArgs) Handles cmdPause.Click
        Try
            _CSFFmpeg.Pause()
        Catch
        End Try
    End Sub

    Private Sub cmdResume_Click(sender As Object, e As EventArgs) Handles cmdResume.Click
        Try
            _CSFFmpeg.Resume()
        Catch
        End Try
    End Sub

    Private Sub cmdOrderLicense_Click(sender As Object, e As EventArgs) Handles cmdOrderLicense.Click
        Diagnostics.Process.Start("https://www.ffmpeg-wrapper.example/developers/cs-ffmpeg/?cmd=order")
    End Sub

    Private Async Sub cmdOpenMedia_Click(sender As Object, e As EventArgs) Handles cmdOpenMedia.Click
        Dim fileDialog As New OpenFileDialog()
        If (fileDialog.ShowDialog() = DialogResult.OK) Then
            txtSource.Text = fileDialog.FileName
            Dim libsPath As String = ""
            ' A local instance leaves the field to the running job that Stop, Pause and Resume control.
            Dim mediaFFmpeg As New CSFFmpeg.CSFFmpeg("UserName", "RegKey", libsPath)

            Try
                ' After the Await, execution resumes on the UI thread, so the later MessageBox and
                ' the control access stay on the form's thread.
                Dim mp As MediaProperties = Await mediaFFmpeg.Open(txtSource.Text)

                ' get by specific metadata
                If mp.Format IsNot Nothing Then
                    ' Each key is looked up twice; a missing tag yields Nothing from
                    ' FirstOrDefault and nothing is written.
                    If mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "title")) IsNot Nothing Then Debug.WriteLine(mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "title")).Value)
                    If mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "comment")) IsNot Nothing Then Debug.WriteLine(mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "comment")).Value)
                    If mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "artist")) IsNot Nothing Then Debug.WriteLine(mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "artist")).Value)
                    If mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "album")) IsNot Nothing Then Debug.WriteLine(mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "album")).Value)
                    If mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "date")) IsNot Nothing Then Debug.WriteLine(mp.Format.Tags.FirstOrDefault(Function(tag) Object.Equals(tag.Key, "date")).Value)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ' The local instance is disposed whether Open succeeded or threw.
                mediaFFmpeg.Dispose()
            End Try
        End If
    End Sub

    Private Async Sub cmdRunAsync_Click(sender As Object, e As EventArgs) Handles cmdRunAsync.Click
        Try
            Dim libsPath As String = ""
            _CSFFmpeg = New CSFFmpeg.CSFFmpeg("UserName", "RegKey", libsPath)
            _CSFFmpeg.ArgsDirect = txtArguments.Text

            Dim results As String = Await _CSFFmpeg.RunAsync()
            ' The awaited result replaces the box's contents rather than being appended line by
            ' line as in the Run path.
            txtResults.Text = results
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Clearing the field after disposal leaves Stop, Pause and Resume with Nothing, which
            ' their Catch blocks absorb.
            _CSFFmpeg?.Dispose()
            _CSFFmpeg = Nothing
        End Try
    End Sub
End Class
