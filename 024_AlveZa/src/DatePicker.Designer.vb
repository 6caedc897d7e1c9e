<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatePicker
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
		Me.dtStart = New System.Windows.Forms.DateTimePicker
		Me.dtStop = New System.Windows.Forms.DateTimePicker
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.cmdAccept = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'dtStart
		'
		Me.dtStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dtStart.Location = New System.Drawing.Point(12, 48)
		Me.dtStart.Name = "dtStart"
		Me.dtStart.Size = New System.Drawing.Size(597, 26)
		Me.dtStart.TabIndex = 0
		'
		'dtStop
		'
		Me.dtStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dtStop.Location = New System.Drawing.Point(12, 116)
		Me.dtStop.Name = "dtStop"
		Me.dtStop.Size = New System.Drawing.Size(597, 26)
		Me.dtStop.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(13, 29)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(77, 16)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Start Date"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(13, 97)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(77, 16)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Stop Date"
		'
		'cmdAccept
		'
		Me.cmdAccept.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAccept.Location = New System.Drawing.Point(114, 162)
		Me.cmdAccept.Name = "cmdAccept"
		Me.cmdAccept.Size = New System.Drawing.Size(385, 37)
		Me.cmdAccept.TabIndex = 3
		Me.cmdAccept.Text = "Select These Dates"
		Me.cmdAccept.UseVisualStyleBackColor = True
		'
		'DatePicker
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(621, 223)
		Me.Controls.Add(Me.cmdAccept)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.dtStop)
		Me.Controls.Add(Me.dtStart)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "DatePicker"
		Me.Text = "Select Date Range"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents dtStart As System.Windows.Forms.DateTimePicker
	Friend WithEvents dtStop As System.Windows.Forms.DateTimePicker
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cmdAccept As System.Windows.Forms.Button
End Class
