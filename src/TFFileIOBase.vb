' Abstract base for line-based file import and export, where subclasses supply the format through
' ExportContents, ExportTestLine and ProcessImportLine. Import reads the source once to count
' lines and raise MaximumChanged. It then reads it again from the start, passing each non-blank
' line with its 1-based number to ProcessImportLine and joining the returned strings into the
' warnings result. ExportFile writes the single string from ExportContents to a new file or to a
' caller's stream. FileName must be set before any file-based call, because Validate checks it,
' and the progress events let a UI track either direction.
Imports System.IO
Public MustInherit Class TFFileIOBase

#Region "Enumerations"
    ''' <summary>
    ''' Every member has an explicit number, so moving or inserting lines in this list does not
    ''' change the value any existing name maps to.
    ''' </summary>
    Public Enum Interfaces
        None = 0
        WITS = 1
        Cashless = 2
        NewWorld = 3
        GenericJMS1 = 4
        SRWITS = 5
        WTH = 6
        SunGardOSSI = 7
        GoldenEagle = 8
        Wise = 9
        Netdata = 10
        SouthernSoftware = 11
        DataNetBooking = 12
        Prinebex = 13
        Tiburon = 14
        ComnetiX = 15
        ETS = 16
        SynergisticSoftware = 17
        Smart = 18
        VisionAirCustom = 19
        DSI = 20
        VisionAir = 21
        ComputerArts = 22
        Cisco = 23
        CriminalInformation = 24
        KCDS = 25
        AbbeyGroup = 26
        LCP = 27
        Prevatech = 28
        Bloodhound = 29
        SI3000 = 30
        LCPJMS = 31
        Netdata2 = 32
        EDOC = 33
        KeefeDeposit = 34
        SelriDex = 35
        WVIMIS = 36
        CJMS = 37
        Shieldware = 38
        SolraTec = 39
        RalvotecGCD = 40
        JailTracker = 41
		InterSLam = 42
        Portage = 43
		TextData = 44
        GenericWithDeposit = 45
		Spillman = 46
		Dapro = 47
		Odyssey = 48
		ILEADS = 49
		Weltarex = 50
    CIS = 51
PoliceCentral = 52
    VisionairRMS = 53
    OSSIWithBilling = 54
JailManagement2k = 55
Emergitech = 56
    SpillmanWS = 57
    DalrerelOSSI = 58
    GardeNixGenericJMS = 59
    VisionAirXML = 60
BluHorse = 61
    LEMS = 62
	DSIEvolutionDirect = 63
LanrerelInterface = 64
	End Enum
    ''' <summary>
    ''' Members after None are numbered implicitly in order, so FCB is 1 and Regions is 7; inserting
    ''' a member shifts the values of every member after it.
    ''' </summary>
    Public Enum PositivePayFormats
        None = 0
        FCB
        BOA
        RiversideRegional
		CapitalBank
        UMB
        RBC
		Regions
    End Enum
    Public Enum POExportFormats
        Standard = 0
        SKUAndQtyOnly
    End Enum
Public Enum ReconcileImportFormats
    DefaultFormat = 0
	UMB
End Enum

#End Region


#Region " Method declarations "
    '******************************************************************
    '* Routine: ExportFile()
    '* Purpose: This function exports the data to a file
    '*          
    '* Input:
    '* Output: 
    '******************************************************************
    Public Function ExportFile(Optional ByRef streamExport As Stream = Nothing) As String
        ' Validate runs here even when a stream is passed in, unlike Import, so FileName must be
        ' non-blank for stream exports too.
        _Warnings = ""
        Validate()
        Dim CloseOnExit As Boolean = True
        ' With no stream, the file at _FileName is created or overwritten; because the parameter
        ' is ByRef, the caller's variable receives this new stream, which is closed before
        ' returning.
        If streamExport Is Nothing Then
            streamExport = New FileStream(_FileName, FileMode.Create, FileAccess.Write)
        Else
            CloseOnExit = False
        End If
        Dim sw As New StreamWriter(streamExport)
        Try
            sw.Write(ExportContents)
        Catch ex As Exception
            If CloseOnExit Then sw.Close()
            Throw ex
        End Try
        ' A caller's stream is only flushed, not closed, because closing the StreamWriter would
        ' also close the stream the caller still owns.
        If CloseOnExit Then
            sw.Close()
        Else
            sw.Flush()
        End If
        Return _Warnings

    End Function

    ''' <summary>
    ''' Always writes to _FileName, calling ExportTestLine with line numbers 1 to MaxLines and
    ''' raising ProgressUpdate after each line.
    ''' </summary>
    Public Function ExportTestFile(ByVal MaxLines As Long) As String
        _Warnings = ""
        Validate()
        Dim myCounter As Int32
        Dim stream As New FileStream(_FileName, FileMode.Create, FileAccess.Write)
        Dim sw As New StreamWriter(stream)
        RaiseEvent MaximumChanged(MaxLines)

        Try
            ' A MaxLines of zero or less writes an empty file, and a value above Int32.MaxValue
            ' throws OverflowException in this conversion.
            For myCounter = 1 To CType(MaxLines, Int32)
                sw.WriteLine(ExportTestLine(myCounter))
                RaiseEvent ProgressUpdate(myCounter)
            Next
        Catch ex As Exception
            sw.Close()
            Throw ex
        End Try
        sw.Close()
        Return _Warnings
    End Function

    ''' <summary>
    ''' Visual Basic lets only the declaring class raise its events, so subclasses and other callers
    ''' use these two wrappers to report progress.
    ''' </summary>
    Public Sub RaiseProgressUpdateEvent(ByVal Value As Long)
        RaiseEvent ProgressUpdate(Value)
    End Sub
    Public Sub RaiseMaximumChangedEvent(ByVal Max As Long)
        RaiseEvent MaximumChanged(Max)
    End Sub

    '******************************************************************
    '* Routine: ExportTestLine()
    '* Purpose: This function returns test data line for debugging.
    '*          
    '* Input:
    '*       
    '* Output: 
    '******************************************************************
    Protected MustOverride Function ExportTestLine(ByVal LineNumber As Long) As String


    '******************************************************************
    '* Routine: ProcessImportLine()
    '* Purpose: This function processes the import file line
    '*          
    '* Input:
    '* Output: 
    '******************************************************************
    Protected MustOverride Function ProcessImportLine(ByVal Line As String, ByVal LineNumber As Integer) As String

    '******************************************************************
    '* Routine: ExportContents()
    '* Purpose: This function returns the contents to export
    '*          
    '* Input:
    '* Output: 
    '******************************************************************
    Protected MustOverride Function ExportContents() As String

#End Region

#Region " Events "
    Public Event MaximumChanged(ByVal Max As Long)
    Public Event ProgressUpdate(ByVal Value As Long)
#End Region

#Region " Properties "

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property
    Protected _FileName As String
    Protected FixedWidthFields As New ArrayList
    Private _Warnings As String

    ''' <summary>
    ''' The FileInfo is built on first access and cached, so changing FileName later does not update
    ''' what this property returns.
    ''' </summary>
    Public ReadOnly Property FileInfo() As FileInfo
        Get
            If _FileInfo Is Nothing Then
                _FileInfo = New IO.FileInfo(FileName)
            End If
            Return _FileInfo
        End Get
    End Property
#End Region

#Region " Methods "


    ''' <summary>
    ''' Whitespace-only names fail the check; a FileName that was never set is Nothing, so Trim
    ''' throws NullReferenceException instead of the ArgumentException.
    ''' </summary>
    Public Overridable Sub Validate()
        If _FileName.Trim.Length < 1 Then _
        Throw New ArgumentException("Filename for import not specified.")
    End Sub

    ''' <summary>
    ''' The base hooks return Nothing; Import ignores what BeforeImport returns but appends
    ''' AfterImport's result, where Nothing adds no text.
    ''' </summary>
    Protected Overridable Function BeforeImport() As String

    End Function
    Protected Overridable Function AfterImport() As String

    End Function
    ''' <summary>
    ''' Each shorter Import overload ends in the three-argument form, with NoLock and no stream as
    ''' defaults and RequiresTransaction set to True.
    ''' </summary>
    Public Function Import() As String
        Return Import(FileLockParameters.NoLock, Nothing)
    End Function

    Public Enum FileLockParameters
        NoLock = 0
        Lock = 1
    End Enum

    ''' <summary>
    ''' Fields are kept in the order they are added, and GetFixedWidthData returns its values in
    ''' that same order.
    ''' </summary>
    Protected Function AddFixedWidthField(ByVal StartPosition As Integer, ByVal Length As Integer)
        Dim NewField As New FixedWidthField
        NewField.Start = StartPosition
        NewField.Length = Length
        FixedWidthFields.Add(NewField)
    End Function

    ''' <summary>
    ''' Each field is cut with zero-based Substring, so fields (0,3) and (3,5) turn "ABCDEFGHIJ"
    ''' into "ABC" and "DEFGH"; a line shorter than Start plus Length throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Protected Function GetFixedWidthData(ByVal Line As String) As String()
        If FixedWidthFields.Count = 0 Then _
        Throw New Exception("No fields specified for fixed width format")

        Dim myCounter As Integer
        Dim Ret(FixedWidthFields.Count - 1) As String
        myCounter = 0
        For Each myField As FixedWidthField In FixedWidthFields
            Ret(myCounter) = Line.Substring(myField.Start, myField.Length)
            myCounter += 1
        Next
        Return Ret
    End Function

    Public Function Import(ByVal LockFile As FileLockParameters) As String
        Return Import(LockFile, Nothing)
    End Function

    Public Function Import(ByVal streamImport As Stream) As String
        Return Import(TFFileIOBase.FileLockParameters.NoLock, streamImport)
    End Function

    Public Function Import(ByVal LockFile As FileLockParameters, ByVal streamImport As Stream) As String
        Return Import(LockFile, streamImport, True)
    End Function

    Public Function Import(ByVal LockFile As FileLockParameters, ByVal streamImport As Stream, ByVal RequiresTransaction As Boolean) As String

        ' myLine first holds the total line count and is then reset to number the lines during the
        ' second pass.
        Dim myLine As Integer
        Dim ButtonCounter As Integer

        _Warnings = ""
        ' A supplied stream skips Validate, so FileName may be empty when reading from a stream.
        If streamImport Is Nothing Then _
        Validate()

        Dim opened As Boolean = False
        Dim ShouldOpenFile As Boolean
        Dim Count As Integer = 0
        ShouldOpenFile = True
        Dim sr As StreamReader
        Dim st As String
        ' The file must exist; opening is then tried up to five times with a two-second sleep
        ' after each failure, so a locked file can delay the call by about ten seconds before the
        ' error below.
        If streamImport Is Nothing Then
            Dim fi As New FileInfo(_FileName)
            If fi.Exists = False Then
                Throw New FileNotFoundException(_FileName & " does not exist.")
            End If
            Do While opened = False And Count < 5
                Try
                    streamImport = New FileStream(_FileName, FileMode.Open, FileAccess.Read)
                    opened = True
                Catch ex As Exception
                    Count = Count + 1
                    Threading.Thread.Sleep(2000)
                End Try
            Loop
        Else
            ShouldOpenFile = False
        End If


        If streamImport Is Nothing Then _
        Throw New Exception("Could not open file & " & _FileName & ". Make sure it exists and is not in use.")

        ' The first pass only counts lines, so the MaximumChanged value matches the number of
        ' ProgressUpdate events raised during the second pass; three lines give MaximumChanged(3).
        sr = New StreamReader(streamImport)
        st = sr.ReadLine()
        Do Until st Is Nothing
            myLine += 1
            st = sr.ReadLine
        Loop
        RaiseEvent MaximumChanged(myLine)
        ' Closing the reader also closes a file this method opened; a caller's stream is left open
        ' so it can be rewound.
        If ShouldOpenFile Then
            sr.Close()
        End If

        If ShouldOpenFile Then
            ' Lock reopens the file with read-write access instead of read-only, though nothing is
            ' written through it here.
            Select Case LockFile
                Case FileLockParameters.Lock
                    streamImport = New FileStream(_FileName, FileMode.Open, FileAccess.ReadWrite)
                Case FileLockParameters.NoLock
                    streamImport = New FileStream(_FileName, FileMode.Open, FileAccess.Read)
            End Select
        Else
            ' A caller's stream must support seeking, because the counting pass has already read
            ' it to the end.
            streamImport.Seek(0, SeekOrigin.Begin)
        End If
        If streamImport Is Nothing Then _
            Throw New Exception("Could not open file & " & _FileName & ". Make sure it exists and is not in use.")

        sr = New StreamReader(streamImport)

        Try
            If RequiresTransaction Then
            End If

            BeforeImport()
            myLine = 0
            st = sr.ReadLine
            Do Until st Is Nothing


                myLine += 1
                ButtonCounter += 1
                ' ButtonCounter is reset on every line, so ProgressUpdate fires once per line,
                ' blank lines included.
                If ButtonCounter >= 1 Then
                    RaiseEvent ProgressUpdate(myLine)
                    ButtonCounter = 0
                End If
                If st.Trim.Length > 0 Then
                    _Warnings = _Warnings & ProcessImportLine(st, myLine)
                End If

                st = sr.ReadLine
            Loop

            _Warnings = _Warnings & AfterImport()

            If RequiresTransaction Then
            End If

        Catch ex As Exception
            If RequiresTransaction Then
            End If
            ' The bare Throw keeps the original stack trace, and Finally closes the reader, which
            ' also closes a stream the caller supplied.
            Throw
        Finally
            sr.Close()
        End Try
        Return _Warnings
    End Function
#End Region


#Region "Properties"
    Public Class ExportObject
        Implements IComparable


        Public Property EntityID() As Long
            Get
                Return _EntityID
            End Get
            Set(ByVal Value As Long)
                _EntityID = Value
            End Set
        End Property
        Public Property BookingID() As String
            Get
                Return _BookingID
            End Get
            Set(ByVal Value As String)
                _BookingID = Value
            End Set
        End Property
        Public Property DateOrdered() As Date
            Get
                Return _DateOrdered
            End Get
            Set(ByVal Value As Date)
                _DateOrdered = Value
            End Set
        End Property
        Public Property Total() As Integer
            Get
                Return _Total
            End Get
            Set(ByVal Value As Integer)
                _Total = Value
            End Set
        End Property

        Private _EntityID As Integer
        Private _BookingID As String
        Private _DateOrdered As Date
        Private _Total As Integer

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        End Function
    End Class

    ''' <summary>
    ''' Start is a zero-based character offset, as GetFixedWidthData uses it directly with
    ''' Substring.
    ''' </summary>
    Public Class FixedWidthField
        Public Property Start() As Integer
            Get
                Return _Start
            End Get
            Set(ByVal Value As Integer)
                _Start = Value
            End Set
        End Property
        Public Property Length() As Object
            Get
                Return _Length
            End Get
            Set(ByVal Value As Object)
                _Length = Value
            End Set
        End Property
        Private _Start As Integer
        Private _Length As Integer
    End Class


#End Region

#Region "Fields"
    ''' <summary>
    ''' Backing cache for the FileInfo property, filled on first read and never cleared.
    ''' </summary>
    Private _FileInfo As FileInfo
#End Region


End Class
