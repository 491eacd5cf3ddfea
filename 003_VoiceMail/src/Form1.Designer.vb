<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.buttonLine5Close = New System.Windows.Forms.Button
        Me.groupBoxLines = New System.Windows.Forms.GroupBox
        Me.buttonLine5Open = New System.Windows.Forms.Button
        Me.label8 = New System.Windows.Forms.Label
        Me.textBoxLine5 = New System.Windows.Forms.TextBox
        Me.buttonLine4Close = New System.Windows.Forms.Button
        Me.buttonLine4Open = New System.Windows.Forms.Button
        Me.label4 = New System.Windows.Forms.Label
        Me.textBoxLine4 = New System.Windows.Forms.TextBox
        Me.buttonLine3Close = New System.Windows.Forms.Button
        Me.buttonLine3Open = New System.Windows.Forms.Button
        Me.label3 = New System.Windows.Forms.Label
        Me.textBoxLine3 = New System.Windows.Forms.TextBox
        Me.buttonLine2Close = New System.Windows.Forms.Button
        Me.buttonLine2Open = New System.Windows.Forms.Button
        Me.label2 = New System.Windows.Forms.Label
        Me.textBoxLine2 = New System.Windows.Forms.TextBox
        Me.buttonLine1Close = New System.Windows.Forms.Button
        Me.buttonLine1Open = New System.Windows.Forms.Button
        Me.label1 = New System.Windows.Forms.Label
        Me.textBoxLine1 = New System.Windows.Forms.TextBox
        Me.listBoxLog = New System.Windows.Forms.ListBox
        Me.label7 = New System.Windows.Forms.Label
        Me.groupBoxSettings = New System.Windows.Forms.GroupBox
        Me.numericUpDownRings = New System.Windows.Forms.NumericUpDown
        Me.label6 = New System.Windows.Forms.Label
        Me.groupBoxLog = New System.Windows.Forms.GroupBox
        Me.groupBoxLines.SuspendLayout()
        Me.groupBoxSettings.SuspendLayout()
        CType(Me.numericUpDownRings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBoxLog.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonLine5Close
        '
        Me.buttonLine5Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine5Close.AutoSize = True
        Me.buttonLine5Close.Enabled = False
        Me.buttonLine5Close.Location = New System.Drawing.Point(430, 152)
        Me.buttonLine5Close.Name = "buttonLine5Close"
        Me.buttonLine5Close.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine5Close.TabIndex = 19
        Me.buttonLine5Close.Text = "Close"
        Me.buttonLine5Close.UseVisualStyleBackColor = True
        '
        'groupBoxLines
        '
        Me.groupBoxLines.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupBoxLines.Controls.Add(Me.buttonLine5Close)
        Me.groupBoxLines.Controls.Add(Me.buttonLine5Open)
        Me.groupBoxLines.Controls.Add(Me.label8)
        Me.groupBoxLines.Controls.Add(Me.textBoxLine5)
        Me.groupBoxLines.Controls.Add(Me.buttonLine4Close)
        Me.groupBoxLines.Controls.Add(Me.buttonLine4Open)
        Me.groupBoxLines.Controls.Add(Me.label4)
        Me.groupBoxLines.Controls.Add(Me.textBoxLine4)
        Me.groupBoxLines.Controls.Add(Me.buttonLine3Close)
        Me.groupBoxLines.Controls.Add(Me.buttonLine3Open)
        Me.groupBoxLines.Controls.Add(Me.label3)
        Me.groupBoxLines.Controls.Add(Me.textBoxLine3)
        Me.groupBoxLines.Controls.Add(Me.buttonLine2Close)
        Me.groupBoxLines.Controls.Add(Me.buttonLine2Open)
        Me.groupBoxLines.Controls.Add(Me.label2)
        Me.groupBoxLines.Controls.Add(Me.textBoxLine2)
        Me.groupBoxLines.Controls.Add(Me.buttonLine1Close)
        Me.groupBoxLines.Controls.Add(Me.buttonLine1Open)
        Me.groupBoxLines.Controls.Add(Me.label1)
        Me.groupBoxLines.Controls.Add(Me.textBoxLine1)
        Me.groupBoxLines.Location = New System.Drawing.Point(12, 74)
        Me.groupBoxLines.Name = "groupBoxLines"
        Me.groupBoxLines.Size = New System.Drawing.Size(498, 188)
        Me.groupBoxLines.TabIndex = 8
        Me.groupBoxLines.TabStop = False
        Me.groupBoxLines.Text = "Lines"
        '
        'buttonLine5Open
        '
        Me.buttonLine5Open.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine5Open.AutoSize = True
        Me.buttonLine5Open.Enabled = False
        Me.buttonLine5Open.Location = New System.Drawing.Point(362, 152)
        Me.buttonLine5Open.Name = "buttonLine5Open"
        Me.buttonLine5Open.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine5Open.TabIndex = 18
        Me.buttonLine5Open.Text = "Open"
        Me.buttonLine5Open.UseVisualStyleBackColor = True
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(7, 157)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(51, 17)
        Me.label8.TabIndex = 16
        Me.label8.Text = "Line 5:"
        '
        'textBoxLine5
        '
        Me.textBoxLine5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxLine5.Location = New System.Drawing.Point(64, 154)
        Me.textBoxLine5.Name = "textBoxLine5"
        Me.textBoxLine5.ReadOnly = True
        Me.textBoxLine5.Size = New System.Drawing.Size(283, 22)
        Me.textBoxLine5.TabIndex = 17
        '
        'buttonLine4Close
        '
        Me.buttonLine4Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine4Close.AutoSize = True
        Me.buttonLine4Close.Enabled = False
        Me.buttonLine4Close.Location = New System.Drawing.Point(430, 119)
        Me.buttonLine4Close.Name = "buttonLine4Close"
        Me.buttonLine4Close.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine4Close.TabIndex = 15
        Me.buttonLine4Close.Text = "Close"
        Me.buttonLine4Close.UseVisualStyleBackColor = True
        '
        'buttonLine4Open
        '
        Me.buttonLine4Open.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine4Open.AutoSize = True
        Me.buttonLine4Open.Enabled = False
        Me.buttonLine4Open.Location = New System.Drawing.Point(362, 119)
        Me.buttonLine4Open.Name = "buttonLine4Open"
        Me.buttonLine4Open.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine4Open.TabIndex = 14
        Me.buttonLine4Open.Text = "Open"
        Me.buttonLine4Open.UseVisualStyleBackColor = True
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(7, 124)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(51, 17)
        Me.label4.TabIndex = 12
        Me.label4.Text = "Line 4:"
        '
        'textBoxLine4
        '
        Me.textBoxLine4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxLine4.Location = New System.Drawing.Point(64, 121)
        Me.textBoxLine4.Name = "textBoxLine4"
        Me.textBoxLine4.ReadOnly = True
        Me.textBoxLine4.Size = New System.Drawing.Size(283, 22)
        Me.textBoxLine4.TabIndex = 13
        '
        'buttonLine3Close
        '
        Me.buttonLine3Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine3Close.AutoSize = True
        Me.buttonLine3Close.Enabled = False
        Me.buttonLine3Close.Location = New System.Drawing.Point(430, 86)
        Me.buttonLine3Close.Name = "buttonLine3Close"
        Me.buttonLine3Close.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine3Close.TabIndex = 11
        Me.buttonLine3Close.Text = "Close"
        Me.buttonLine3Close.UseVisualStyleBackColor = True
        '
        'buttonLine3Open
        '
        Me.buttonLine3Open.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine3Open.AutoSize = True
        Me.buttonLine3Open.Enabled = False
        Me.buttonLine3Open.Location = New System.Drawing.Point(362, 86)
        Me.buttonLine3Open.Name = "buttonLine3Open"
        Me.buttonLine3Open.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine3Open.TabIndex = 10
        Me.buttonLine3Open.Text = "Open"
        Me.buttonLine3Open.UseVisualStyleBackColor = True
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(7, 91)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(51, 17)
        Me.label3.TabIndex = 8
        Me.label3.Text = "Line 3:"
        '
        'textBoxLine3
        '
        Me.textBoxLine3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxLine3.Location = New System.Drawing.Point(64, 88)
        Me.textBoxLine3.Name = "textBoxLine3"
        Me.textBoxLine3.ReadOnly = True
        Me.textBoxLine3.Size = New System.Drawing.Size(283, 22)
        Me.textBoxLine3.TabIndex = 9
        '
        'buttonLine2Close
        '
        Me.buttonLine2Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine2Close.AutoSize = True
        Me.buttonLine2Close.Enabled = False
        Me.buttonLine2Close.Location = New System.Drawing.Point(430, 53)
        Me.buttonLine2Close.Name = "buttonLine2Close"
        Me.buttonLine2Close.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine2Close.TabIndex = 7
        Me.buttonLine2Close.Text = "Close"
        Me.buttonLine2Close.UseVisualStyleBackColor = True
        '
        'buttonLine2Open
        '
        Me.buttonLine2Open.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine2Open.AutoSize = True
        Me.buttonLine2Open.Enabled = False
        Me.buttonLine2Open.Location = New System.Drawing.Point(362, 53)
        Me.buttonLine2Open.Name = "buttonLine2Open"
        Me.buttonLine2Open.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine2Open.TabIndex = 6
        Me.buttonLine2Open.Text = "Open"
        Me.buttonLine2Open.UseVisualStyleBackColor = True
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(7, 58)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(51, 17)
        Me.label2.TabIndex = 4
        Me.label2.Text = "Line 2:"
        '
        'textBoxLine2
        '
        Me.textBoxLine2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxLine2.Location = New System.Drawing.Point(64, 55)
        Me.textBoxLine2.Name = "textBoxLine2"
        Me.textBoxLine2.ReadOnly = True
        Me.textBoxLine2.Size = New System.Drawing.Size(283, 22)
        Me.textBoxLine2.TabIndex = 5
        '
        'buttonLine1Close
        '
        Me.buttonLine1Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine1Close.AutoSize = True
        Me.buttonLine1Close.Enabled = False
        Me.buttonLine1Close.Location = New System.Drawing.Point(430, 17)
        Me.buttonLine1Close.Name = "buttonLine1Close"
        Me.buttonLine1Close.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine1Close.TabIndex = 3
        Me.buttonLine1Close.Text = "Close"
        Me.buttonLine1Close.UseVisualStyleBackColor = True
        '
        'buttonLine1Open
        '
        Me.buttonLine1Open.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonLine1Open.AutoSize = True
        Me.buttonLine1Open.Enabled = False
        Me.buttonLine1Open.Location = New System.Drawing.Point(362, 17)
        Me.buttonLine1Open.Name = "buttonLine1Open"
        Me.buttonLine1Open.Size = New System.Drawing.Size(62, 27)
        Me.buttonLine1Open.TabIndex = 2
        Me.buttonLine1Open.Text = "Open"
        Me.buttonLine1Open.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(7, 22)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(51, 17)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Line 1:"
        '
        'textBoxLine1
        '
        Me.textBoxLine1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxLine1.Location = New System.Drawing.Point(64, 19)
        Me.textBoxLine1.Name = "textBoxLine1"
        Me.textBoxLine1.ReadOnly = True
        Me.textBoxLine1.Size = New System.Drawing.Size(283, 22)
        Me.textBoxLine1.TabIndex = 1
        '
        'listBoxLog
        '
        Me.listBoxLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listBoxLog.FormattingEnabled = True
        Me.listBoxLog.HorizontalScrollbar = True
        Me.listBoxLog.ItemHeight = 16
        Me.listBoxLog.Items.AddRange(New Object() {"Open line(s) to start monitoring of incoming calls."})
        Me.listBoxLog.Location = New System.Drawing.Point(10, 21)
        Me.listBoxLog.Name = "listBoxLog"
        Me.listBoxLog.Size = New System.Drawing.Size(482, 148)
        Me.listBoxLog.TabIndex = 0
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(241, 27)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(53, 17)
        Me.label7.TabIndex = 4
        Me.label7.Text = "ring(s)."
        '
        'groupBoxSettings
        '
        Me.groupBoxSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupBoxSettings.Controls.Add(Me.label7)
        Me.groupBoxSettings.Controls.Add(Me.numericUpDownRings)
        Me.groupBoxSettings.Controls.Add(Me.label6)
        Me.groupBoxSettings.Location = New System.Drawing.Point(12, 12)
        Me.groupBoxSettings.Name = "groupBoxSettings"
        Me.groupBoxSettings.Size = New System.Drawing.Size(498, 56)
        Me.groupBoxSettings.TabIndex = 7
        Me.groupBoxSettings.TabStop = False
        Me.groupBoxSettings.Text = "Settings"
        '
        'numericUpDownRings
        '
        Me.numericUpDownRings.Location = New System.Drawing.Point(191, 25)
        Me.numericUpDownRings.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numericUpDownRings.Name = "numericUpDownRings"
        Me.numericUpDownRings.Size = New System.Drawing.Size(44, 22)
        Me.numericUpDownRings.TabIndex = 3
        Me.numericUpDownRings.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(7, 27)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(179, 17)
        Me.label6.TabIndex = 2
        Me.label6.Text = "Answer incoming calls after"
        '
        'groupBoxLog
        '
        Me.groupBoxLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupBoxLog.Controls.Add(Me.listBoxLog)
        Me.groupBoxLog.Location = New System.Drawing.Point(12, 268)
        Me.groupBoxLog.Name = "groupBoxLog"
        Me.groupBoxLog.Size = New System.Drawing.Size(498, 180)
        Me.groupBoxLog.TabIndex = 9
        Me.groupBoxLog.TabStop = False
        Me.groupBoxLog.Text = "Log"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(522, 460)
        Me.Controls.Add(Me.groupBoxLines)
        Me.Controls.Add(Me.groupBoxSettings)
        Me.Controls.Add(Me.groupBoxLog)
        Me.Name = "Form1"
        Me.Text = "Voice Mail Sample"
        Me.groupBoxLines.ResumeLayout(False)
        Me.groupBoxLines.PerformLayout()
        Me.groupBoxSettings.ResumeLayout(False)
        Me.groupBoxSettings.PerformLayout()
        CType(Me.numericUpDownRings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBoxLog.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents buttonLine5Close As System.Windows.Forms.Button
    Private WithEvents groupBoxLines As System.Windows.Forms.GroupBox
    Private WithEvents buttonLine5Open As System.Windows.Forms.Button
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents textBoxLine5 As System.Windows.Forms.TextBox
    Private WithEvents buttonLine4Close As System.Windows.Forms.Button
    Private WithEvents buttonLine4Open As System.Windows.Forms.Button
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents textBoxLine4 As System.Windows.Forms.TextBox
    Private WithEvents buttonLine3Close As System.Windows.Forms.Button
    Private WithEvents buttonLine3Open As System.Windows.Forms.Button
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents textBoxLine3 As System.Windows.Forms.TextBox
    Private WithEvents buttonLine2Close As System.Windows.Forms.Button
    Private WithEvents buttonLine2Open As System.Windows.Forms.Button
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents textBoxLine2 As System.Windows.Forms.TextBox
    Private WithEvents buttonLine1Close As System.Windows.Forms.Button
    Private WithEvents buttonLine1Open As System.Windows.Forms.Button
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents textBoxLine1 As System.Windows.Forms.TextBox
    Private WithEvents listBoxLog As System.Windows.Forms.ListBox
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents groupBoxSettings As System.Windows.Forms.GroupBox
    Private WithEvents numericUpDownRings As System.Windows.Forms.NumericUpDown
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents groupBoxLog As System.Windows.Forms.GroupBox
End Class
