<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ButtonHexDatKonverter = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelHWVersion = New System.Windows.Forms.Label()
        Me.LabelSeriennummer = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelVerbundenesGerät = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonGerätSuchen = New System.Windows.Forms.Button()
        Me.TimerDelay = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBoxFW = New System.Windows.Forms.GroupBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ButtonFWUpdate = New System.Windows.Forms.Button()
        Me.LabelFWVersion = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonSchließen = New System.Windows.Forms.Button()
        Me.GroupBoxBB = New System.Windows.Forms.GroupBox()
        Me.ButtonBBNullen = New System.Windows.Forms.Button()
        Me.ButtonBBLesen = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonStringPlus = New System.Windows.Forms.Button()
        Me.ButtonObjektPlus = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.ButtonNeu = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonSchreiben = New System.Windows.Forms.Button()
        Me.ButtonLesen = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxFW.SuspendLayout()
        Me.GroupBoxBB.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonHexDatKonverter
        '
        Me.ButtonHexDatKonverter.Location = New System.Drawing.Point(250, 23)
        Me.ButtonHexDatKonverter.Name = "ButtonHexDatKonverter"
        Me.ButtonHexDatKonverter.Size = New System.Drawing.Size(147, 23)
        Me.ButtonHexDatKonverter.TabIndex = 7
        Me.ButtonHexDatKonverter.TabStop = False
        Me.ButtonHexDatKonverter.Text = "Hex => Dat Konverter"
        Me.ButtonHexDatKonverter.UseVisualStyleBackColor = True
        Me.ButtonHexDatKonverter.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SerialPort1
        '
        Me.SerialPort1.WriteTimeout = 1000
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelHWVersion)
        Me.GroupBox1.Controls.Add(Me.LabelSeriennummer)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.LabelVerbundenesGerät)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ButtonGerätSuchen)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(836, 137)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Gerät verbinden"
        '
        'LabelHWVersion
        '
        Me.LabelHWVersion.AutoSize = True
        Me.LabelHWVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHWVersion.Location = New System.Drawing.Point(120, 76)
        Me.LabelHWVersion.Name = "LabelHWVersion"
        Me.LabelHWVersion.Size = New System.Drawing.Size(19, 13)
        Me.LabelHWVersion.TabIndex = 13
        Me.LabelHWVersion.Text = "---"
        '
        'LabelSeriennummer
        '
        Me.LabelSeriennummer.AutoSize = True
        Me.LabelSeriennummer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSeriennummer.Location = New System.Drawing.Point(120, 49)
        Me.LabelSeriennummer.Name = "LabelSeriennummer"
        Me.LabelSeriennummer.Size = New System.Drawing.Size(19, 13)
        Me.LabelSeriennummer.TabIndex = 12
        Me.LabelSeriennummer.Text = "---"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "HW-Version:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Seriennummer:"
        '
        'LabelVerbundenesGerät
        '
        Me.LabelVerbundenesGerät.AutoSize = True
        Me.LabelVerbundenesGerät.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVerbundenesGerät.Location = New System.Drawing.Point(120, 23)
        Me.LabelVerbundenesGerät.Name = "LabelVerbundenesGerät"
        Me.LabelVerbundenesGerät.Size = New System.Drawing.Size(130, 13)
        Me.LabelVerbundenesGerät.TabIndex = 9
        Me.LabelVerbundenesGerät.Text = "kein Gerät verbunden"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "verbundenes Gerät:"
        '
        'ButtonGerätSuchen
        '
        Me.ButtonGerätSuchen.Location = New System.Drawing.Point(16, 106)
        Me.ButtonGerätSuchen.Name = "ButtonGerätSuchen"
        Me.ButtonGerätSuchen.Size = New System.Drawing.Size(120, 23)
        Me.ButtonGerätSuchen.TabIndex = 0
        Me.ButtonGerätSuchen.TabStop = False
        Me.ButtonGerätSuchen.Text = "Gerät suchen"
        Me.ButtonGerätSuchen.UseVisualStyleBackColor = True
        '
        'TimerDelay
        '
        '
        'GroupBoxFW
        '
        Me.GroupBoxFW.Controls.Add(Me.ProgressBar1)
        Me.GroupBoxFW.Controls.Add(Me.ButtonFWUpdate)
        Me.GroupBoxFW.Controls.Add(Me.LabelFWVersion)
        Me.GroupBoxFW.Controls.Add(Me.Label3)
        Me.GroupBoxFW.Controls.Add(Me.ButtonHexDatKonverter)
        Me.GroupBoxFW.Location = New System.Drawing.Point(433, 12)
        Me.GroupBoxFW.Name = "GroupBoxFW"
        Me.GroupBoxFW.Size = New System.Drawing.Size(415, 89)
        Me.GroupBoxFW.TabIndex = 8
        Me.GroupBoxFW.TabStop = False
        Me.GroupBoxFW.Text = "Firmware"
        Me.GroupBoxFW.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(150, 56)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(247, 23)
        Me.ProgressBar1.TabIndex = 13
        Me.ProgressBar1.Visible = False
        '
        'ButtonFWUpdate
        '
        Me.ButtonFWUpdate.Location = New System.Drawing.Point(16, 56)
        Me.ButtonFWUpdate.Name = "ButtonFWUpdate"
        Me.ButtonFWUpdate.Size = New System.Drawing.Size(120, 23)
        Me.ButtonFWUpdate.TabIndex = 8
        Me.ButtonFWUpdate.Text = "Firmware-Update"
        Me.ButtonFWUpdate.UseVisualStyleBackColor = True
        '
        'LabelFWVersion
        '
        Me.LabelFWVersion.AutoSize = True
        Me.LabelFWVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFWVersion.Location = New System.Drawing.Point(75, 28)
        Me.LabelFWVersion.Name = "LabelFWVersion"
        Me.LabelFWVersion.Size = New System.Drawing.Size(19, 13)
        Me.LabelFWVersion.TabIndex = 11
        Me.LabelFWVersion.Text = "---"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "FW-Version:"
        '
        'ButtonSchließen
        '
        Me.ButtonSchließen.Location = New System.Drawing.Point(773, 651)
        Me.ButtonSchließen.Name = "ButtonSchließen"
        Me.ButtonSchließen.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSchließen.TabIndex = 9
        Me.ButtonSchließen.Text = "Schließen"
        Me.ButtonSchließen.UseVisualStyleBackColor = True
        '
        'GroupBoxBB
        '
        Me.GroupBoxBB.Controls.Add(Me.ButtonBBNullen)
        Me.GroupBoxBB.Controls.Add(Me.ButtonBBLesen)
        Me.GroupBoxBB.Location = New System.Drawing.Point(434, 107)
        Me.GroupBoxBB.Name = "GroupBoxBB"
        Me.GroupBoxBB.Size = New System.Drawing.Size(414, 42)
        Me.GroupBoxBB.TabIndex = 10
        Me.GroupBoxBB.TabStop = False
        Me.GroupBoxBB.Text = "Blackbox"
        Me.GroupBoxBB.Visible = False
        '
        'ButtonBBNullen
        '
        Me.ButtonBBNullen.Location = New System.Drawing.Point(212, 13)
        Me.ButtonBBNullen.Name = "ButtonBBNullen"
        Me.ButtonBBNullen.Size = New System.Drawing.Size(112, 23)
        Me.ButtonBBNullen.TabIndex = 10
        Me.ButtonBBNullen.TabStop = False
        Me.ButtonBBNullen.Text = "Blackbox nullen"
        Me.ButtonBBNullen.UseVisualStyleBackColor = True
        '
        'ButtonBBLesen
        '
        Me.ButtonBBLesen.Location = New System.Drawing.Point(94, 13)
        Me.ButtonBBLesen.Name = "ButtonBBLesen"
        Me.ButtonBBLesen.Size = New System.Drawing.Size(112, 23)
        Me.ButtonBBLesen.TabIndex = 9
        Me.ButtonBBLesen.TabStop = False
        Me.ButtonBBLesen.Text = "Blackbox auslesen"
        Me.ButtonBBLesen.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonStringPlus)
        Me.GroupBox2.Controls.Add(Me.ButtonObjektPlus)
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Controls.Add(Me.ButtonExport)
        Me.GroupBox2.Controls.Add(Me.ButtonNeu)
        Me.GroupBox2.Controls.Add(Me.DataGridView1)
        Me.GroupBox2.Controls.Add(Me.ButtonSchreiben)
        Me.GroupBox2.Controls.Add(Me.ButtonLesen)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 155)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(836, 490)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Messdaten"
        '
        'ButtonStringPlus
        '
        Me.ButtonStringPlus.Location = New System.Drawing.Point(222, 19)
        Me.ButtonStringPlus.Name = "ButtonStringPlus"
        Me.ButtonStringPlus.Size = New System.Drawing.Size(99, 23)
        Me.ButtonStringPlus.TabIndex = 9
        Me.ButtonStringPlus.Text = "+ String"
        Me.ToolTip1.SetToolTip(Me.ButtonStringPlus, "neuen String hinzufügen")
        Me.ButtonStringPlus.UseVisualStyleBackColor = True
        '
        'ButtonObjektPlus
        '
        Me.ButtonObjektPlus.Location = New System.Drawing.Point(117, 19)
        Me.ButtonObjektPlus.Name = "ButtonObjektPlus"
        Me.ButtonObjektPlus.Size = New System.Drawing.Size(99, 23)
        Me.ButtonObjektPlus.TabIndex = 8
        Me.ButtonObjektPlus.Text = "+ Objekt"
        Me.ToolTip1.SetToolTip(Me.ButtonObjektPlus, "neues Objekt hinzufügen")
        Me.ButtonObjektPlus.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.ProgressBar2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(282, 221)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(283, 66)
        Me.Panel1.TabIndex = 7
        Me.Panel1.Visible = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(17, 28)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(247, 23)
        Me.ProgressBar2.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Label1"
        '
        'ButtonExport
        '
        Me.ButtonExport.Location = New System.Drawing.Point(724, 19)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(98, 23)
        Me.ButtonExport.TabIndex = 5
        Me.ButtonExport.Text = "exportieren"
        Me.ToolTip1.SetToolTip(Me.ButtonExport, "Messdaten exportieren")
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'ButtonNeu
        '
        Me.ButtonNeu.Location = New System.Drawing.Point(12, 19)
        Me.ButtonNeu.Name = "ButtonNeu"
        Me.ButtonNeu.Size = New System.Drawing.Size(99, 23)
        Me.ButtonNeu.TabIndex = 2
        Me.ButtonNeu.Text = "neu"
        Me.ToolTip1.SetToolTip(Me.ButtonNeu, "neue Messdaten erstellen")
        Me.ButtonNeu.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 48)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.Size = New System.Drawing.Size(810, 436)
        Me.DataGridView1.TabIndex = 6
        '
        'Column1
        '
        Me.Column1.FillWeight = 90.0!
        Me.Column1.HeaderText = "Objekt"
        Me.Column1.Name = "Column1"
        Me.Column1.ToolTipText = "Bezeichnung des Objektes"
        Me.Column1.Width = 90
        '
        'Column2
        '
        Me.Column2.FillWeight = 90.0!
        Me.Column2.HeaderText = "String"
        Me.Column2.Name = "Column2"
        Me.Column2.ToolTipText = "Bezeichnung des Strings"
        Me.Column2.Width = 90
        '
        'Column3
        '
        Me.Column3.FillWeight = 110.0!
        Me.Column3.HeaderText = "Datum / Uhrzeit"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.ToolTipText = "Datum und Uhrzeit der letzten Messung"
        Me.Column3.Width = 110
        '
        'Column4
        '
        Me.Column4.FillWeight = 50.0!
        Me.Column4.HeaderText = "Uoc"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.ToolTipText = "Leerlaufspannung"
        Me.Column4.Width = 50
        '
        'Column5
        '
        Me.Column5.FillWeight = 50.0!
        Me.Column5.HeaderText = "Isc"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.ToolTipText = "Kurzschlusstrom"
        Me.Column5.Width = 50
        '
        'Column6
        '
        Me.Column6.FillWeight = 50.0!
        Me.Column6.HeaderText = "Riso"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.ToolTipText = "Isolationswiderstand"
        Me.Column6.Width = 50
        '
        'Column7
        '
        Me.Column7.FillWeight = 50.0!
        Me.Column7.HeaderText = "Uiso"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.ToolTipText = "Isolationsprüfspannung"
        Me.Column7.Width = 50
        '
        'Column8
        '
        Me.Column8.FillWeight = 50.0!
        Me.Column8.HeaderText = "Ue"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.ToolTipText = "Erdschlusspannung"
        Me.Column8.Width = 50
        '
        'Column9
        '
        Me.Column9.FillWeight = 50.0!
        Me.Column9.HeaderText = "Rlow"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.ToolTipText = "Niederohmmessung / Leitungswiderstand"
        Me.Column9.Width = 50
        '
        'Column10
        '
        Me.Column10.FillWeight = 50.0!
        Me.Column10.HeaderText = "E"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.ToolTipText = "Lichtleistung"
        Me.Column10.Width = 50
        '
        'Column11
        '
        Me.Column11.FillWeight = 50.0!
        Me.Column11.HeaderText = "T"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.ToolTipText = "Temperatur"
        Me.Column11.Width = 50
        '
        'Column12
        '
        Me.Column12.FillWeight = 50.0!
        Me.Column12.HeaderText = "N"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.ToolTipText = "Neigungswinkel"
        Me.Column12.Width = 50
        '
        'Column13
        '
        Me.Column13.FillWeight = 50.0!
        Me.Column13.HeaderText = "Ib"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.ToolTipText = "Betriebsstrom"
        Me.Column13.Width = 50
        '
        'ButtonSchreiben
        '
        Me.ButtonSchreiben.Location = New System.Drawing.Point(620, 19)
        Me.ButtonSchreiben.Name = "ButtonSchreiben"
        Me.ButtonSchreiben.Size = New System.Drawing.Size(98, 23)
        Me.ButtonSchreiben.TabIndex = 4
        Me.ButtonSchreiben.Text = "schreiben"
        Me.ToolTip1.SetToolTip(Me.ButtonSchreiben, "Messdaten ins Gerät schreiben")
        Me.ButtonSchreiben.UseVisualStyleBackColor = True
        '
        'ButtonLesen
        '
        Me.ButtonLesen.Location = New System.Drawing.Point(515, 19)
        Me.ButtonLesen.Name = "ButtonLesen"
        Me.ButtonLesen.Size = New System.Drawing.Size(99, 23)
        Me.ButtonLesen.TabIndex = 3
        Me.ButtonLesen.Text = "lesen"
        Me.ToolTip1.SetToolTip(Me.ButtonLesen, "Messdaten vom Gerät lesen")
        Me.ButtonLesen.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(858, 679)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxBB)
        Me.Controls.Add(Me.ButtonSchließen)
        Me.Controls.Add(Me.GroupBoxFW)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxFW.ResumeLayout(False)
        Me.GroupBoxFW.PerformLayout()
        Me.GroupBoxBB.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonHexDatKonverter As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelVerbundenesGerät As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonGerätSuchen As System.Windows.Forms.Button
    Friend WithEvents TimerDelay As System.Windows.Forms.Timer
    Friend WithEvents GroupBoxFW As System.Windows.Forms.GroupBox
    Friend WithEvents LabelFWVersion As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelSeriennummer As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelHWVersion As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ButtonFWUpdate As System.Windows.Forms.Button
    Friend WithEvents ButtonSchließen As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBoxBB As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonBBNullen As System.Windows.Forms.Button
    Friend WithEvents ButtonBBLesen As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonSchreiben As System.Windows.Forms.Button
    Friend WithEvents ButtonLesen As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents ButtonNeu As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ButtonStringPlus As System.Windows.Forms.Button
    Friend WithEvents ButtonObjektPlus As System.Windows.Forms.Button

End Class
