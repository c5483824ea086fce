Partial Class KioskLogParser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Friend WithEvents btnOpen As System.Windows.Forms.Button
	Friend WithEvents txtFileName As System.Windows.Forms.TextBox
	Friend WithEvents treeDeposits As System.Windows.Forms.TreeView
	Friend WithEvents txtOutput As System.Windows.Forms.TextBox
	Friend WithEvents btnParse As System.Windows.Forms.Button
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents tbRawOutput As System.Windows.Forms.TabPage
	Friend WithEvents tbTreeView As System.Windows.Forms.TabPage
	'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(KioskLogParser))
		Me.btnOpen = New System.Windows.Forms.Button
		Me.txtFileName = New System.Windows.Forms.TextBox
		Me.txtOutput = New System.Windows.Forms.TextBox
		Me.btnParse = New System.Windows.Forms.Button
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.tbRawOutput = New System.Windows.Forms.TabPage
		Me.tbTreeView = New System.Windows.Forms.TabPage
		Me.treeDeposits = New System.Windows.Forms.TreeView
		Me.TabControl1.SuspendLayout()
		Me.tbRawOutput.SuspendLayout()
		Me.tbTreeView.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnOpen
		'
		Me.btnOpen.Location = New System.Drawing.Point(216, 16)
		Me.btnOpen.Name = "btnOpen"
		Me.btnOpen.Size = New System.Drawing.Size(56, 24)
		Me.btnOpen.TabIndex = 0
		Me.btnOpen.Text = "Open"
		'
		'txtFileName
		'
		Me.txtFileName.Location = New System.Drawing.Point(24, 16)
		Me.txtFileName.Name = "txtFileName"
		Me.txtFileName.Size = New System.Drawing.Size(176, 20)
		Me.txtFileName.TabIndex = 1
		Me.txtFileName.Text = ""
		'
		'txtOutput
		'
		Me.txtOutput.AcceptsReturn = True
		Me.txtOutput.AutoSize = False
		Me.txtOutput.Location = New System.Drawing.Point(0, 0)
		Me.txtOutput.Multiline = True
		Me.txtOutput.Name = "txtOutput"
		Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtOutput.Size = New System.Drawing.Size(272, 160)
		Me.txtOutput.TabIndex = 2
		Me.txtOutput.Text = ""
		'
		'btnParse
		'
		Me.btnParse.Location = New System.Drawing.Point(80, 40)
		Me.btnParse.Name = "btnParse"
		Me.btnParse.Size = New System.Drawing.Size(120, 32)
		Me.btnParse.TabIndex = 4
		Me.btnParse.Text = "Parse"
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.tbRawOutput)
		Me.TabControl1.Controls.Add(Me.tbTreeView)
		Me.TabControl1.Location = New System.Drawing.Point(8, 80)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(280, 192)
		Me.TabControl1.TabIndex = 5
		'
		'tbRawOutput
		'
		Me.tbRawOutput.Controls.Add(Me.txtOutput)
		Me.tbRawOutput.Location = New System.Drawing.Point(4, 22)
		Me.tbRawOutput.Name = "tbRawOutput"
		Me.tbRawOutput.Size = New System.Drawing.Size(272, 166)
		Me.tbRawOutput.TabIndex = 0
		Me.tbRawOutput.Text = "Raw"
		'
		'tbTreeView
		'
		Me.tbTreeView.Controls.Add(Me.treeDeposits)
		Me.tbTreeView.Location = New System.Drawing.Point(4, 22)
		Me.tbTreeView.Name = "tbTreeView"
		Me.tbTreeView.Size = New System.Drawing.Size(272, 166)
		Me.tbTreeView.TabIndex = 1
		Me.tbTreeView.Text = "TreeView"
		'
		'treeDeposits
		'
		Me.treeDeposits.ImageIndex = -1
		Me.treeDeposits.Location = New System.Drawing.Point(0, 0)
		Me.treeDeposits.Name = "treeDeposits"
		Me.treeDeposits.SelectedImageIndex = -1
		Me.treeDeposits.Size = New System.Drawing.Size(272, 168)
		Me.treeDeposits.TabIndex = 0
		'
		'KioskLogParser
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(292, 273)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.btnParse)
		Me.Controls.Add(Me.txtFileName)
		Me.Controls.Add(Me.btnOpen)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MaximumSize = New System.Drawing.Size(300, 300)
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(300, 300)
		Me.Name = "KioskLogParser"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.Text = "Kiosk Log Parser"
		Me.TabControl1.ResumeLayout(False)
		Me.tbRawOutput.ResumeLayout(False)
		Me.tbTreeView.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
