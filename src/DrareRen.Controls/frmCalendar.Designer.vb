Partial Class frmCalendar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cboMonth As System.Windows.Forms.ComboBox
    Friend WithEvents cboYear As System.Windows.Forms.ComboBox
    Friend WithEvents btnToday As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Friend WithEvents pnl2 As System.Windows.Forms.Panel
    Friend WithEvents pnl3 As System.Windows.Forms.Panel
    Friend WithEvents pnl4 As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cboMonth = New System.Windows.Forms.ComboBox
        Me.cboYear = New System.Windows.Forms.ComboBox
        Me.btnToday = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.pnl1 = New System.Windows.Forms.Panel
        Me.pnl2 = New System.Windows.Forms.Panel
        Me.pnl3 = New System.Windows.Forms.Panel
        Me.pnl4 = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'cboMonth
        '
        Me.cboMonth.BackColor = System.Drawing.SystemColors.Control
        Me.cboMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMonth.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboMonth.FormattingEnabled = True
        Me.cboMonth.Location = New System.Drawing.Point(4, 2)
        Me.cboMonth.Name = "cboMonth"
        Me.cboMonth.Size = New System.Drawing.Size(84, 21)
        Me.cboMonth.TabIndex = 0
        '
        'cboYear
        '
        Me.cboYear.BackColor = System.Drawing.SystemColors.Control
        Me.cboYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboYear.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboYear.FormattingEnabled = True
        Me.cboYear.Location = New System.Drawing.Point(97, 2)
        Me.cboYear.Name = "cboYear"
        Me.cboYear.Size = New System.Drawing.Size(58, 21)
        Me.cboYear.TabIndex = 1
        '
        'btnToday
        '
        Me.btnToday.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnToday.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnToday.Location = New System.Drawing.Point(4, 154)
        Me.btnToday.Name = "btnToday"
        Me.btnToday.Size = New System.Drawing.Size(70, 19)
        Me.btnToday.TabIndex = 2
        Me.btnToday.Text = "Today"
        Me.btnToday.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClear.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.Location = New System.Drawing.Point(85, 154)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(70, 19)
        Me.btnClear.TabIndex = 3
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'pnl1
        '
        Me.pnl1.Location = New System.Drawing.Point(0, 0)
        Me.pnl1.Size = New System.Drawing.Size(159, 1)
        Me.pnl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'pnl2
        '
        Me.pnl2.Location = New System.Drawing.Point(0, 0)
        Me.pnl2.Size = New System.Drawing.Size(1, 181)
        Me.pnl2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'pnl3
        '
        Me.pnl3.Location = New System.Drawing.Point(0, 180)
        Me.pnl3.Size = New System.Drawing.Size(159, 1)
        Me.pnl3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'pnl4
        '
        Me.pnl4.Location = New System.Drawing.Point(158, 0)
        Me.pnl4.Size = New System.Drawing.Size(1, 180)
        Me.pnl4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'frmCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.TopMost = True
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(159, 181)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnToday)
        Me.Controls.Add(Me.cboYear)
        Me.Controls.Add(Me.cboMonth)
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.pnl2)
        Me.Controls.Add(Me.pnl3)
        Me.Controls.Add(Me.pnl4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCalendar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ShowInTaskbar = False
        Me.ControlBox = False
        Me.ResumeLayout(False)

    End Sub

End Class
