<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form er dispose override til at rydde op i komponentlisten.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Krævet af Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Bemærk: Den følgende procedure er påkrævet af Windows Form Designeren.
    'Den kan ændres vha. Windows Form Designeren.  
    'Undlad at ændre den vha. kodeeditoren.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.tsOpen = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tsFilename = New System.Windows.Forms.ToolStripLabel()
        Me.tsHelp = New System.Windows.Forms.ToolStripButton()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.grp = New System.Windows.Forms.GroupBox()
        Me.rdo8x8 = New System.Windows.Forms.RadioButton()
        Me.rdo4x4 = New System.Windows.Forms.RadioButton()
        Me.cmdSelAll = New System.Windows.Forms.Button()
        Me.chkSquare = New System.Windows.Forms.CheckBox()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPos = New System.Windows.Forms.TextBox()
        Me.folder = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cboFormat = New System.Windows.Forms.ComboBox()
        Me.cmdSlice = New System.Windows.Forms.Button()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts.SuspendLayout()
        Me.grp.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pic
        '
        Me.pic.AccessibleDescription = Nothing
        Me.pic.AccessibleName = Nothing
        resources.ApplyResources(Me.pic, "pic")
        Me.pic.BackgroundImage = Nothing
        Me.pic.Font = Nothing
        Me.pic.ImageLocation = Nothing
        Me.pic.Name = "pic"
        Me.pic.TabStop = False
        '
        'ts
        '
        Me.ts.AccessibleDescription = Nothing
        Me.ts.AccessibleName = Nothing
        resources.ApplyResources(Me.ts, "ts")
        Me.ts.BackgroundImage = Nothing
        Me.ts.Font = Nothing
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsOpen, Me.toolStripSeparator, Me.tsFilename, Me.tsHelp})
        Me.ts.Name = "ts"
        '
        'tsOpen
        '
        Me.tsOpen.AccessibleDescription = Nothing
        Me.tsOpen.AccessibleName = Nothing
        resources.ApplyResources(Me.tsOpen, "tsOpen")
        Me.tsOpen.BackgroundImage = Nothing
        Me.tsOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsOpen.Name = "tsOpen"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.AccessibleDescription = Nothing
        Me.toolStripSeparator.AccessibleName = Nothing
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        Me.toolStripSeparator.Name = "toolStripSeparator"
        '
        'tsFilename
        '
        Me.tsFilename.AccessibleDescription = Nothing
        Me.tsFilename.AccessibleName = Nothing
        resources.ApplyResources(Me.tsFilename, "tsFilename")
        Me.tsFilename.BackgroundImage = Nothing
        Me.tsFilename.Name = "tsFilename"
        '
        'tsHelp
        '
        Me.tsHelp.AccessibleDescription = Nothing
        Me.tsHelp.AccessibleName = Nothing
        Me.tsHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsHelp, "tsHelp")
        Me.tsHelp.BackgroundImage = Nothing
        Me.tsHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsHelp.Name = "tsHelp"
        '
        'ofd
        '
        resources.ApplyResources(Me.ofd, "ofd")
        Me.ofd.FilterIndex = 2
        '
        'grp
        '
        Me.grp.AccessibleDescription = Nothing
        Me.grp.AccessibleName = Nothing
        resources.ApplyResources(Me.grp, "grp")
        Me.grp.BackgroundImage = Nothing
        Me.grp.Controls.Add(Me.rdo8x8)
        Me.grp.Controls.Add(Me.rdo4x4)
        Me.grp.Controls.Add(Me.cmdSelAll)
        Me.grp.Controls.Add(Me.chkSquare)
        Me.grp.Controls.Add(Me.txtSize)
        Me.grp.Controls.Add(Me.Label3)
        Me.grp.Controls.Add(Me.Label2)
        Me.grp.Controls.Add(Me.txtPos)
        Me.grp.Font = Nothing
        Me.grp.Name = "grp"
        Me.grp.TabStop = False
        '
        'rdo8x8
        '
        Me.rdo8x8.AccessibleDescription = Nothing
        Me.rdo8x8.AccessibleName = Nothing
        resources.ApplyResources(Me.rdo8x8, "rdo8x8")
        Me.rdo8x8.BackgroundImage = Nothing
        Me.rdo8x8.Checked = True
        Me.rdo8x8.Font = Nothing
        Me.rdo8x8.Name = "rdo8x8"
        Me.rdo8x8.TabStop = True
        Me.rdo8x8.UseVisualStyleBackColor = True
        '
        'rdo4x4
        '
        Me.rdo4x4.AccessibleDescription = Nothing
        Me.rdo4x4.AccessibleName = Nothing
        resources.ApplyResources(Me.rdo4x4, "rdo4x4")
        Me.rdo4x4.BackgroundImage = Nothing
        Me.rdo4x4.Font = Nothing
        Me.rdo4x4.Name = "rdo4x4"
        Me.rdo4x4.UseVisualStyleBackColor = True
        '
        'cmdSelAll
        '
        Me.cmdSelAll.AccessibleDescription = Nothing
        Me.cmdSelAll.AccessibleName = Nothing
        resources.ApplyResources(Me.cmdSelAll, "cmdSelAll")
        Me.cmdSelAll.BackgroundImage = Nothing
        Me.cmdSelAll.Font = Nothing
        Me.cmdSelAll.Name = "cmdSelAll"
        Me.cmdSelAll.UseVisualStyleBackColor = True
        '
        'chkSquare
        '
        Me.chkSquare.AccessibleDescription = Nothing
        Me.chkSquare.AccessibleName = Nothing
        resources.ApplyResources(Me.chkSquare, "chkSquare")
        Me.chkSquare.BackgroundImage = Nothing
        Me.chkSquare.Checked = True
        Me.chkSquare.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSquare.Font = Nothing
        Me.chkSquare.Name = "chkSquare"
        Me.chkSquare.UseVisualStyleBackColor = True
        '
        'txtSize
        '
        Me.txtSize.AccessibleDescription = Nothing
        Me.txtSize.AccessibleName = Nothing
        resources.ApplyResources(Me.txtSize, "txtSize")
        Me.txtSize.BackgroundImage = Nothing
        Me.txtSize.Font = Nothing
        Me.txtSize.Name = "txtSize"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'txtPos
        '
        Me.txtPos.AccessibleDescription = Nothing
        Me.txtPos.AccessibleName = Nothing
        resources.ApplyResources(Me.txtPos, "txtPos")
        Me.txtPos.BackgroundImage = Nothing
        Me.txtPos.Font = Nothing
        Me.txtPos.Name = "txtPos"
        '
        'folder
        '
        resources.ApplyResources(Me.folder, "folder")
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.cboFormat)
        Me.GroupBox2.Font = Nothing
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'cboFormat
        '
        Me.cboFormat.AccessibleDescription = Nothing
        Me.cboFormat.AccessibleName = Nothing
        resources.ApplyResources(Me.cboFormat, "cboFormat")
        Me.cboFormat.BackgroundImage = Nothing
        Me.cboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFormat.Font = Nothing
        Me.cboFormat.FormattingEnabled = True
        Me.cboFormat.Name = "cboFormat"
        '
        'cmdSlice
        '
        Me.cmdSlice.AccessibleDescription = Nothing
        Me.cmdSlice.AccessibleName = Nothing
        resources.ApplyResources(Me.cmdSlice, "cmdSlice")
        Me.cmdSlice.BackgroundImage = Nothing
        Me.cmdSlice.Font = Nothing
        Me.cmdSlice.Name = "cmdSlice"
        Me.cmdSlice.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.cmdSlice)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grp)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.pic)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.grp.ResumeLayout(False)
        Me.grp.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents tsOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsFilename As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents grp As System.Windows.Forms.GroupBox
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkSquare As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSelAll As System.Windows.Forms.Button
    Friend WithEvents folder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cboFormat As System.Windows.Forms.ComboBox
    Friend WithEvents rdo8x8 As System.Windows.Forms.RadioButton
    Friend WithEvents rdo4x4 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdSlice As System.Windows.Forms.Button
    Friend WithEvents tsHelp As System.Windows.Forms.ToolStripButton

End Class
