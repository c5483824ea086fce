''' <summary>
''' Windows form that lets the user pick a log file, parse it with clLogParser and see the result as
''' text and as a tree. The Open button shows a file dialog starting at C:\ and copies the chosen
''' path into txtFileName. The Parse button sets that path on a new parser, calls Import, and shows
''' _Parsed plus the bill and coin totals; if any step throws, the exception message is shown
''' instead, and the tree keeps only its "KioskLog" root. Otherwise each TreeView item becomes a
''' child node with its deposits below it. A deposit whose stacked and deposited times both parse as
''' dates and differ by more than 10 seconds either way, for example 10:00:00 and 10:00:12, is
''' coloured red along with its parent node.
''' </summary>
Public Class KioskLogParser

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
    End Sub

	Public Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
		Dim fdInit As New OpenFileDialog
		fdInit.InitialDirectory = "C:\"
		fdInit.Multiselect = False
		fdInit.Title = "Select Log File:"
		If fdInit.ShowDialog = DialogResult.OK Then
			txtFileName.Text = fdInit.FileName
		End If

	End Sub

	Public Sub btnParse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParse.Click
		Dim myLogParser As clLogParser
		Dim myArray As ArrayList
		Dim myOutput As String = ""
		treeDeposits.Nodes.Clear()
		Dim myDepositNode As clLogParser.DepositNode

		Try
			myLogParser = New clLogParser
			myLogParser.FileName = txtFileName.Text
			myLogParser.Import()
			myOutput = myLogParser._Parsed & vbCrLf & myLogParser.GetBillCoinTotalsString
			myArray = myLogParser.TreeView
		Catch Ex As Exception
			myOutput = Ex.Message
		End Try

		txtOutput.Text = myOutput
		treeDeposits.Nodes.Add("KioskLog")
		If myArray Is Nothing Then Exit Sub
		For Each myItem As clLogParser.InmateNode In myArray
			Dim ndInmate As TreeNode
			ndInmate = treeDeposits.Nodes(0).Nodes.Add(myItem.Inmate & "  Amount: " & myItem.DepositAmount)
			For Each myDepositNode In myItem.Deposits
				Dim tsDifference As TimeSpan
				Dim ndDeposit As TreeNode
				ndDeposit = ndInmate.Nodes.Add("Deposit Bill: " & myDepositNode.Bill)
				ndDeposit.Nodes.Add("Bill: " & myDepositNode.Bill)
				ndDeposit.Nodes.Add("Time Stacked: " & myDepositNode.TimeStacked)
				ndDeposit.Nodes.Add("Time Deposited: " & myDepositNode.TimeDeposited)
				If IsDate(myDepositNode.TimeDeposited) AndAlso IsDate(myDepositNode.TimeStacked) Then
                    tsDifference = CDate(myDepositNode.TimeDeposited).Subtract(CDate(myDepositNode.TimeStacked))
                    If Math.Abs(tsDifference.TotalSeconds) > 10 Then
						ndDeposit.ForeColor = Color.Red
						ndInmate.ForeColor = Color.Red
					End If
				End If
			Next
		Next
	End Sub
End Class
