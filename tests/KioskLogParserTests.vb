''' <summary>
''' Drives the KioskLogParser form as a user does: a log path in the name box, then Parse.
''' </summary>
Public Class KioskLogParserTests

    ''' <summary>
    ''' Builds a fresh form per call, so no state carries over between parses. Controls.Find
    ''' searches nested containers, and the (0) index throws if a control name is missing.
    ''' btnParse_Click is called directly with the button as sender instead of simulating a click.
    ''' The tree comes back through ByRef, and the raw-tab text is the return value.
    ''' </summary>
    Private Shared Function ParseWithForm(ByVal FileName As String, ByRef Tree As TreeView) As String
        Dim frm As New KioskLogParser
        frm.Controls.Find("txtFileName", True)(0).Text = FileName
        frm.btnParse_Click(frm.Controls.Find("btnParse", True)(0), EventArgs.Empty)
        Tree = CType(frm.Controls.Find("treeDeposits", True)(0), TreeView)
        Return frm.Controls.Find("txtOutput", True)(0).Text
    End Function

    ''' <summary>
    ''' GetTempFileName creates an empty file and returns its path, and WriteAllLines then
    ''' overwrites it, so the parser always receives an existing file.
    ''' </summary>
    Private Shared Function WriteLog(ByVal ParamArray Lines() As String) As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllLines(path, Lines)
        Return path
    End Function

    <Fact>
    Public Sub Parse_ShowsTransactionsTotalsAndCountsInRawTab()
        Dim tree As TreeView = Nothing
        ' Amounts come from the AddDeposit lines: 10 + 0.25 = 10.25 for the first inmate and 1 for
        ' the second. StopTaking closes the second transaction just as FinishTransaction closes
        ' the first.
        Dim output As String = ParseWithForm(WriteLog(
            "10/17/2005 2:20:00 PM Touch :ID 12345 Selected",
            "10/17/2005 2:22:30 PM BillAcceptorStacked:Ten",
            "10/17/2005 2:22:35 PM AddDeposit:Ten Slot: 1",
            "10/17/2005 2:22:40 PM CoinAcceptorStackedMEICCT: TwentyFive",
            "10/17/2005 2:22:45 PM AddDeposit:TwentyFive Slot: 1",
            "10/17/2005 2:23:00 PM FinishTransaction",
            "10/17/2005 2:30:00 PM Select Inmate: SMITH, JOHN",
            "10/17/2005 2:30:10 PM BillAcceptorStacked:One",
            "10/17/2005 2:30:15 PM AddDeposit:One Slot: 1",
            "10/17/2005 2:31:00 PM StopTaking"), tree)

        ' "bills stacked" counts coins too, so the first transaction reports 2. The file total is
        ' 10 + 0.25 + 1 = $11.25 over 3 items, and each used denomination shows a count of 1.
        Assert.Equal(
            "InmateID# 12345 selected." & vbCrLf &
            "Add: $10" & vbCrLf & "Add: $0.25" & vbCrLf &
            "Transaction Completed.  2 bills stacked for a total of $10.25 dollar(s)." & vbCrLf & vbCrLf &
            "Inmate Inmate: SMITH, JOHN selected." & vbCrLf &
            "Add: $1" & vbCrLf &
            "Transaction Completed.  1 bills stacked for a total of $1 dollar(s)." & vbCrLf & vbCrLf &
            "File complete.  3 bills stacked for a total of $11.25 dollar(s)." & vbCrLf &
            "$1.00 (Bill): 1" & vbCrLf & "$2.00: 0" & vbCrLf & "$5.00: 0" & vbCrLf & "$10.00: 1" & vbCrLf &
            "$20.00: 0" & vbCrLf & "$50.00: 0" & vbCrLf & "$100.00: 0" & vbCrLf & "$0.01: 0" & vbCrLf &
            "$0.05: 0" & vbCrLf & "$0.10: 0" & vbCrLf & "$0.25: 1" & vbCrLf & "$0.50: 0" & vbCrLf &
            "$1.00 (Coin): 0", output)
    End Sub

    <Fact>
    Public Sub Parse_ShowsInmatesAndDepositsInTreeWithLateOnesRed()
        Dim tree As TreeView = Nothing
        ' Stacked-to-deposited gaps are 10 seconds for inmate 111 and 12 seconds for inmate 222,
        ' so the cutoff for red lies between those two.
        ParseWithForm(WriteLog(
            "10/17/2005 2:20:00 PM Touch :ID 111 Selected",
            "10/17/2005 2:22:30 PM BillAcceptorStacked:Five",
            "10/17/2005 2:22:40 PM AddDeposit:Five Slot: 1",
            "10/17/2005 2:23:00 PM FinishTransaction",
            "10/17/2005 2:30:00 PM Touch :ID 222 Selected",
            "10/17/2005 2:30:10 PM BillAcceptorStacked:Twenty",
            "10/17/2005 2:30:22 PM AddDeposit:Twenty Slot: 1",
            "10/17/2005 2:31:00 PM FinishTransaction"), tree)

        Dim root As TreeNode = tree.Nodes(0)
        Assert.Equal(1, tree.Nodes.Count)
        Assert.Equal("KioskLog", root.Text)
        Assert.Equal(2, root.Nodes.Count)

        ' Each inmate node holds one deposit node per stacked bill, and each deposit node has
        ' three children: the bill, the stacked time and the deposited time.
        Dim onTime As TreeNode = root.Nodes(0)
        Assert.Equal("InmateID: 111  Amount: $5", onTime.Text)
        Dim deposit As TreeNode = onTime.Nodes(0)
        Assert.Equal("Deposit Bill: 5", deposit.Text)
        Assert.Equal("Bill: 5", deposit.Nodes(0).Text)
        Assert.Equal("Time Stacked: 10/17/2005 2:22:30 PM", deposit.Nodes(1).Text)
        Assert.Equal("Time Deposited: 10/17/2005 2:22:40 PM", deposit.Nodes(2).Text)
        Assert.NotEqual(Drawing.Color.Red, deposit.ForeColor)
        Assert.NotEqual(Drawing.Color.Red, onTime.ForeColor)

        Dim late As TreeNode = root.Nodes(1)
        Assert.Equal("InmateID: 222  Amount: $20", late.Text)
        ' A red deposit also turns its parent inmate node red.
        Assert.Equal(Drawing.Color.Red, late.Nodes(0).ForeColor)
        Assert.Equal(Drawing.Color.Red, late.ForeColor)
    End Sub

    <Fact>
    Public Sub Parse_ShowsErrorInRawTabAndOnlyRootNode()
        ' An empty name yields the message in the raw tab, but the "KioskLog" root node is still
        ' built.
        Dim tree As TreeView = Nothing
        Assert.Equal("Filename for import not specified.", ParseWithForm("", tree))
        Assert.Equal(1, tree.Nodes.Count)
        Assert.Equal(0, tree.Nodes(0).Nodes.Count)

        ' A GUID file name makes a collision with an existing temp file practically impossible.
        Dim missing As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".log")
        Assert.Equal(missing & " does not exist.", ParseWithForm(missing, tree))
        Assert.Equal(1, tree.Nodes.Count)
        Assert.Equal("KioskLog", tree.Nodes(0).Text)
        Assert.Equal(0, tree.Nodes(0).Nodes.Count)

        ' A stacked bill before any inmate is selected fails the parse instead of showing empty totals.
        Assert.StartsWith("Object reference not set to an instance of an object", ParseWithForm(WriteLog("10/17/2005 2:22:30 PM BillAcceptorStacked:Ten"), tree))
        ' Even after the failure, the root keeps no inmate children.
        Assert.Equal(0, tree.Nodes(0).Nodes.Count)
    End Sub

End Class
