''' <summary>
''' Parses a deposit log one line at a time, turning it into a list of inmate nodes with their
''' deposits plus a running text summary. The base class calls ProcessImportLine for each line and
''' then AfterImport. State carries from one line to the next. An inmate line opens a new InmateNode
''' and resets the per-transaction counters. A stacked line creates a DepositNode under that inmate,
''' and a following AddDeposit line fills in its deposit time and denomination and adds to the
''' totals. An end line writes the transaction total onto the inmate node.
''' </summary>
Public Class clLogParser
    Inherits TFFileFromString

#Region "Declarations"
    Private _InmateID As String = ""
    Private _OldInmateID As String = ""
    ''' <summary>
    ''' Node of the most recent inmate line; stacked and end lines write into it.
    ''' </summary>
    Private _InmateNode As InmateNode

    ''' <summary>
    ''' Deposit waiting for its AddDeposit line; it is cleared only when a new inmate line starts.
    ''' </summary>
    Private _DepositNode As DepositNode
    Private _InmateCount As Integer = 0
    Private _BillTotal As Decimal = 0
    Private _TransactionCount As Integer = 0
    Private _TotalBills As Integer = 0
    Private _BillsStacked As Integer = 0
    Private _TransactionTotal As Decimal = 0
    ''' <summary>
    ''' Counts of each denomination over the whole file, read by GetBillCoinTotalsString.
    ''' </summary>
    Private _BillCoinTotals As New BillCoinTotals
    ''' <summary>
    ''' Human-readable log built by appending across all lines and finished by AfterImport.
    ''' </summary>
    Public _Parsed As String = ""
    ''' <summary>
    ''' InmateNode objects in the order their inmate lines appear; each holds its own Deposits list
    ''' of DepositNode.
    ''' </summary>
    Public TreeView As New ArrayList
#End Region


#Region "Classes"
    Public Class InmateNode
        Public Inmate As String
        Public DepositAmount As String
        Public Deposits As ArrayList
        Public BillNumber As String
    End Class

    Public Class DepositNode
        Public Bill, TimeStacked, TimeDeposited As String
    End Class

    Public Class BillCoinTotals
        Public One, Two, Five, Ten, Twenty, Fifty, OneHundred As Integer
        Public Penny, Nickel, Dime, Quarter, HalfDollar, DollarCoin As Integer
    End Class

#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns one line per denomination from _BillCoinTotals, keeping the $1 bill and the $1 coin
    ''' on separate lines.
    ''' </summary>
    Public ReadOnly Property GetBillCoinTotalsString()
        Get
            Return "$1.00 (Bill): " & _BillCoinTotals.One.ToString & _
                   vbCrLf & "$2.00: " & _BillCoinTotals.Two.ToString & _
                   vbCrLf & "$5.00: " & _BillCoinTotals.Five.ToString & _
                   vbCrLf & "$10.00: " & _BillCoinTotals.Ten.ToString & _
                   vbCrLf & "$20.00: " & _BillCoinTotals.Twenty.ToString & _
                   vbCrLf & "$50.00: " & _BillCoinTotals.Fifty.ToString & _
                   vbCrLf & "$100.00: " & _BillCoinTotals.OneHundred.ToString & _
                   vbCrLf & "$0.01: " & _BillCoinTotals.Penny.ToString & _
                   vbCrLf & "$0.05: " & _BillCoinTotals.Nickel.ToString & _
                   vbCrLf & "$0.10: " & _BillCoinTotals.Dime.ToString & _
                   vbCrLf & "$0.25: " & _BillCoinTotals.Quarter.ToString & _
                   vbCrLf & "$0.50: " & _BillCoinTotals.HalfDollar.ToString & _
                   vbCrLf & "$1.00 (Coin): " & _BillCoinTotals.DollarCoin.ToString
        End Get
    End Property


#End Region
#Region "Overridden Procedures"

    ''' <summary>
    ''' Does no setup and returns Nothing.
    ''' </summary>
    Protected Overrides Function BeforeImport() As String
    End Function
    'BeforeImport


    Protected Overrides Function AfterImport() As String
        ' Closes _Parsed with the file-wide count and sum, which no transaction resets; returns
        ' Nothing.
        _Parsed &= "File complete.  " & _TotalBills & " bills stacked for a total of $" & _BillTotal & " dollar(s)."
    End Function
    'AfterImport

    Protected Overrides Function ProcessImportLine(ByVal Line As String, ByVal LineNumber As Integer) As String

        'ProcessImportLine
        If Line.Length <> Line.Replace(":ID ", "").Length Then
            ' Adding 4 skips ":ID " itself. For "...:ID 12345 Selected" the ID is "12345". Without
            ' " Selected" the length is negative and Substring throws.
            Dim StartNumber As Integer = Line.LastIndexOf(":ID ") + 4
            Dim EndNumber As Integer = Line.IndexOf(" Selected")
            ' Starting a new inmate resets the per-transaction counters, so the next end line
            ' reports only this inmate's deposits.
            _TransactionTotal = 0
            _BillsStacked = 0
            _OldInmateID = _InmateID
            _InmateID = Line.Substring(StartNumber, EndNumber - StartNumber)
            _InmateCount += 1
            _InmateNode = New InmateNode
            _InmateNode.Inmate = "InmateID: " & _InmateID
            _InmateNode.Deposits = New ArrayList
            _DepositNode = Nothing
            TreeView.Add(_InmateNode)
            _Parsed &= "InmateID# " & _InmateID & " selected." & vbCrLf
        ElseIf Line.IndexOf("Inmate:") > 0 Then
            Dim StartNumber As Integer = Line.LastIndexOf("Inmate: ")
            _TransactionTotal = 0
            _BillsStacked = 0
            _OldInmateID = _InmateID
            _InmateID = Line.Substring(StartNumber, Line.Length - StartNumber)
            _InmateCount += 1
            _InmateNode = New InmateNode
            _InmateNode.Inmate = _InmateID
            _InmateNode.Deposits = New ArrayList
            _DepositNode = Nothing
            TreeView.Add(_InmateNode)
            _Parsed &= "Inmate " & _InmateID & " selected." & vbCrLf
        ElseIf Line.Length <> Line.Replace("BillAcceptorStacked:", "").Length OrElse Line.IndexOf("CoinAcceptorStackedMEICCT: ") > 0 Then
            '10/17/2005 2:22:30 PM BillAcceptorStacked:Ten
            _DepositNode = New DepositNode
            ' With a bar, the time is the trimmed text before it. Otherwise it runs up to and
            ' including the first "M". For "10/17/2005 2:22:30 PM BillAcceptorStacked:Ten" that
            ' gives "10/17/2005 2:22:30 PM".
            If Line.IndexOf("|") > 0 Then
                _DepositNode.TimeStacked = Line.Substring(0, Line.IndexOf("|")).Trim
            Else
                _DepositNode.TimeStacked = Line.Substring(0, Line.IndexOf("M") + 1)
            End If
            ' A placeholder date marks the deposit as not yet confirmed until an AddDeposit line
            ' sets the real time.
            _DepositNode.TimeDeposited = New Date(1800, 1, 1).ToString
            ' The node is attached to the current inmate now, so the later AddDeposit changes the
            ' same object in place.
            _InmateNode.Deposits.Add(_DepositNode)

        ElseIf Line.Length <> Line.Replace("AddDeposit:", "").Length Then
            '10/17/2005 2:29:31 PM AddDeposit:20  Slot: 1 |DBID: 167
            '10/17/2005 2:46:36 PM AddDeposit:One Slot: 1 |DBID: 176
            _Parsed &= "Add: "
            ' An AddDeposit with no pending stacked line gets a fresh node with a placeholder
            ' stacked time. That node is not added to any inmate's Deposits.
            If _DepositNode Is Nothing Then
                _DepositNode = New DepositNode
                _DepositNode.TimeStacked = New Date(1800, 1, 1).ToString
            End If
            ' Only a bar before "AddDeposit:" ends the time; in the samples above it comes later.
            If Line.IndexOf("|") > 0 AndAlso Line.IndexOf("|") < Line.IndexOf("AddDeposit:") Then
                _DepositNode.TimeDeposited = Line.Substring(0, Line.IndexOf("|")).Trim
            Else
                _DepositNode.TimeDeposited = Line.Substring(0, Line.IndexOf("M") + 1)
            End If
            ' Names are matched as substrings, so longer names go first: "OneCent" before "One",
            ' "TwentyFive" before "Twenty" and "Five", and each "...Cent" before its bill name. A bill
            ' may also be given as a number, as in "AddDeposit:20".
            Dim Denomination As String = Line.Substring(Line.IndexOf("AddDeposit:") + 11).Split(" "c)(0)
            ' The words are searched in the whole line, not just in Denomination. Only the numeric
            ' forms are compared against the token.
            If Line.IndexOf("OneCent") > 0 Then
                _BillTotal += 0.01
                _TransactionTotal += 0.01
                _Parsed &= "$0.01" & vbCrLf
                _DepositNode.Bill = "1Cent"
                _BillCoinTotals.Penny += 1
            ElseIf Line.IndexOf("One") > 0 OrElse Denomination = "1" Then
                _BillTotal += 1
                _TransactionTotal += 1
                _Parsed &= "$1" & vbCrLf
                _DepositNode.Bill = "1"
                _BillCoinTotals.One += 1
            ElseIf Line.IndexOf("Two") > 0 OrElse Denomination = "2" Then
                _BillTotal += 2
                _TransactionTotal += 2
                _Parsed &= "$2" & vbCrLf
                _DepositNode.Bill = "2"
                _BillCoinTotals.Two += 1
            ElseIf Line.IndexOf("TwentyFive") > 0 Then
                _BillTotal += 0.25
                _TransactionTotal += 0.25
                _Parsed &= "$0.25" & vbCrLf
                _DepositNode.Bill = "25Cent"
                _BillCoinTotals.Quarter += 1
            ElseIf Line.IndexOf("FiveCent") > 0 Then
                _BillTotal += 0.05
                _TransactionTotal += 0.05
                _Parsed &= "$0.05" & vbCrLf
                _DepositNode.Bill = "5Cent"
                _BillCoinTotals.Nickel += 1
            ElseIf Line.IndexOf("Five") > 0 OrElse Denomination = "5" Then
                _BillTotal += 5
                _TransactionTotal += 5
                _Parsed &= "$5" & vbCrLf
                _DepositNode.Bill = "5"
                _BillCoinTotals.Five += 1
            ElseIf Line.IndexOf("TenCent") > 0 Then
                _BillTotal += 0.1
                _TransactionTotal += 0.1
                _Parsed &= "$0.10" & vbCrLf
                _DepositNode.Bill = "10Cent"
                _BillCoinTotals.Dime += 1
            ElseIf Line.IndexOf("Ten") > 0 OrElse Denomination = "10" Then
                _BillTotal += 10
                _TransactionTotal += 10
                _Parsed &= "$10" & vbCrLf
                _DepositNode.Bill = "10"
                _BillCoinTotals.Ten += 1
            ElseIf Line.IndexOf("Twenty") > 0 OrElse Denomination = "20" Then
                _BillTotal += 20
                _TransactionTotal += 20
                _Parsed &= "$20" & vbCrLf
                _DepositNode.Bill = "20"
                _BillCoinTotals.Twenty += 1
            ElseIf Line.IndexOf("FiftyCent") > 0 Then
                _BillTotal += 0.5
                _TransactionTotal += 0.5
                _Parsed &= "$0.50" & vbCrLf
                _DepositNode.Bill = "50Cent"
                _BillCoinTotals.HalfDollar += 1
            ElseIf Line.IndexOf("Fifty") > 0 OrElse Denomination = "50" Then
                _BillTotal += 50
                _TransactionTotal += 50
                _Parsed &= "$50" & vbCrLf
                _DepositNode.Bill = "50"
                _BillCoinTotals.Fifty += 1
            ElseIf Line.IndexOf("HundredCent") > 0 Then
                _BillTotal += 1
                _TransactionTotal += 1
                _Parsed &= "$1" & vbCrLf
                _DepositNode.Bill = "1"
                _BillCoinTotals.DollarCoin += 1
            ElseIf Line.IndexOf("Hundred") > 0 OrElse Denomination = "100" Then
                _BillTotal += 100
                _TransactionTotal += 100
                _Parsed &= "$100" & vbCrLf
                _DepositNode.Bill = "100"
                _BillCoinTotals.OneHundred += 1
            End If
            ' Both counters go up for every AddDeposit line, even when no denomination above
            ' matched.
            _BillsStacked += 1
            _TotalBills += 1
        ElseIf Line.Length <> Line.Replace("FinishTransaction", "").Length OrElse Line.IndexOf("StopTaking") > 0 Then
            'End of transaction
            If _BillsStacked > 0 Then
                ' For example, a $20 and a $5 in one transaction give "$25" and "2 bills.".
                _InmateNode.DepositAmount = "$" & _TransactionTotal
                _InmateNode.BillNumber = _BillsStacked & " bills."
                _Parsed &= "Transaction Completed.  " & _BillsStacked & " bills stacked for a total of $" & _TransactionTotal & " dollar(s)." & vbCrLf & vbCrLf
                _BillsStacked = 0
            End If
        End If

    End Function
#End Region

End Class
