''' <summary>
''' Parse joins the lines with CRLF and imports them from a memory stream, so no file is involved.
''' Denomination matching must prefer longer names: "TwentyFive" counts as $0.25, not as Twenty or
''' Five. Digit names count as bills, so each bill gets 2 (word plus digit) and each coin gets 1.
''' Bills give 2 × (1+2+5+10+20+50+100) = $376 and coins give $1.91, for $377.91 over 20 deposits.
''' An inmate with no deposit leaves DepositAmount Nothing. An AddDeposit without a preceding
''' BillAcceptorStacked still adds to the totals but adds no Deposits node, and TreeView items cast
''' to InmateNode.
''' </summary>
Public Class clLogParserTests

    Private Shared Function Parse(ByVal ParamArray Lines() As String) As clLogParser
        Dim parser As New clLogParser
        parser.Import(New MemoryStream(Text.Encoding.ASCII.GetBytes(String.Join(vbCrLf, Lines))))
        Return parser
    End Function

    <Fact>
    Public Sub AddDeposit_MatchesLongerDenominationNamesFirstAndBillNumbers()
        Dim names() As String = {"OneCent", "One", "Two", "TwentyFive", "FiveCent", "Five", "TenCent", "Ten",
                                 "Twenty", "FiftyCent", "Fifty", "HundredCent", "Hundred", "1", "2", "5", "10", "20", "50", "100"}
        Dim lines As New List(Of String)
        lines.Add("10/17/2005 2:20:00 PM Touch :ID 1 Selected")
        For Each name As String In names
            lines.Add("10/17/2005 2:22:30 PM AddDeposit:" & name & " Slot: 1")
        Next
        Dim parser As clLogParser = Parse(lines.ToArray())

        Assert.Equal(
            "$1.00 (Bill): 2" & vbCrLf & "$2.00: 2" & vbCrLf & "$5.00: 2" & vbCrLf & "$10.00: 2" & vbCrLf &
            "$20.00: 2" & vbCrLf & "$50.00: 2" & vbCrLf & "$100.00: 2" & vbCrLf & "$0.01: 1" & vbCrLf &
            "$0.05: 1" & vbCrLf & "$0.10: 1" & vbCrLf & "$0.25: 1" & vbCrLf & "$0.50: 1" & vbCrLf &
            "$1.00 (Coin): 1", parser.GetBillCoinTotalsString)
        Assert.EndsWith("File complete.  20 bills stacked for a total of $377.91 dollar(s).", parser._Parsed)
    End Sub

    <Fact>
    Public Sub Transaction_CountsOnlyDepositsAndTreesOnlyStackedOnes()
        Dim parser As clLogParser = Parse(
            "10/17/2005 2:20:00 PM Touch :ID 1 Selected",
            "10/17/2005 2:21:00 PM FinishTransaction",
            "10/17/2005 2:22:00 PM Touch :ID 2 Selected",
            "10/17/2005 2:22:35 PM AddDeposit:Ten Slot: 1",
            "10/17/2005 2:23:00 PM FinishTransaction")

        Dim first As clLogParser.InmateNode = CType(parser.TreeView(0), clLogParser.InmateNode)
        Dim second As clLogParser.InmateNode = CType(parser.TreeView(1), clLogParser.InmateNode)
        Assert.Null(first.DepositAmount)
        Assert.Equal("$10", second.DepositAmount)
        Assert.Empty(second.Deposits)
        Assert.Equal(
            "InmateID# 1 selected." & vbCrLf & "InmateID# 2 selected." & vbCrLf & "Add: $10" & vbCrLf &
            "Transaction Completed.  1 bills stacked for a total of $10 dollar(s)." & vbCrLf & vbCrLf &
            "File complete.  1 bills stacked for a total of $10 dollar(s).", parser._Parsed)
    End Sub

End Class
