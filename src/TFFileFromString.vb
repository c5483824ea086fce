''' <summary>
''' TFFileIOBase subclass that keeps file text in an in-memory StringBuilder instead of going
''' through its own file writer. On import, the base class passes each non-blank line here, and the
''' line is appended with a CRLF. For export, AddExportField removes every delimiter from the value,
''' turns CRLF into a space and double quotes into single quotes, can wrap the value in quotes, and
''' then appends the delimiter. AddNewLine(False) removes one trailing character before the CRLF, so
''' fields "a;b" and "x" become "ab;x" followed by CRLF. The FileContents setter replaces the whole
''' buffer, and ExportContents returns the buffer.
''' </summary>
Public Class TFFileFromString
    Inherits TFFileIOBase

    Protected _FileContents As New Text.StringBuilder

    Public Property Delimiter() As String
        Get
            Return _Delimiter
        End Get
        Set(ByVal Value As String)
            _Delimiter = Value
        End Set
    End Property

    Public Property FileContents() As String
        Get
            Return _FileContents.ToString
        End Get
        Set(ByVal Value As String)
            _FileContents.Remove(0, _FileContents.Length)
            _FileContents.Append(Value)
        End Set
    End Property

    Protected Sub AddExportField(ByVal Data As String)
        AddExportField(Data, False)
    End Sub
    Protected Sub AddExportField(ByVal Data As String, ByVal AddQuotes As Boolean)
        If AddQuotes Then
            _FileContents.Append("""")
        End If
        _FileContents.Append(Data.Replace(Delimiter, "").Replace(vbCrLf, " ").Replace(Chr(34), "'"))
        If AddQuotes Then
            _FileContents.Append("""")
        End If
        _FileContents.Append(Delimiter)
    End Sub

    Protected Sub AddNewLine()
        AddNewLine(True)
    End Sub
    Protected Sub AddNewLine(ByVal LeaveTrailingDelimiter As Boolean)
        If Not LeaveTrailingDelimiter Then
            _FileContents.Remove(_FileContents.Length - 1, 1)
        End If
        _FileContents.Append(vbCrLf)

    End Sub

    Private _Delimiter As String = ";"


    Protected Overrides Function ExportContents() As String
        Return _FileContents.ToString
    End Function

    Protected Overrides Function ExportTestLine(ByVal LineNumber As Long) As String
        Return "Test line"
    End Function

    Protected Overrides Function ProcessImportLine(ByVal Line As String, ByVal LineNumber As Integer) As String
        ' Each line is appended with a CRLF after it, and no warnings are returned.
        _FileContents.Append(Line & vbCrLf)
    End Function
End Class
