<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formMain
	Inherits System.Windows.Forms.Form

	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer

	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  
	'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formMain))
        Me.lbMeasure = New System.Windows.Forms.Label()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnCom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnMeasureUnit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnUmAuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnUmMillimeters = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnUmInches = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.statusstrip = New System.Windows.Forms.StatusStrip()
        Me.stCom = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stBoard = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stUMSelected = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnRefreshCom = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.statusstrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbMeasure
        '
        Me.lbMeasure.BackColor = System.Drawing.Color.Black
        Me.lbMeasure.Font = New System.Drawing.Font("Microsoft Sans Serif", 72.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMeasure.ForeColor = System.Drawing.Color.Lime
        Me.lbMeasure.Location = New System.Drawing.Point(12, 37)
        Me.lbMeasure.Name = "lbMeasure"
        Me.lbMeasure.Size = New System.Drawing.Size(663, 114)
        Me.lbMeasure.TabIndex = 0
        Me.lbMeasure.Text = "not connected"
        Me.lbMeasure.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SerialPort1
        '
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnFile, Me.mnSettings, Me.mnAbout})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(692, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnFile
        '
        Me.mnFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnConnect, Me.mnExit})
        Me.mnFile.Name = "mnFile"
        Me.mnFile.Size = New System.Drawing.Size(37, 20)
        Me.mnFile.Text = "&File"
        '
        'mnConnect
        '
        Me.mnConnect.Name = "mnConnect"
        Me.mnConnect.Size = New System.Drawing.Size(152, 22)
        Me.mnConnect.Text = "&Connect"
        '
        'mnExit
        '
        Me.mnExit.Name = "mnExit"
        Me.mnExit.Size = New System.Drawing.Size(152, 22)
        Me.mnExit.Text = "&Exit"
        '
        'mnSettings
        '
        Me.mnSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnCom, Me.mnRefreshCom, Me.mnMeasureUnit})
        Me.mnSettings.Name = "mnSettings"
        Me.mnSettings.Size = New System.Drawing.Size(61, 20)
        Me.mnSettings.Text = "&Settings"
        '
        'mnCom
        '
        Me.mnCom.Name = "mnCom"
        Me.mnCom.Size = New System.Drawing.Size(160, 22)
        Me.mnCom.Text = "&Com port"
        '
        'mnMeasureUnit
        '
        Me.mnMeasureUnit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnUmAuto, Me.mnUmMillimeters, Me.mnUmInches})
        Me.mnMeasureUnit.Name = "mnMeasureUnit"
        Me.mnMeasureUnit.Size = New System.Drawing.Size(160, 22)
        Me.mnMeasureUnit.Text = "&Measure unit"
        '
        'mnUmAuto
        '
        Me.mnUmAuto.Checked = True
        Me.mnUmAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnUmAuto.Name = "mnUmAuto"
        Me.mnUmAuto.Size = New System.Drawing.Size(173, 22)
        Me.mnUmAuto.Text = "Auto (from gauge)"
        '
        'mnUmMillimeters
        '
        Me.mnUmMillimeters.Name = "mnUmMillimeters"
        Me.mnUmMillimeters.Size = New System.Drawing.Size(173, 22)
        Me.mnUmMillimeters.Text = "Millimeters"
        '
        'mnUmInches
        '
        Me.mnUmInches.Name = "mnUmInches"
        Me.mnUmInches.Size = New System.Drawing.Size(173, 22)
        Me.mnUmInches.Text = "Inches"
        '
        'mnAbout
        '
        Me.mnAbout.Name = "mnAbout"
        Me.mnAbout.Size = New System.Drawing.Size(52, 20)
        Me.mnAbout.Text = "&About"
        '
        'statusstrip
        '
        Me.statusstrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stCom, Me.stBoard, Me.stUMSelected})
        Me.statusstrip.Location = New System.Drawing.Point(0, 164)
        Me.statusstrip.Name = "statusstrip"
        Me.statusstrip.Size = New System.Drawing.Size(692, 24)
        Me.statusstrip.TabIndex = 5
        Me.statusstrip.Text = "StatusStrip1"
        '
        'stCom
        '
        Me.stCom.Name = "stCom"
        Me.stCom.Size = New System.Drawing.Size(35, 19)
        Me.stCom.Text = "COM"
        Me.stCom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stBoard
        '
        Me.stBoard.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.stBoard.Name = "stBoard"
        Me.stBoard.Size = New System.Drawing.Size(20, 19)
        Me.stBoard.Text = "..."
        '
        'stUMSelected
        '
        Me.stUMSelected.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.stUMSelected.Name = "stUMSelected"
        Me.stUMSelected.Size = New System.Drawing.Size(125, 19)
        Me.stUMSelected.Text = "ToolStripStatusLabel1"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'mnRefreshCom
        '
        Me.mnRefreshCom.Name = "mnRefreshCom"
        Me.mnRefreshCom.Size = New System.Drawing.Size(160, 22)
        Me.mnRefreshCom.Text = "Refresh Com list"
        '
        'formMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 188)
        Me.Controls.Add(Me.statusstrip)
        Me.Controls.Add(Me.lbMeasure)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "formMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "..."
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.statusstrip.ResumeLayout(False)
        Me.statusstrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents lbMeasure As System.Windows.Forms.Label
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnCom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnMeasureUnit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnUmMillimeters As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnUmInches As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnUmAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusstrip As System.Windows.Forms.StatusStrip
    Friend WithEvents stCom As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents stBoard As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stUMSelected As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnRefreshCom As System.Windows.Forms.ToolStripMenuItem

End Class
