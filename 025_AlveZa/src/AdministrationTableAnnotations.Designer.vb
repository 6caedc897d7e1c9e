<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationTableAnnotations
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
        Me.DoneBtn = New System.Windows.Forms.Button()
        Me.NewBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.lvAnnotations = New System.Windows.Forms.ListView()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SourceSortFieldCB = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SourceDisplayColumnsLV = New System.Windows.Forms.ListView()
        Me.SourceTableCB = New System.Windows.Forms.ComboBox()
        Me.SourceLookupFieldCB = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AnnotationDisplayTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AnnotationNameTB = New System.Windows.Forms.TextBox()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DoneBtn
        '
        Me.DoneBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DoneBtn.Location = New System.Drawing.Point(524, 561)
        Me.DoneBtn.Name = "DoneBtn"
        Me.DoneBtn.Size = New System.Drawing.Size(75, 23)
        Me.DoneBtn.TabIndex = 37
        Me.DoneBtn.Text = "Done"
        Me.DoneBtn.UseVisualStyleBackColor = True
        '
        'NewBtn
        '
        Me.NewBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewBtn.Location = New System.Drawing.Point(106, 532)
        Me.NewBtn.Name = "NewBtn"
        Me.NewBtn.Size = New System.Drawing.Size(75, 23)
        Me.NewBtn.TabIndex = 36
        Me.NewBtn.Text = "New"
        Me.NewBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Annotations"
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeleteBtn.Location = New System.Drawing.Point(12, 532)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(75, 23)
        Me.DeleteBtn.TabIndex = 34
        Me.DeleteBtn.Text = "Delete"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'lvAnnotations
        '
        Me.lvAnnotations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvAnnotations.FullRowSelect = True
        Me.lvAnnotations.HideSelection = False
        Me.lvAnnotations.Location = New System.Drawing.Point(12, 28)
        Me.lvAnnotations.MultiSelect = False
        Me.lvAnnotations.Name = "lvAnnotations"
        Me.lvAnnotations.Size = New System.Drawing.Size(169, 498)
        Me.lvAnnotations.TabIndex = 33
        Me.lvAnnotations.UseCompatibleStateImageBehavior = False
        Me.lvAnnotations.View = System.Windows.Forms.View.List
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.SourceSortFieldCB)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.SourceDisplayColumnsLV)
        Me.Panel2.Controls.Add(Me.SourceTableCB)
        Me.Panel2.Controls.Add(Me.SourceLookupFieldCB)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.AnnotationDisplayTB)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.SaveBtn)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.AnnotationNameTB)
        Me.Panel2.Location = New System.Drawing.Point(188, 13)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(411, 542)
        Me.Panel2.TabIndex = 38
        '
        'SourceSortFieldCB
        '
        Me.SourceSortFieldCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceSortFieldCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceSortFieldCB.FormattingEnabled = True
        Me.SourceSortFieldCB.Location = New System.Drawing.Point(10, 200)
        Me.SourceSortFieldCB.Name = "SourceSortFieldCB"
        Me.SourceSortFieldCB.Size = New System.Drawing.Size(395, 21)
        Me.SourceSortFieldCB.TabIndex = 49
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(91, 13)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "Source Sort Field:"
        '
        'SourceDisplayColumnsLV
        '
        Me.SourceDisplayColumnsLV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceDisplayColumnsLV.CheckBoxes = True
        Me.SourceDisplayColumnsLV.Location = New System.Drawing.Point(10, 243)
        Me.SourceDisplayColumnsLV.Name = "SourceDisplayColumnsLV"
        Me.SourceDisplayColumnsLV.Size = New System.Drawing.Size(395, 231)
        Me.SourceDisplayColumnsLV.TabIndex = 47
        Me.SourceDisplayColumnsLV.UseCompatibleStateImageBehavior = False
        Me.SourceDisplayColumnsLV.View = System.Windows.Forms.View.List
        '
        'SourceTableCB
        '
        Me.SourceTableCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceTableCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceTableCB.FormattingEnabled = True
        Me.SourceTableCB.Location = New System.Drawing.Point(10, 120)
        Me.SourceTableCB.Name = "SourceTableCB"
        Me.SourceTableCB.Size = New System.Drawing.Size(396, 21)
        Me.SourceTableCB.TabIndex = 46
        '
        'SourceLookupFieldCB
        '
        Me.SourceLookupFieldCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceLookupFieldCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceLookupFieldCB.FormattingEnabled = True
        Me.SourceLookupFieldCB.Location = New System.Drawing.Point(10, 160)
        Me.SourceLookupFieldCB.Name = "SourceLookupFieldCB"
        Me.SourceLookupFieldCB.Size = New System.Drawing.Size(395, 21)
        Me.SourceLookupFieldCB.TabIndex = 45
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 227)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(124, 13)
        Me.Label10.TabIndex = 43
        Me.Label10.Text = "Source Display Columns:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 13)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Source Lookup Field:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Source Table:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Annotation Display:"
        '
        'AnnotationDisplayTB
        '
        Me.AnnotationDisplayTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnnotationDisplayTB.Location = New System.Drawing.Point(10, 81)
        Me.AnnotationDisplayTB.Name = "AnnotationDisplayTB"
        Me.AnnotationDisplayTB.Size = New System.Drawing.Size(396, 20)
        Me.AnnotationDisplayTB.TabIndex = 32
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(123, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Annotation Info:"
        '
        'SaveBtn
        '
        Me.SaveBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveBtn.Location = New System.Drawing.Point(7, 494)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(399, 23)
        Me.SaveBtn.TabIndex = 30
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Annotation Name:"
        '
        'AnnotationNameTB
        '
        Me.AnnotationNameTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnnotationNameTB.Enabled = False
        Me.AnnotationNameTB.Location = New System.Drawing.Point(10, 41)
        Me.AnnotationNameTB.Name = "AnnotationNameTB"
        Me.AnnotationNameTB.Size = New System.Drawing.Size(396, 20)
        Me.AnnotationNameTB.TabIndex = 5
        '
        'AdministrationTableAnnotations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 590)
        Me.Controls.Add(Me.DoneBtn)
        Me.Controls.Add(Me.NewBtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.lvAnnotations)
        Me.Controls.Add(Me.Panel2)
        Me.MinimumSize = New System.Drawing.Size(356, 393)
        Me.Name = "AdministrationTableAnnotations"
        Me.Text = "AdministrationTableAnnotations"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DoneBtn As Button
    Friend WithEvents NewBtn As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents DeleteBtn As Button
    Friend WithEvents lvAnnotations As ListView
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents SaveBtn As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents AnnotationNameTB As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents AnnotationDisplayTB As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents SourceDisplayColumnsLV As ListView
    Friend WithEvents SourceTableCB As ComboBox
    Friend WithEvents SourceLookupFieldCB As ComboBox
    Friend WithEvents SourceSortFieldCB As ComboBox
    Friend WithEvents Label7 As Label
End Class
