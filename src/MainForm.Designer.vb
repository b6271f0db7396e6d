Partial Class MainForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Designer variable used to keep track of non-visual components.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	
	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
		Me.panel1 = New System.Windows.Forms.Panel()
		Me.button1 = New System.Windows.Forms.Button()
		Me.textBox1 = New System.Windows.Forms.TextBox()
		Me.radioButton3 = New System.Windows.Forms.RadioButton()
		Me.radioButton1 = New System.Windows.Forms.RadioButton()
		Me.menuStrip1 = New System.Windows.Forms.MenuStrip()
		Me.toolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
		Me.toolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
		Me.toolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
		Me.toolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
		Me.radioButton2 = New System.Windows.Forms.RadioButton()
		Me.toolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
		Me.panel1.SuspendLayout
		Me.menuStrip1.SuspendLayout
		Me.SuspendLayout
		'
		'panel1
		'
		Me.panel1.Controls.Add(Me.button1)
		Me.panel1.Controls.Add(Me.textBox1)
		Me.panel1.Controls.Add(Me.radioButton3)
		Me.panel1.Controls.Add(Me.radioButton1)
		Me.panel1.Controls.Add(Me.menuStrip1)
		Me.panel1.Location = New System.Drawing.Point(0, 1)
		Me.panel1.Name = "panel1"
		Me.panel1.Size = New System.Drawing.Size(419, 121)
		Me.panel1.TabIndex = 0
		'
		'button1
		'
		Me.button1.Location = New System.Drawing.Point(334, 92)
		Me.button1.Name = "button1"
		Me.button1.Size = New System.Drawing.Size(75, 23)
		Me.button1.TabIndex = 4
		Me.button1.Text = "Select"
		Me.button1.UseVisualStyleBackColor = true
		AddHandler Me.button1.Click, AddressOf Me.Button1Click
		'
		'textBox1
		'
		Me.textBox1.Enabled = false
		Me.textBox1.Location = New System.Drawing.Point(35, 92)
		Me.textBox1.Name = "textBox1"
		Me.textBox1.Size = New System.Drawing.Size(292, 22)
		Me.textBox1.TabIndex = 3
		'
		'radioButton3
		'
		Me.radioButton3.Location = New System.Drawing.Point(12, 61)
		Me.radioButton3.Name = "radioButton3"
		Me.radioButton3.Size = New System.Drawing.Size(176, 24)
		Me.radioButton3.TabIndex = 2
		Me.radioButton3.Text = "Auto Save in Location"
		Me.radioButton3.UseVisualStyleBackColor = true
		AddHandler Me.radioButton3.CheckedChanged, AddressOf Me.RadioButton3CheckedChanged
		'
		'radioButton1
		'
		Me.radioButton1.Checked = true
		Me.radioButton1.Location = New System.Drawing.Point(12, 31)
		Me.radioButton1.Name = "radioButton1"
		Me.radioButton1.Size = New System.Drawing.Size(104, 24)
		Me.radioButton1.TabIndex = 0
		Me.radioButton1.TabStop = true
		Me.radioButton1.Text = "Open"
		Me.radioButton1.UseVisualStyleBackColor = true
		AddHandler Me.radioButton1.CheckedChanged, AddressOf Me.RadioButton1CheckedChanged
		'
		'menuStrip1
		'
		Me.menuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripMenuItem1, Me.toolStripMenuItem2, Me.toolStripMenuItem5})
		Me.menuStrip1.Location = New System.Drawing.Point(0, 0)
		Me.menuStrip1.Name = "menuStrip1"
		Me.menuStrip1.Size = New System.Drawing.Size(419, 28)
		Me.menuStrip1.TabIndex = 5
		Me.menuStrip1.Text = "menuStrip1"
		'
		'toolStripMenuItem1
		'
		Me.toolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripMenuItem3})
		Me.toolStripMenuItem1.Name = "toolStripMenuItem1"
		Me.toolStripMenuItem1.Size = New System.Drawing.Size(44, 24)
		Me.toolStripMenuItem1.Text = "&File"
		AddHandler Me.toolStripMenuItem1.Click, AddressOf Me.ToolStripMenuItem1Click
		'
		'toolStripMenuItem3
		'
		Me.toolStripMenuItem3.Name = "toolStripMenuItem3"
		Me.toolStripMenuItem3.Size = New System.Drawing.Size(102, 24)
		Me.toolStripMenuItem3.Text = "E&xit"
		AddHandler Me.toolStripMenuItem3.Click, AddressOf Me.ToolStripMenuItem3Click
		'
		'toolStripMenuItem2
		'
		Me.toolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripMenuItem4})
		Me.toolStripMenuItem2.Name = "toolStripMenuItem2"
		Me.toolStripMenuItem2.Size = New System.Drawing.Size(74, 24)
		Me.toolStripMenuItem2.Text = "&Settings"
		'
		'toolStripMenuItem4
		'
		Me.toolStripMenuItem4.Name = "toolStripMenuItem4"
		Me.toolStripMenuItem4.Size = New System.Drawing.Size(171, 24)
		Me.toolStripMenuItem4.Text = "Display &Name"
		AddHandler Me.toolStripMenuItem4.Click, AddressOf Me.ToolStripMenuItem4Click
		'
		'radioButton2
		'
		Me.radioButton2.Location = New System.Drawing.Point(-58, 12)
		Me.radioButton2.Name = "radioButton2"
		Me.radioButton2.Size = New System.Drawing.Size(61, 24)
		Me.radioButton2.TabIndex = 1
		Me.radioButton2.Text = "Prompt To Save"
		Me.radioButton2.UseVisualStyleBackColor = true
		Me.radioButton2.Visible = false
		AddHandler Me.radioButton2.CheckedChanged, AddressOf Me.RadioButton2CheckedChanged
		'
		'toolStripMenuItem5
		'
		Me.toolStripMenuItem5.Name = "toolStripMenuItem5"
		Me.toolStripMenuItem5.Size = New System.Drawing.Size(53, 24)
		Me.toolStripMenuItem5.Text = "&Help"
		AddHandler Me.toolStripMenuItem5.Click, AddressOf Me.ToolStripMenuItem5Click
		'
		'MainForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 16!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(419, 123)
		Me.Controls.Add(Me.panel1)
		Me.Controls.Add(Me.radioButton2)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.MainMenuStrip = Me.menuStrip1
		Me.Name = "MainForm"
		Me.Text = "SendToPC Server"
		AddHandler FormClosing, AddressOf Me.MainFormFormClosing
		Me.panel1.ResumeLayout(false)
		Me.panel1.PerformLayout
		Me.menuStrip1.ResumeLayout(false)
		Me.menuStrip1.PerformLayout
		Me.ResumeLayout(false)
	End Sub
	Private toolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
	Private toolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
	Private toolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
	Private toolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
	Private toolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
	Private menuStrip1 As System.Windows.Forms.MenuStrip
	Private button1 As System.Windows.Forms.Button
	Private textBox1 As System.Windows.Forms.TextBox
	Private radioButton1 As System.Windows.Forms.RadioButton
	Private radioButton2 As System.Windows.Forms.RadioButton
	Private radioButton3 As System.Windows.Forms.RadioButton
	Private panel1 As System.Windows.Forms.Panel
End Class
