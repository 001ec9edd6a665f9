<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGOMOKU
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Ltext As System.Windows.Forms.Label
	Public WithEvents Kurs As System.Windows.Forms.PictureBox
	Public WithEvents Lprog As System.Windows.Forms.Label
	Public WithEvents Lplay As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGOMOKU))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Ltext = New System.Windows.Forms.Label
		Me.Kurs = New System.Windows.Forms.PictureBox
		Me.Lprog = New System.Windows.Forms.Label
		Me.Lplay = New System.Windows.Forms.Label
		Me.pbPOLE = New System.Windows.Forms.PictureBox
		CType(Me.Kurs, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pbPOLE, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Ltext
		'
		Me.Ltext.BackColor = System.Drawing.Color.Black
		Me.Ltext.Cursor = System.Windows.Forms.Cursors.Default
		Me.Ltext.ForeColor = System.Drawing.Color.White
		Me.Ltext.Location = New System.Drawing.Point(349, 16)
		Me.Ltext.Name = "Ltext"
		Me.Ltext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ltext.Size = New System.Drawing.Size(264, 320)
		Me.Ltext.TabIndex = 2
		'
		'Kurs
		'
		Me.Kurs.BackColor = System.Drawing.Color.Transparent
		Me.Kurs.Cursor = System.Windows.Forms.Cursors.Default
		Me.Kurs.Image = CType(resources.GetObject("Kurs.Image"), System.Drawing.Image)
		Me.Kurs.Location = New System.Drawing.Point(27, 368)
		Me.Kurs.Name = "Kurs"
		Me.Kurs.Size = New System.Drawing.Size(15, 15)
		Me.Kurs.TabIndex = 3
		Me.Kurs.TabStop = False
		Me.Kurs.Visible = False
		'
		'Lprog
		'
		Me.Lprog.BackColor = System.Drawing.Color.Black
		Me.Lprog.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lprog.ForeColor = System.Drawing.Color.White
		Me.Lprog.Location = New System.Drawing.Point(408, 348)
		Me.Lprog.Name = "Lprog"
		Me.Lprog.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lprog.Size = New System.Drawing.Size(33, 25)
		Me.Lprog.TabIndex = 1
		Me.Lprog.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Lprog.Visible = False
		'
		'Lplay
		'
		Me.Lplay.BackColor = System.Drawing.Color.Black
		Me.Lplay.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lplay.ForeColor = System.Drawing.Color.White
		Me.Lplay.Location = New System.Drawing.Point(496, 348)
		Me.Lplay.Name = "Lplay"
		Me.Lplay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lplay.Size = New System.Drawing.Size(33, 25)
		Me.Lplay.TabIndex = 0
		Me.Lplay.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Lplay.Visible = False
		'
		'pbPOLE
		'
		Me.pbPOLE.Location = New System.Drawing.Point(24, 24)
		Me.pbPOLE.Name = "pbPOLE"
		Me.pbPOLE.Size = New System.Drawing.Size(305, 305)
		Me.pbPOLE.TabIndex = 4
		Me.pbPOLE.TabStop = False
		'
		'frmGOMOKU
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.Black
		Me.ClientSize = New System.Drawing.Size(632, 473)
		Me.Controls.Add(Me.pbPOLE)
		Me.Controls.Add(Ltext)
		Me.Controls.Add(Kurs)
		Me.Controls.Add(Lprog)
		Me.Controls.Add(Lplay)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(81, 91)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmGOMOKU"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "TURBO-GOMOKU"
		CType(Me.Kurs, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pbPOLE, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents pbPOLE As System.Windows.Forms.PictureBox
#End Region
End Class
