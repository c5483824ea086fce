''' <summary>
''' Import reads lines from a caller's stream without opening a file. It raises MaximumChanged once
''' with the line count, which includes the whitespace-only line (3 here), and then raises
''' ProgressUpdate for each line (1, 2, 3). Only the non-blank lines go into FileContents, each
''' ending in CRLF. ExportFile writes FileContents to a stream, and the test trims a possible UTF-8
''' byte order mark. ExportTestFile(3) writes three "Test line" rows to FileName, so FileName must
''' be set before it is called.
''' </summary>
Public Class TFFileFromStringTests

    <Fact>
    Public Sub Import_FromCallersStream_RaisesProgressAndSkipsBlankLines()
        Dim file As New TFFileFromString
        Dim maximums As New List(Of Long)
        Dim progress As New List(Of Long)
        AddHandler file.MaximumChanged, Sub(Max As Long) maximums.Add(Max)
        AddHandler file.ProgressUpdate, Sub(Value As Long) progress.Add(Value)

        file.Import(New MemoryStream(Text.Encoding.ASCII.GetBytes("first" & vbCrLf & "   " & vbCrLf & "second" & vbCrLf)))

        Assert.Equal("first" & vbCrLf & "second" & vbCrLf, file.FileContents)
        Assert.Equal(New Long() {3}, maximums.ToArray())
        Assert.Equal(New Long() {1, 2, 3}, progress.ToArray())
    End Sub

    <Fact>
    Public Sub Export_WritesContentsToStreamAndTestLinesToFile()
        Dim file As New TFFileFromString
        file.FileName = IO.Path.GetTempFileName()
        file.FileContents = "a;b" & vbCrLf
        Dim target As New MemoryStream
        file.ExportFile(target)
        Assert.Equal("a;b" & vbCrLf, Text.Encoding.UTF8.GetString(target.ToArray()).TrimStart(ChrW(&HFEFF)))

        file.ExportTestFile(3)
        Assert.Equal(New String() {"Test line", "Test line", "Test line"}, IO.File.ReadAllLines(file.FileName))
    End Sub

End Class
