Partial Class Form1
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If (components IsNot Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents lbActionsCaption As System.Windows.Forms.Label
	Friend WithEvents mainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents panel1 As System.Windows.Forms.Panel
	Friend WithEvents label1 As System.Windows.Forms.Label
	Friend WithEvents statusBar As System.Windows.Forms.StatusBar
	Friend WithEvents btnExecute As System.Windows.Forms.Button
	Friend WithEvents dataTable1 As System.Data.DataTable
	Friend WithEvents output As System.Windows.Forms.TabControl
	Friend WithEvents outputProvider As System.Windows.Forms.TabPage
	Friend WithEvents dataGrid1 As System.Windows.Forms.DataGrid
	Friend WithEvents outputDDA As System.Windows.Forms.TabPage
	Friend WithEvents listDDA As System.Windows.Forms.ListBox
	Friend WithEvents saveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents lbOutput As System.Windows.Forms.Label
	Friend WithEvents openFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents dataSet1 As System.Data.DataSet
	Friend WithEvents actions As System.Windows.Forms.TabControl
	Friend WithEvents tabProvider As System.Windows.Forms.TabPage
	Friend WithEvents actionsProvider As System.Windows.Forms.ListBox
	Friend WithEvents tabDDA As System.Windows.Forms.TabPage
	Friend WithEvents actionsDDA As System.Windows.Forms.ListBox

#Region "Windows Form Designer generated code"
	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.lbActionsCaption = New System.Windows.Forms.Label()
		Me.mainMenu1 = New System.Windows.Forms.MainMenu()
		Me.panel1 = New System.Windows.Forms.Panel()
		Me.label1 = New System.Windows.Forms.Label()
		Me.statusBar = New System.Windows.Forms.StatusBar()
		Me.btnExecute = New System.Windows.Forms.Button()
		Me.dataTable1 = New System.Data.DataTable()
		Me.output = New System.Windows.Forms.TabControl()
		Me.outputProvider = New System.Windows.Forms.TabPage()
		Me.dataGrid1 = New System.Windows.Forms.DataGrid()
		Me.outputDDA = New System.Windows.Forms.TabPage()
		Me.listDDA = New System.Windows.Forms.ListBox()
		Me.saveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
		Me.lbOutput = New System.Windows.Forms.Label()
		Me.openFileDialog1 = New System.Windows.Forms.OpenFileDialog()
		Me.dataSet1 = New System.Data.DataSet()
		Me.actions = New System.Windows.Forms.TabControl()
		Me.tabProvider = New System.Windows.Forms.TabPage()
		Me.actionsProvider = New System.Windows.Forms.ListBox()
		Me.tabDDA = New System.Windows.Forms.TabPage()
		Me.actionsDDA = New System.Windows.Forms.ListBox()
		Me.panel1.SuspendLayout()
		CType(Me.dataTable1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.output.SuspendLayout()
		Me.outputProvider.SuspendLayout()
		CType(Me.dataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.outputDDA.SuspendLayout()
		CType(Me.dataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.actions.SuspendLayout()
		Me.tabProvider.SuspendLayout()
		Me.tabDDA.SuspendLayout()
		Me.SuspendLayout()
		'
		'lbActionsCaption
		'
		Me.lbActionsCaption.AutoSize = True
		Me.lbActionsCaption.Location = New System.Drawing.Point(8, 56)
		Me.lbActionsCaption.Name = "lbActionsCaption"
		Me.lbActionsCaption.Size = New System.Drawing.Size(226, 16)
		Me.lbActionsCaption.TabIndex = 12
		Me.lbActionsCaption.Text = "Select action to perform, then press Execute"
		'
		'panel1
		'
		Me.panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.panel1.BackColor = System.Drawing.Color.White
		Me.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.panel1.Controls.Add(Me.label1)
		Me.panel1.Location = New System.Drawing.Point(0, 0)
		Me.panel1.Name = "panel1"
		Me.panel1.Size = New System.Drawing.Size(752, 40)
		Me.panel1.TabIndex = 14
		'
		'label1
		'
		Me.label1.AutoSize = True
		Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label1.Location = New System.Drawing.Point(8, 8)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(561, 18)
		Me.label1.TabIndex = 6
		Me.label1.Text = "Apollo is the #1 Xbase database engine for managing Clipper and FoxPro .DBF data " & _
			"files"
		'
		'statusBar
		'
		Me.statusBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.statusBar.Location = New System.Drawing.Point(0, 480)
		Me.statusBar.Name = "statusBar"
		Me.statusBar.Size = New System.Drawing.Size(752, 22)
		Me.statusBar.TabIndex = 13
		Me.statusBar.Text = "Apollo demo application"
		'
		'btnExecute
		'
		Me.btnExecute.Location = New System.Drawing.Point(248, 48)
		Me.btnExecute.Name = "btnExecute"
		Me.btnExecute.TabIndex = 11
		Me.btnExecute.Text = "Execute"
		'
		'dataTable1
		'
		Me.dataTable1.Locale = New System.Globalization.CultureInfo("")
		Me.dataTable1.TableName = "Table1"
		'
		'output
		'
		Me.output.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.output.Controls.Add(Me.outputProvider)
		Me.output.Controls.Add(Me.outputDDA)
		Me.output.Location = New System.Drawing.Point(344, 88)
		Me.output.Name = "output"
		Me.output.SelectedIndex = 0
		Me.output.Size = New System.Drawing.Size(392, 368)
		Me.output.TabIndex = 17
		'
		'outputProvider
		'
		Me.outputProvider.Controls.Add(Me.dataGrid1)
		Me.outputProvider.Location = New System.Drawing.Point(4, 22)
		Me.outputProvider.Name = "outputProvider"
		Me.outputProvider.Size = New System.Drawing.Size(384, 342)
		Me.outputProvider.TabIndex = 0
		Me.outputProvider.Text = "ADO.NET Provider"
		'
		'dataGrid1
		'
		Me.dataGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.dataGrid1.DataMember = ""
		Me.dataGrid1.DataSource = Me.dataTable1
		Me.dataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.dataGrid1.Location = New System.Drawing.Point(8, 8)
		Me.dataGrid1.Name = "dataGrid1"
		Me.dataGrid1.Size = New System.Drawing.Size(368, 328)
		Me.dataGrid1.TabIndex = 10
		'
		'outputDDA
		'
		Me.outputDDA.Controls.Add(Me.listDDA)
		Me.outputDDA.Location = New System.Drawing.Point(4, 22)
		Me.outputDDA.Name = "outputDDA"
		Me.outputDDA.Size = New System.Drawing.Size(384, 342)
		Me.outputDDA.TabIndex = 1
		Me.outputDDA.Text = "DDA Objects"
		Me.outputDDA.Visible = False
		'
		'listDDA
		'
		Me.listDDA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.listDDA.Location = New System.Drawing.Point(8, 8)
		Me.listDDA.Name = "listDDA"
		Me.listDDA.Size = New System.Drawing.Size(360, 316)
		Me.listDDA.TabIndex = 8
		'
		'saveFileDialog1
		'
		Me.saveFileDialog1.DefaultExt = "xml"
		Me.saveFileDialog1.Filter = "XML files (*.xml)|*.xml"
		'
		'lbOutput
		'
		Me.lbOutput.AutoSize = True
		Me.lbOutput.Location = New System.Drawing.Point(345, 56)
		Me.lbOutput.Name = "lbOutput"
		Me.lbOutput.Size = New System.Drawing.Size(38, 16)
		Me.lbOutput.TabIndex = 16
		Me.lbOutput.Text = "Output"
		'
		'openFileDialog1
		'
		Me.openFileDialog1.DefaultExt = "xml"
		Me.openFileDialog1.Filter = "XML files (*.xml)|*.xml"
		'
		'dataSet1
		'
		Me.dataSet1.DataSetName = "NewDataSet"
		Me.dataSet1.Locale = New System.Globalization.CultureInfo("")
		Me.dataSet1.Tables.AddRange(New System.Data.DataTable() {Me.dataTable1})
		'
		'actions
		'
		Me.actions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.actions.Controls.Add(Me.tabProvider)
		Me.actions.Controls.Add(Me.tabDDA)
		Me.actions.Location = New System.Drawing.Point(8, 88)
		Me.actions.Name = "actions"
		Me.actions.SelectedIndex = 0
		Me.actions.Size = New System.Drawing.Size(320, 368)
		Me.actions.TabIndex = 15
		'
		'tabProvider
		'
		Me.tabProvider.Controls.Add(Me.actionsProvider)
		Me.tabProvider.Location = New System.Drawing.Point(4, 22)
		Me.tabProvider.Name = "tabProvider"
		Me.tabProvider.Size = New System.Drawing.Size(312, 342)
		Me.tabProvider.TabIndex = 0
		Me.tabProvider.Text = "ADO.NET Provider"
		'
		'actionsProvider
		'
		Me.actionsProvider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.actionsProvider.Items.AddRange(New Object() {"Add 1,000 rows to table and fill DataSet", "Select all rows from table where price < 200 and fill DataSet", "Delete all rows from table where price < 200 and fill DataSet", "Delete all rows from table and fill DataSet"})
		Me.actionsProvider.Location = New System.Drawing.Point(8, 8)
		Me.actionsProvider.Name = "actionsProvider"
		Me.actionsProvider.Size = New System.Drawing.Size(296, 316)
		Me.actionsProvider.TabIndex = 1
		'
		'tabDDA
		'
		Me.tabDDA.Controls.Add(Me.actionsDDA)
		Me.tabDDA.Location = New System.Drawing.Point(4, 22)
		Me.tabDDA.Name = "tabDDA"
		Me.tabDDA.Size = New System.Drawing.Size(312, 342)
		Me.tabDDA.TabIndex = 1
		Me.tabDDA.Text = "DDA Objects"
		Me.tabDDA.Visible = False
		'
		'actionsDDA
		'
		Me.actionsDDA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.actionsDDA.Items.AddRange(New Object() {"Create a database with 2 tables: Customer and Orders", "Add 6,000 records to each table", "Display Master/Detail records using SetScope()", "Display Master/Detail records using SetFilter()", "Update all records in each table", "Find row", "Delete random rows in each table", "Add BLOB data to row", "Update BLOB data", "Encrypt a database"})
		Me.actionsDDA.Location = New System.Drawing.Point(8, 8)
		Me.actionsDDA.Name = "actionsDDA"
		Me.actionsDDA.Size = New System.Drawing.Size(296, 316)
		Me.actionsDDA.TabIndex = 2
		'
		'Form1
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(752, 502)
		Me.Controls.Add(Me.output)
		Me.Controls.Add(Me.lbOutput)
		Me.Controls.Add(Me.actions)
		Me.Controls.Add(Me.lbActionsCaption)
		Me.Controls.Add(Me.panel1)
		Me.Controls.Add(Me.statusBar)
		Me.Controls.Add(Me.btnExecute)
		Me.Menu = Me.mainMenu1
		Me.Name = "Form1"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Apollo VB.Net Demo"
		Me.panel1.ResumeLayout(False)
		CType(Me.dataTable1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.output.ResumeLayout(False)
		Me.outputProvider.ResumeLayout(False)
		CType(Me.dataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.outputDDA.ResumeLayout(False)
		CType(Me.dataSet1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.actions.ResumeLayout(False)
		Me.tabProvider.ResumeLayout(False)
		Me.tabDDA.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region

End Class
