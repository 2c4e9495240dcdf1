<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBlackbox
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
        Me.GroupBoxZähler = New System.Windows.Forms.GroupBox()
        Me.DataGridViewZähler = New System.Windows.Forms.DataGridView()
        Me.ColumnFehler = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAnzahl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBoxProtokoll = New System.Windows.Forms.GroupBox()
        Me.DataGridViewProtokoll = New System.Windows.Forms.DataGridView()
        Me.ColumnNr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnU1sVor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnStrom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnU1sNach = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnU2sNach = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnU3sNach = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonSchließen = New System.Windows.Forms.Button()
        Me.GroupBoxZähler.SuspendLayout()
        CType(Me.DataGridViewZähler, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxProtokoll.SuspendLayout()
        CType(Me.DataGridViewProtokoll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBoxZähler
        '
        Me.GroupBoxZähler.Controls.Add(Me.DataGridViewZähler)
        Me.GroupBoxZähler.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxZähler.Name = "GroupBoxZähler"
        Me.GroupBoxZähler.Size = New System.Drawing.Size(260, 535)
        Me.GroupBoxZähler.TabIndex = 0
        Me.GroupBoxZähler.TabStop = False
        Me.GroupBoxZähler.Text = "Fehlerzähler"
        '
        'DataGridViewZähler
        '
        Me.DataGridViewZähler.AllowUserToAddRows = False
        Me.DataGridViewZähler.AllowUserToDeleteRows = False
        Me.DataGridViewZähler.AllowUserToResizeRows = False
        Me.DataGridViewZähler.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewZähler.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnFehler, Me.ColumnAnzahl})
        Me.DataGridViewZähler.Location = New System.Drawing.Point(12, 19)
        Me.DataGridViewZähler.Name = "DataGridViewZähler"
        Me.DataGridViewZähler.ReadOnly = True
        Me.DataGridViewZähler.RowHeadersVisible = False
        Me.DataGridViewZähler.Size = New System.Drawing.Size(236, 505)
        Me.DataGridViewZähler.TabIndex = 0
        '
        'ColumnFehler
        '
        Me.ColumnFehler.HeaderText = "Fehler"
        Me.ColumnFehler.Name = "ColumnFehler"
        Me.ColumnFehler.Width = 175
        '
        'ColumnAnzahl
        '
        Me.ColumnAnzahl.HeaderText = "Anzahl"
        Me.ColumnAnzahl.Name = "ColumnAnzahl"
        Me.ColumnAnzahl.Width = 50
        '
        'GroupBoxProtokoll
        '
        Me.GroupBoxProtokoll.Controls.Add(Me.DataGridViewProtokoll)
        Me.GroupBoxProtokoll.Location = New System.Drawing.Point(278, 12)
        Me.GroupBoxProtokoll.Name = "GroupBoxProtokoll"
        Me.GroupBoxProtokoll.Size = New System.Drawing.Size(494, 535)
        Me.GroupBoxProtokoll.TabIndex = 1
        Me.GroupBoxProtokoll.TabStop = False
        Me.GroupBoxProtokoll.Text = "Dauerkurzschluss-Protokoll"
        '
        'DataGridViewProtokoll
        '
        Me.DataGridViewProtokoll.AllowUserToAddRows = False
        Me.DataGridViewProtokoll.AllowUserToDeleteRows = False
        Me.DataGridViewProtokoll.AllowUserToResizeRows = False
        Me.DataGridViewProtokoll.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewProtokoll.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnNr, Me.ColumnU1sVor, Me.ColumnStrom, Me.ColumnU1sNach, Me.ColumnU2sNach, Me.ColumnU3sNach})
        Me.DataGridViewProtokoll.Location = New System.Drawing.Point(12, 19)
        Me.DataGridViewProtokoll.Name = "DataGridViewProtokoll"
        Me.DataGridViewProtokoll.ReadOnly = True
        Me.DataGridViewProtokoll.RowHeadersVisible = False
        Me.DataGridViewProtokoll.Size = New System.Drawing.Size(470, 505)
        Me.DataGridViewProtokoll.TabIndex = 0
        '
        'ColumnNr
        '
        Me.ColumnNr.HeaderText = "Nr."
        Me.ColumnNr.Name = "ColumnNr"
        Me.ColumnNr.Width = 40
        '
        'ColumnU1sVor
        '
        Me.ColumnU1sVor.HeaderText = "1s vor KSM"
        Me.ColumnU1sVor.Name = "ColumnU1sVor"
        Me.ColumnU1sVor.Width = 80
        '
        'ColumnStrom
        '
        Me.ColumnStrom.HeaderText = "Strom"
        Me.ColumnStrom.Name = "ColumnStrom"
        Me.ColumnStrom.Width = 80
        '
        'ColumnU1sNach
        '
        Me.ColumnU1sNach.HeaderText = "1s nach KSM"
        Me.ColumnU1sNach.Name = "ColumnU1sNach"
        Me.ColumnU1sNach.Width = 80
        '
        'ColumnU2sNach
        '
        Me.ColumnU2sNach.HeaderText = "2s nach KSM"
        Me.ColumnU2sNach.Name = "ColumnU2sNach"
        Me.ColumnU2sNach.Width = 80
        '
        'ColumnU3sNach
        '
        Me.ColumnU3sNach.HeaderText = "3s nach KSM"
        Me.ColumnU3sNach.Name = "ColumnU3sNach"
        Me.ColumnU3sNach.Width = 80
        '
        'ButtonSchließen
        '
        Me.ButtonSchließen.Location = New System.Drawing.Point(697, 553)
        Me.ButtonSchließen.Name = "ButtonSchließen"
        Me.ButtonSchließen.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSchließen.TabIndex = 2
        Me.ButtonSchließen.Text = "Schließen"
        Me.ButtonSchließen.UseVisualStyleBackColor = True
        '
        'FormBlackbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 586)
        Me.Controls.Add(Me.ButtonSchließen)
        Me.Controls.Add(Me.GroupBoxProtokoll)
        Me.Controls.Add(Me.GroupBoxZähler)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBlackbox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBoxZähler.ResumeLayout(False)
        CType(Me.DataGridViewZähler, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxProtokoll.ResumeLayout(False)
        CType(Me.DataGridViewProtokoll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxZähler As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridViewZähler As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnFehler As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAnzahl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBoxProtokoll As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridViewProtokoll As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnNr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnU1sVor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnStrom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnU1sNach As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnU2sNach As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnU3sNach As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonSchließen As System.Windows.Forms.Button

End Class
