<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Hlavne
    Inherits System.Windows.Forms.Form

    'Form prepisuje metódu Dispose, aby sa vyčistil zoznam komponentov.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Vyžadované programom Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'POZNÁMKA: nasledujúca procedúra je vyžadovaná programom Windows Form Designer
    'Môže sa upraviť v programe Windows Form Designer.  
    'Neupravujte ju v editore zdrojového kódu.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Hlavne))
        Me.ButtonKoniec = New System.Windows.Forms.Button()
        Me.TimerAutoStart = New System.Windows.Forms.Timer(Me.components)
        Me.LabelPort1 = New System.Windows.Forms.Label()
        Me.LabelPort2 = New System.Windows.Forms.Label()
        Me.LabelPrikaz2 = New System.Windows.Forms.Label()
        Me.LabelPrikaz1 = New System.Windows.Forms.Label()
        Me.LabelPlu2 = New System.Windows.Forms.Label()
        Me.LabelPlu1 = New System.Windows.Forms.Label()
        Me.LabelVysledok = New System.Windows.Forms.Label()
        Me.LabelChyba2 = New System.Windows.Forms.Label()
        Me.LabelChyba1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ButtonKoniec
        '
        Me.ButtonKoniec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonKoniec.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonKoniec.Location = New System.Drawing.Point(486, 182)
        Me.ButtonKoniec.Name = "ButtonKoniec"
        Me.ButtonKoniec.Size = New System.Drawing.Size(75, 23)
        Me.ButtonKoniec.TabIndex = 0
        Me.ButtonKoniec.Text = "Koniec"
        Me.ButtonKoniec.UseVisualStyleBackColor = True
        '
        'TimerAutoStart
        '
        Me.TimerAutoStart.Interval = 500
        '
        'LabelPort1
        '
        Me.LabelPort1.Location = New System.Drawing.Point(12, 9)
        Me.LabelPort1.Name = "LabelPort1"
        Me.LabelPort1.Size = New System.Drawing.Size(100, 23)
        Me.LabelPort1.TabIndex = 1
        Me.LabelPort1.Text = "Port:"
        '
        'LabelPort2
        '
        Me.LabelPort2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelPort2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelPort2.Location = New System.Drawing.Point(118, 9)
        Me.LabelPort2.Name = "LabelPort2"
        Me.LabelPort2.Size = New System.Drawing.Size(443, 23)
        Me.LabelPort2.TabIndex = 2
        Me.LabelPort2.Text = "---"
        '
        'LabelPrikaz2
        '
        Me.LabelPrikaz2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelPrikaz2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelPrikaz2.Location = New System.Drawing.Point(118, 36)
        Me.LabelPrikaz2.Name = "LabelPrikaz2"
        Me.LabelPrikaz2.Size = New System.Drawing.Size(443, 23)
        Me.LabelPrikaz2.TabIndex = 4
        Me.LabelPrikaz2.Text = "---"
        '
        'LabelPrikaz1
        '
        Me.LabelPrikaz1.Location = New System.Drawing.Point(12, 36)
        Me.LabelPrikaz1.Name = "LabelPrikaz1"
        Me.LabelPrikaz1.Size = New System.Drawing.Size(100, 23)
        Me.LabelPrikaz1.TabIndex = 3
        Me.LabelPrikaz1.Text = "Príkaz:"
        '
        'LabelPlu2
        '
        Me.LabelPlu2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelPlu2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelPlu2.Location = New System.Drawing.Point(118, 63)
        Me.LabelPlu2.Name = "LabelPlu2"
        Me.LabelPlu2.Size = New System.Drawing.Size(443, 23)
        Me.LabelPlu2.TabIndex = 6
        Me.LabelPlu2.Text = "---"
        '
        'LabelPlu1
        '
        Me.LabelPlu1.Location = New System.Drawing.Point(12, 63)
        Me.LabelPlu1.Name = "LabelPlu1"
        Me.LabelPlu1.Size = New System.Drawing.Size(100, 23)
        Me.LabelPlu1.TabIndex = 5
        Me.LabelPlu1.Text = "Prenesené PLU"
        '
        'LabelVysledok
        '
        Me.LabelVysledok.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelVysledok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelVysledok.Location = New System.Drawing.Point(118, 90)
        Me.LabelVysledok.Name = "LabelVysledok"
        Me.LabelVysledok.Size = New System.Drawing.Size(443, 28)
        Me.LabelVysledok.TabIndex = 7
        Me.LabelVysledok.Text = "---"
        '
        'LabelChyba2
        '
        Me.LabelChyba2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelChyba2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelChyba2.ForeColor = System.Drawing.Color.Red
        Me.LabelChyba2.Location = New System.Drawing.Point(118, 122)
        Me.LabelChyba2.Name = "LabelChyba2"
        Me.LabelChyba2.Size = New System.Drawing.Size(443, 23)
        Me.LabelChyba2.TabIndex = 9
        '
        'LabelChyba1
        '
        Me.LabelChyba1.ForeColor = System.Drawing.Color.Red
        Me.LabelChyba1.Location = New System.Drawing.Point(12, 122)
        Me.LabelChyba1.Name = "LabelChyba1"
        Me.LabelChyba1.Size = New System.Drawing.Size(100, 23)
        Me.LabelChyba1.TabIndex = 8
        '
        'Hlavne
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonKoniec
        Me.ClientSize = New System.Drawing.Size(573, 217)
        Me.Controls.Add(Me.LabelChyba2)
        Me.Controls.Add(Me.LabelChyba1)
        Me.Controls.Add(Me.LabelVysledok)
        Me.Controls.Add(Me.LabelPlu2)
        Me.Controls.Add(Me.LabelPlu1)
        Me.Controls.Add(Me.LabelPrikaz2)
        Me.Controls.Add(Me.LabelPrikaz1)
        Me.Controls.Add(Me.LabelPort2)
        Me.Controls.Add(Me.LabelPort1)
        Me.Controls.Add(Me.ButtonKoniec)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Hlavne"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ObneDor TxtECR"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonKoniec As Button
    Friend WithEvents TimerAutoStart As Timer
    Friend WithEvents LabelPort1 As Label
    Friend WithEvents LabelPort2 As Label
    Friend WithEvents LabelPrikaz2 As Label
    Friend WithEvents LabelPrikaz1 As Label
    Friend WithEvents LabelPlu2 As Label
    Friend WithEvents LabelPlu1 As Label
    Friend WithEvents LabelVysledok As Label
    Friend WithEvents LabelChyba2 As Label
    Friend WithEvents LabelChyba1 As Label
End Class
