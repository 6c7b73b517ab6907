<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAwFlsh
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
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.BLVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.AppVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SerienNr = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar_Flash = New System.Windows.Forms.ProgressBar()
        Me.MainTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Meldung = New System.Windows.Forms.Label()
        Me.Label_Typ = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Version = New System.Windows.Forms.Label()
        Me.Label_CS = New System.Windows.Forms.Label()
        Me.Label_DPF = New System.Windows.Forms.Label()
        Me.Label_ExtKit = New System.Windows.Forms.Label()
        Me.Label_DKG = New System.Windows.Forms.Label()
        Me.Button_Update = New System.Windows.Forms.Button()
        Me.TextBoxSN = New System.Windows.Forms.TextBox()
        Me.Label_SN = New System.Windows.Forms.Label()
        Me.Label_LorsatoNr = New System.Windows.Forms.Label()
        Me.TextBox_AwrNr = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.StatusStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BLVersion, Me.AppVersion, Me.SerienNr})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 256)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(684, 27)
        Me.StatusStrip.TabIndex = 2
        Me.StatusStrip.Text = "StatusStrip"
        '
        'BLVersion
        '
        Me.BLVersion.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BLVersion.Margin = New System.Windows.Forms.Padding(10, 3, 0, 2)
        Me.BLVersion.Name = "BLVersion"
        Me.BLVersion.Size = New System.Drawing.Size(108, 22)
        Me.BLVersion.Text = "BLVersion"
        '
        'AppVersion
        '
        Me.AppVersion.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AppVersion.Margin = New System.Windows.Forms.Padding(150, 3, 0, 2)
        Me.AppVersion.Name = "AppVersion"
        Me.AppVersion.Size = New System.Drawing.Size(119, 22)
        Me.AppVersion.Text = "AppVersion"
        '
        'SerienNr
        '
        Me.SerienNr.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerienNr.Margin = New System.Windows.Forms.Padding(150, 0, 0, 2)
        Me.SerienNr.Name = "SerienNr"
        Me.SerienNr.Size = New System.Drawing.Size(91, 25)
        Me.SerienNr.Text = "SerienNr"
        '
        'ProgressBar_Flash
        '
        Me.ProgressBar_Flash.Location = New System.Drawing.Point(12, 213)
        Me.ProgressBar_Flash.Name = "ProgressBar_Flash"
        Me.ProgressBar_Flash.Size = New System.Drawing.Size(660, 29)
        Me.ProgressBar_Flash.TabIndex = 3
        '
        'MainTimer
        '
        Me.MainTimer.Interval = 1
        '
        'Meldung
        '
        Me.Meldung.AutoSize = True
        Me.Meldung.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Meldung.Location = New System.Drawing.Point(6, 178)
        Me.Meldung.Name = "Meldung"
        Me.Meldung.Size = New System.Drawing.Size(39, 32)
        Me.Meldung.TabIndex = 4
        Me.Meldung.Text = "..."
        '
        'Label_Typ
        '
        Me.Label_Typ.AutoSize = True
        Me.Label_Typ.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Typ.Location = New System.Drawing.Point(11, 23)
        Me.Label_Typ.Name = "Label_Typ"
        Me.Label_Typ.Size = New System.Drawing.Size(39, 16)
        Me.Label_Typ.TabIndex = 5
        Me.Label_Typ.Text = "Typ:"
        Me.Label_Typ.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label_Version)
        Me.GroupBox1.Controls.Add(Me.Label_CS)
        Me.GroupBox1.Controls.Add(Me.Label_DPF)
        Me.GroupBox1.Controls.Add(Me.Label_ExtKit)
        Me.GroupBox1.Controls.Add(Me.Label_DKG)
        Me.GroupBox1.Controls.Add(Me.Label_Typ)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 20)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(243, 155)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Application Info"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(127, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Label6"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(127, 115)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Label5"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(127, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(127, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Label3"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(127, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(127, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'Label_Version
        '
        Me.Label_Version.AutoSize = True
        Me.Label_Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Version.Location = New System.Drawing.Point(11, 136)
        Me.Label_Version.Name = "Label_Version"
        Me.Label_Version.Size = New System.Drawing.Size(65, 16)
        Me.Label_Version.TabIndex = 10
        Me.Label_Version.Text = "Version:"
        '
        'Label_CS
        '
        Me.Label_CS.AutoSize = True
        Me.Label_CS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_CS.Location = New System.Drawing.Point(11, 113)
        Me.Label_CS.Name = "Label_CS"
        Me.Label_CS.Size = New System.Drawing.Size(67, 16)
        Me.Label_CS.TabIndex = 9
        Me.Label_CS.Text = "CSUMM:"
        '
        'Label_DPF
        '
        Me.Label_DPF.AutoSize = True
        Me.Label_DPF.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DPF.Location = New System.Drawing.Point(11, 91)
        Me.Label_DPF.Name = "Label_DPF"
        Me.Label_DPF.Size = New System.Drawing.Size(42, 16)
        Me.Label_DPF.TabIndex = 8
        Me.Label_DPF.Text = "DPF:"
        '
        'Label_ExtKit
        '
        Me.Label_ExtKit.AutoSize = True
        Me.Label_ExtKit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_ExtKit.Location = New System.Drawing.Point(11, 69)
        Me.Label_ExtKit.Name = "Label_ExtKit"
        Me.Label_ExtKit.Size = New System.Drawing.Size(50, 16)
        Me.Label_ExtKit.TabIndex = 7
        Me.Label_ExtKit.Text = "ExtKit:"
        '
        'Label_DKG
        '
        Me.Label_DKG.AutoSize = True
        Me.Label_DKG.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DKG.Location = New System.Drawing.Point(11, 47)
        Me.Label_DKG.Name = "Label_DKG"
        Me.Label_DKG.Size = New System.Drawing.Size(43, 16)
        Me.Label_DKG.TabIndex = 6
        Me.Label_DKG.Text = "DKG:"
        Me.Label_DKG.Visible = False
        '
        'Button_Update
        '
        Me.Button_Update.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Update.Location = New System.Drawing.Point(499, 12)
        Me.Button_Update.Name = "Button_Update"
        Me.Button_Update.Size = New System.Drawing.Size(173, 103)
        Me.Button_Update.TabIndex = 7
        Me.Button_Update.Text = "Update Start"
        Me.Button_Update.UseVisualStyleBackColor = True
        '
        'TextBoxSN
        '
        Me.TextBoxSN.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSN.Location = New System.Drawing.Point(281, 46)
        Me.TextBoxSN.Name = "TextBoxSN"
        Me.TextBoxSN.ReadOnly = True
        Me.TextBoxSN.Size = New System.Drawing.Size(187, 31)
        Me.TextBoxSN.TabIndex = 8
        Me.TextBoxSN.Text = "nnnttmmjjxxx"
        Me.TextBoxSN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_SN
        '
        Me.Label_SN.AutoSize = True
        Me.Label_SN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SN.Location = New System.Drawing.Point(280, 20)
        Me.Label_SN.Name = "Label_SN"
        Me.Label_SN.Size = New System.Drawing.Size(111, 16)
        Me.Label_SN.TabIndex = 17
        Me.Label_SN.Text = "Seriennummer:"
        '
        'Label_LorsatoNr
        '
        Me.Label_LorsatoNr.AutoSize = True
        Me.Label_LorsatoNr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_LorsatoNr.Location = New System.Drawing.Point(280, 89)
        Me.Label_LorsatoNr.Name = "Label_LorsatoNr"
        Me.Label_LorsatoNr.Size = New System.Drawing.Size(116, 16)
        Me.Label_LorsatoNr.TabIndex = 18
        Me.Label_LorsatoNr.Text = "Lorsato-Nummer:"
        '
        'TextBox_AwrNr
        '
        Me.TextBox_AwrNr.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_AwrNr.Location = New System.Drawing.Point(281, 111)
        Me.TextBox_AwrNr.Name = "TextBox_AwrNr"
        Me.TextBox_AwrNr.ReadOnly = True
        Me.TextBox_AwrNr.Size = New System.Drawing.Size(187, 31)
        Me.TextBox_AwrNr.TabIndex = 19
        Me.TextBox_AwrNr.Text = "mmjj-nnn"
        Me.TextBox_AwrNr.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(499, 133)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(173, 35)
        Me.Button1.TabIndex = 20
        Me.Button1.Text = "Reset Config"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(499, 175)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(173, 35)
        Me.Button3.TabIndex = 22
        Me.Button3.Text = "Reset DGA"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'FormAwFlsh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 283)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox_AwrNr)
        Me.Controls.Add(Me.Label_LorsatoNr)
        Me.Controls.Add(Me.Label_SN)
        Me.Controls.Add(Me.TextBoxSN)
        Me.Controls.Add(Me.Button_Update)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Meldung)
        Me.Controls.Add(Me.ProgressBar_Flash)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FormAwFlsh"
        Me.Text = "----"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents BLVersion As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents AppVersion As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SerienNr As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar_Flash As System.Windows.Forms.ProgressBar
    Friend WithEvents MainTimer As System.Windows.Forms.Timer
    Friend WithEvents Meldung As System.Windows.Forms.Label
    Friend WithEvents Label_Typ As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label_DPF As System.Windows.Forms.Label
    Friend WithEvents Label_ExtKit As System.Windows.Forms.Label
    Friend WithEvents Label_DKG As System.Windows.Forms.Label
    Friend WithEvents Label_Version As System.Windows.Forms.Label
    Friend WithEvents Label_CS As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Update As System.Windows.Forms.Button
    Friend WithEvents TextBoxSN As System.Windows.Forms.TextBox
    Friend WithEvents Label_SN As System.Windows.Forms.Label
    Friend WithEvents Label_LorsatoNr As System.Windows.Forms.Label
    Friend WithEvents TextBox_AwrNr As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button

End Class
