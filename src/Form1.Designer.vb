<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
	Inherits System.Windows.Forms.Form

	'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
		Me.btn_Start = New System.Windows.Forms.Button()
		Me.lbl_Version = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.cmb_Ports = New System.Windows.Forms.ComboBox()
		Me.DB_Massstab = New System.Windows.Forms.ComboBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.btn_Stop = New System.Windows.Forms.Button()
		Me.Checkbox_mph = New System.Windows.Forms.CheckBox()
		Me.Anzeige = New System.Windows.Forms.Label()
		Me.Checkbox_Auto_Clipboard = New System.Windows.Forms.CheckBox()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.Button2 = New System.Windows.Forms.Button()
		Me.Button1 = New System.Windows.Forms.Button()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'btn_Start
		'
		Me.btn_Start.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_Start.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(33, Byte), Integer))
		Me.btn_Start.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btn_Start.ForeColor = System.Drawing.SystemColors.ButtonHighlight
		Me.btn_Start.Location = New System.Drawing.Point(540, 275)
		Me.btn_Start.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btn_Start.Name = "btn_Start"
		Me.btn_Start.Size = New System.Drawing.Size(150, 42)
		Me.btn_Start.TabIndex = 3
		Me.btn_Start.Text = "Start"
		Me.btn_Start.UseVisualStyleBackColor = False
		'
		'lbl_Version
		'
		Me.lbl_Version.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lbl_Version.AutoSize = True
		Me.lbl_Version.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl_Version.ForeColor = System.Drawing.Color.Blue
		Me.lbl_Version.Location = New System.Drawing.Point(536, 57)
		Me.lbl_Version.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lbl_Version.Name = "lbl_Version"
		Me.lbl_Version.Size = New System.Drawing.Size(154, 20)
		Me.lbl_Version.TabIndex = 16
		Me.lbl_Version.Text = "Software Version"
		'
		'Label1
		'
		Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.Blue
		Me.Label1.Location = New System.Drawing.Point(536, 120)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(51, 20)
		Me.Label1.TabIndex = 18
		Me.Label1.Text = "Port:"
		'
		'cmb_Ports
		'
		Me.cmb_Ports.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmb_Ports.FormattingEnabled = True
		Me.cmb_Ports.Location = New System.Drawing.Point(589, 112)
		Me.cmb_Ports.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmb_Ports.Name = "cmb_Ports"
		Me.cmb_Ports.Size = New System.Drawing.Size(96, 28)
		Me.cmb_Ports.TabIndex = 19
		'
		'DB_Massstab
		'
		Me.DB_Massstab.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.DB_Massstab.FormattingEnabled = True
		Me.DB_Massstab.Items.AddRange(New Object() {"H0        (1:87)", "TT         (1:120)", "N          (1:160)", "Spur 0  (1:45)", "Spur 1  (1:32)", "LGB      (1:22,5)", "00        (1:76,2)"})
		Me.DB_Massstab.Location = New System.Drawing.Point(461, 215)
		Me.DB_Massstab.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.DB_Massstab.Name = "DB_Massstab"
		Me.DB_Massstab.Size = New System.Drawing.Size(219, 30)
		Me.DB_Massstab.TabIndex = 22
		Me.DB_Massstab.Text = "H0        (1:87)"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(488, 188)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(167, 22)
		Me.Label3.TabIndex = 23
		Me.Label3.Text = "Modell Mass-Stab"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Verdana", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(10, 8)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(487, 67)
		Me.Label4.TabIndex = 25
		Me.Label4.Text = "Speed-Cat PLUS"
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(402, 381)
		Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(284, 140)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox1.TabIndex = 27
		Me.PictureBox1.TabStop = False
		'
		'btn_Stop
		'
		Me.btn_Stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_Stop.BackColor = System.Drawing.Color.Silver
		Me.btn_Stop.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btn_Stop.Location = New System.Drawing.Point(540, 325)
		Me.btn_Stop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.btn_Stop.Name = "btn_Stop"
		Me.btn_Stop.Size = New System.Drawing.Size(150, 42)
		Me.btn_Stop.TabIndex = 8
		Me.btn_Stop.Text = "Stop"
		Me.btn_Stop.UseVisualStyleBackColor = False
		'
		'Checkbox_mph
		'
		Me.Checkbox_mph.AutoSize = True
		Me.Checkbox_mph.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Checkbox_mph.Location = New System.Drawing.Point(107, 488)
		Me.Checkbox_mph.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.Checkbox_mph.Name = "Checkbox_mph"
		Me.Checkbox_mph.Size = New System.Drawing.Size(193, 33)
		Me.Checkbox_mph.TabIndex = 29
		Me.Checkbox_mph.Text = "Miles per hour"
		Me.Checkbox_mph.UseVisualStyleBackColor = True
		'
		'Anzeige
		'
		Me.Anzeige.AutoSize = True
		Me.Anzeige.Font = New System.Drawing.Font("Verdana", 99.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Anzeige.Location = New System.Drawing.Point(22, 198)
		Me.Anzeige.Name = "Anzeige"
		Me.Anzeige.Size = New System.Drawing.Size(226, 239)
		Me.Anzeige.TabIndex = 30
		Me.Anzeige.Text = "0"
		Me.Anzeige.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Checkbox_Auto_Clipboard
		'
		Me.Checkbox_Auto_Clipboard.AutoSize = True
		Me.Checkbox_Auto_Clipboard.Checked = True
		Me.Checkbox_Auto_Clipboard.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Checkbox_Auto_Clipboard.Location = New System.Drawing.Point(45, 41)
		Me.Checkbox_Auto_Clipboard.Name = "Checkbox_Auto_Clipboard"
		Me.Checkbox_Auto_Clipboard.Size = New System.Drawing.Size(395, 24)
		Me.Checkbox_Auto_Clipboard.TabIndex = 31
		Me.Checkbox_Auto_Clipboard.Text = "Daten automatisch in die Zwischenablage kopieren"
		Me.Checkbox_Auto_Clipboard.UseVisualStyleBackColor = True
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Button2)
		Me.GroupBox1.Controls.Add(Me.Button1)
		Me.GroupBox1.Controls.Add(Me.Checkbox_Auto_Clipboard)
		Me.GroupBox1.Location = New System.Drawing.Point(48, 591)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(590, 188)
		Me.GroupBox1.TabIndex = 32
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "nur relevant für TrainController"
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(29, 130)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(528, 33)
		Me.Button2.TabIndex = 33
		Me.Button2.Text = "Durchschnitt der letzten 5 Sekunden in die Zwischenablage schreiben"
		Me.Button2.UseVisualStyleBackColor = True
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(29, 92)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(384, 32)
		Me.Button1.TabIndex = 32
		Me.Button1.Text = "Aktuellen Wert in die Zwischenablage schreiben"
		Me.Button1.UseVisualStyleBackColor = True
		'
		'Form1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(711, 807)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.Anzeige)
		Me.Controls.Add(Me.Checkbox_mph)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.DB_Massstab)
		Me.Controls.Add(Me.cmb_Ports)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.lbl_Version)
		Me.Controls.Add(Me.btn_Stop)
		Me.Controls.Add(Me.btn_Start)
		Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.Name = "Form1"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Speed-Cat PLUS - ALMENIX-Alverio"
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents btn_Start As System.Windows.Forms.Button
	Friend WithEvents lbl_Version As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents cmb_Ports As System.Windows.Forms.ComboBox
	Friend WithEvents DB_Massstab As System.Windows.Forms.ComboBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents btn_Stop As System.Windows.Forms.Button
	Friend WithEvents Checkbox_mph As System.Windows.Forms.CheckBox
	Friend WithEvents Anzeige As System.Windows.Forms.Label
	Friend WithEvents Checkbox_Auto_Clipboard As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
