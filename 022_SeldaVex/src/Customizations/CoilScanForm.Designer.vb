Namespace Customizations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CoilScanForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Panel4 = New System.Windows.Forms.Panel()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Panel3 = New System.Windows.Forms.Panel()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label15 = New System.Windows.Forms.Label()
		Me.Label16 = New System.Windows.Forms.Label()
		Me.txtStatus4 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtDetails4 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtSerial4 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtStatus3 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtDetails3 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtSerial3 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtStatus2 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtDetails2 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtSerial2 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtStatus1 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtDetails1 = New SeldaVex.Customizations.FocusTextBox()
		Me.txtSerial1 = New SeldaVex.Customizations.FocusTextBox()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.Panel4.SuspendLayout()
		Me.Panel3.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(3, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(80, 29)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Coil 1"
		'
		'Panel1
		'
		Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel1.Controls.Add(Me.txtStatus1)
		Me.Panel1.Controls.Add(Me.txtDetails1)
		Me.Panel1.Controls.Add(Me.Label3)
		Me.Panel1.Controls.Add(Me.txtSerial1)
		Me.Panel1.Controls.Add(Me.Label2)
		Me.Panel1.Controls.Add(Me.Label1)
		Me.Panel1.Controls.Add(Me.Label4)
		Me.Panel1.Location = New System.Drawing.Point(12, 12)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(378, 271)
		Me.Panel1.TabIndex = 1
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(4, 72)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(79, 25)
		Me.Label3.TabIndex = 3
		Me.Label3.Text = "Status"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(3, 38)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(73, 25)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "Serial"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(3, 117)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(85, 25)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "Details"
		'
		'Panel2
		'
		Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel2.Controls.Add(Me.txtStatus2)
		Me.Panel2.Controls.Add(Me.txtDetails2)
		Me.Panel2.Controls.Add(Me.Label5)
		Me.Panel2.Controls.Add(Me.txtSerial2)
		Me.Panel2.Controls.Add(Me.Label6)
		Me.Panel2.Controls.Add(Me.Label7)
		Me.Panel2.Controls.Add(Me.Label8)
		Me.Panel2.Enabled = False
		Me.Panel2.Location = New System.Drawing.Point(396, 12)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(378, 271)
		Me.Panel2.TabIndex = 8
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(4, 72)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(79, 25)
		Me.Label5.TabIndex = 3
		Me.Label5.Text = "Status"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.Location = New System.Drawing.Point(3, 38)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(73, 25)
		Me.Label6.TabIndex = 1
		Me.Label6.Text = "Serial"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.Location = New System.Drawing.Point(3, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(80, 29)
		Me.Label7.TabIndex = 0
		Me.Label7.Text = "Coil 2"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.Location = New System.Drawing.Point(3, 117)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(85, 25)
		Me.Label8.TabIndex = 6
		Me.Label8.Text = "Details"
		'
		'Panel4
		'
		Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel4.Controls.Add(Me.txtStatus4)
		Me.Panel4.Controls.Add(Me.txtDetails4)
		Me.Panel4.Controls.Add(Me.Label9)
		Me.Panel4.Controls.Add(Me.txtSerial4)
		Me.Panel4.Controls.Add(Me.Label10)
		Me.Panel4.Controls.Add(Me.Label11)
		Me.Panel4.Controls.Add(Me.Label12)
		Me.Panel4.Enabled = False
		Me.Panel4.Location = New System.Drawing.Point(396, 289)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(378, 271)
		Me.Panel4.TabIndex = 10
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.Location = New System.Drawing.Point(4, 72)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(79, 25)
		Me.Label9.TabIndex = 3
		Me.Label9.Text = "Status"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.Location = New System.Drawing.Point(3, 38)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(73, 25)
		Me.Label10.TabIndex = 1
		Me.Label10.Text = "Serial"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.Location = New System.Drawing.Point(3, 0)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(80, 29)
		Me.Label11.TabIndex = 0
		Me.Label11.Text = "Coil 4"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.Location = New System.Drawing.Point(3, 117)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(85, 25)
		Me.Label12.TabIndex = 6
		Me.Label12.Text = "Details"
		'
		'Panel3
		'
		Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel3.Controls.Add(Me.txtStatus3)
		Me.Panel3.Controls.Add(Me.txtDetails3)
		Me.Panel3.Controls.Add(Me.Label13)
		Me.Panel3.Controls.Add(Me.txtSerial3)
		Me.Panel3.Controls.Add(Me.Label14)
		Me.Panel3.Controls.Add(Me.Label15)
		Me.Panel3.Controls.Add(Me.Label16)
		Me.Panel3.Enabled = False
		Me.Panel3.Location = New System.Drawing.Point(12, 289)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(378, 271)
		Me.Panel3.TabIndex = 9
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.Location = New System.Drawing.Point(4, 72)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(79, 25)
		Me.Label13.TabIndex = 3
		Me.Label13.Text = "Status"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.Location = New System.Drawing.Point(3, 38)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(73, 25)
		Me.Label14.TabIndex = 1
		Me.Label14.Text = "Serial"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label15.Location = New System.Drawing.Point(3, 0)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(80, 29)
		Me.Label15.TabIndex = 0
		Me.Label15.Text = "Coil 3"
		'
		'Label16
		'
		Me.Label16.AutoSize = True
		Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label16.Location = New System.Drawing.Point(3, 117)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(85, 25)
		Me.Label16.TabIndex = 6
		Me.Label16.Text = "Details"
		'
		'txtStatus4
		'
		Me.txtStatus4.Location = New System.Drawing.Point(82, 78)
		Me.txtStatus4.Name = "txtStatus4"
		Me.txtStatus4.Size = New System.Drawing.Size(258, 20)
		Me.txtStatus4.TabIndex = 11
		'
		'txtDetails4
		'
		Me.txtDetails4.Location = New System.Drawing.Point(3, 145)
		Me.txtDetails4.Multiline = True
		Me.txtDetails4.Name = "txtDetails4"
		Me.txtDetails4.Size = New System.Drawing.Size(363, 111)
		Me.txtDetails4.TabIndex = 12
		'
		'txtSerial4
		'
		Me.txtSerial4.Location = New System.Drawing.Point(82, 42)
		Me.txtSerial4.Name = "txtSerial4"
		Me.txtSerial4.Size = New System.Drawing.Size(258, 20)
		Me.txtSerial4.TabIndex = 10
		'
		'txtStatus3
		'
		Me.txtStatus3.Location = New System.Drawing.Point(82, 77)
		Me.txtStatus3.Name = "txtStatus3"
		Me.txtStatus3.Size = New System.Drawing.Size(258, 20)
		Me.txtStatus3.TabIndex = 8
		'
		'txtDetails3
		'
		Me.txtDetails3.Location = New System.Drawing.Point(3, 145)
		Me.txtDetails3.Multiline = True
		Me.txtDetails3.Name = "txtDetails3"
		Me.txtDetails3.Size = New System.Drawing.Size(363, 111)
		Me.txtDetails3.TabIndex = 9
		'
		'txtSerial3
		'
		Me.txtSerial3.Location = New System.Drawing.Point(82, 42)
		Me.txtSerial3.Name = "txtSerial3"
		Me.txtSerial3.Size = New System.Drawing.Size(258, 20)
		Me.txtSerial3.TabIndex = 7
		'
		'txtStatus2
		'
		Me.txtStatus2.Location = New System.Drawing.Point(82, 78)
		Me.txtStatus2.Name = "txtStatus2"
		Me.txtStatus2.Size = New System.Drawing.Size(258, 20)
		Me.txtStatus2.TabIndex = 5
		'
		'txtDetails2
		'
		Me.txtDetails2.Location = New System.Drawing.Point(3, 145)
		Me.txtDetails2.Multiline = True
		Me.txtDetails2.Name = "txtDetails2"
		Me.txtDetails2.Size = New System.Drawing.Size(363, 111)
		Me.txtDetails2.TabIndex = 6
		'
		'txtSerial2
		'
		Me.txtSerial2.Location = New System.Drawing.Point(82, 42)
		Me.txtSerial2.Name = "txtSerial2"
		Me.txtSerial2.Size = New System.Drawing.Size(258, 20)
		Me.txtSerial2.TabIndex = 4
		'
		'txtStatus1
		'
		Me.txtStatus1.Location = New System.Drawing.Point(82, 78)
		Me.txtStatus1.Name = "txtStatus1"
		Me.txtStatus1.Size = New System.Drawing.Size(258, 20)
		Me.txtStatus1.TabIndex = 2
		'
		'txtDetails1
		'
		Me.txtDetails1.Location = New System.Drawing.Point(3, 145)
		Me.txtDetails1.Multiline = True
		Me.txtDetails1.Name = "txtDetails1"
		Me.txtDetails1.Size = New System.Drawing.Size(363, 111)
		Me.txtDetails1.TabIndex = 3
		'
		'txtSerial1
		'
		Me.txtSerial1.Location = New System.Drawing.Point(82, 42)
		Me.txtSerial1.Name = "txtSerial1"
		Me.txtSerial1.Size = New System.Drawing.Size(258, 20)
		Me.txtSerial1.TabIndex = 1
		'
		'Timer1
		'
		Me.Timer1.Enabled = True
		Me.Timer1.Interval = 500
		'
		'CoilScanForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.ClientSize = New System.Drawing.Size(786, 570)
		Me.Controls.Add(Me.Panel4)
		Me.Controls.Add(Me.Panel3)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "CoilScanForm"
		Me.Text = "Coil Scan"
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		Me.Panel2.ResumeLayout(False)
		Me.Panel2.PerformLayout()
		Me.Panel4.ResumeLayout(False)
		Me.Panel4.PerformLayout()
		Me.Panel3.ResumeLayout(False)
		Me.Panel3.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents txtDetails1 As FocusTextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtSerial1 As FocusTextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents txtDetails2 As FocusTextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents txtSerial2 As FocusTextBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents txtDetails4 As FocusTextBox
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents txtSerial4 As FocusTextBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents txtDetails3 As FocusTextBox
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents txtSerial3 As FocusTextBox
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents Label16 As System.Windows.Forms.Label
	Friend WithEvents txtStatus1 As FocusTextBox
	Friend WithEvents txtStatus2 As FocusTextBox
	Friend WithEvents txtStatus4 As FocusTextBox
	Friend WithEvents txtStatus3 As FocusTextBox
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
#End Region
End Class
End Namespace
