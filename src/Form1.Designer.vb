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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.installSearch = New System.Windows.Forms.Button()
        Me.installFind = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.installSelector = New System.Windows.Forms.ListBox()
        Me.installFinder = New System.Windows.Forms.FolderBrowserDialog()
        Me.instlRem = New System.Windows.Forms.Button()
        Me.modOptions = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.modDetect = New System.Windows.Forms.Button()
        Me.modUpdate = New System.Windows.Forms.Button()
        Me.addRemove = New System.Windows.Forms.Button()
        Me.modSearch = New System.Windows.Forms.Button()
        Me.mapsInstall = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GCVetsLink = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'installSearch
        '
        Me.installSearch.Location = New System.Drawing.Point(388, 12)
        Me.installSearch.Name = "installSearch"
        Me.installSearch.Size = New System.Drawing.Size(64, 23)
        Me.installSearch.TabIndex = 0
        Me.installSearch.Text = "Search!"
        Me.installSearch.UseVisualStyleBackColor = True
        '
        'installFind
        '
        Me.installFind.Location = New System.Drawing.Point(388, 41)
        Me.installFind.Name = "installFind"
        Me.installFind.Size = New System.Drawing.Size(64, 23)
        Me.installFind.TabIndex = 1
        Me.installFind.Text = "Find..."
        Me.installFind.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(464, 282)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'installSelector
        '
        Me.installSelector.CausesValidation = False
        Me.installSelector.FormattingEnabled = True
        Me.installSelector.Items.AddRange(New Object() {"No active GC installs..."})
        Me.installSelector.Location = New System.Drawing.Point(12, 12)
        Me.installSelector.Name = "installSelector"
        Me.installSelector.Size = New System.Drawing.Size(370, 43)
        Me.installSelector.TabIndex = 4
        '
        'installFinder
        '
        Me.installFinder.Description = "Find a hidden GC install!"
        Me.installFinder.ShowNewFolderButton = False
        '
        'instlRem
        '
        Me.instlRem.Location = New System.Drawing.Point(388, 70)
        Me.instlRem.Name = "instlRem"
        Me.instlRem.Size = New System.Drawing.Size(64, 23)
        Me.instlRem.TabIndex = 5
        Me.instlRem.Text = "Remove"
        Me.instlRem.UseVisualStyleBackColor = True
        '
        'modOptions
        '
        Me.modOptions.FormattingEnabled = True
        Me.modOptions.Location = New System.Drawing.Point(6, 19)
        Me.modOptions.Name = "modOptions"
        Me.modOptions.Size = New System.Drawing.Size(358, 82)
        Me.modOptions.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.modDetect)
        Me.GroupBox1.Controls.Add(Me.modUpdate)
        Me.GroupBox1.Controls.Add(Me.addRemove)
        Me.GroupBox1.Controls.Add(Me.modSearch)
        Me.GroupBox1.Controls.Add(Me.modOptions)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 145)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(370, 125)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Installed mods"
        '
        'modDetect
        '
        Me.modDetect.Enabled = False
        Me.modDetect.Location = New System.Drawing.Point(264, 102)
        Me.modDetect.Name = "modDetect"
        Me.modDetect.Size = New System.Drawing.Size(106, 23)
        Me.modDetect.TabIndex = 4
        Me.modDetect.Text = "Detect Active..."
        Me.modDetect.UseVisualStyleBackColor = True
        '
        'modUpdate
        '
        Me.modUpdate.Enabled = False
        Me.modUpdate.Location = New System.Drawing.Point(154, 102)
        Me.modUpdate.Name = "modUpdate"
        Me.modUpdate.Size = New System.Drawing.Size(104, 23)
        Me.modUpdate.TabIndex = 3
        Me.modUpdate.Text = "Download Update!"
        Me.modUpdate.UseVisualStyleBackColor = True
        '
        'addRemove
        '
        Me.addRemove.Enabled = False
        Me.addRemove.Location = New System.Drawing.Point(70, 102)
        Me.addRemove.Name = "addRemove"
        Me.addRemove.Size = New System.Drawing.Size(78, 23)
        Me.addRemove.TabIndex = 2
        Me.addRemove.Text = "De/Activate!"
        Me.addRemove.UseVisualStyleBackColor = True
        '
        'modSearch
        '
        Me.modSearch.Location = New System.Drawing.Point(0, 102)
        Me.modSearch.Name = "modSearch"
        Me.modSearch.Size = New System.Drawing.Size(64, 23)
        Me.modSearch.TabIndex = 1
        Me.modSearch.Text = "Search!"
        Me.modSearch.UseVisualStyleBackColor = True
        '
        'mapsInstall
        '
        Me.mapsInstall.Location = New System.Drawing.Point(12, 61)
        Me.mapsInstall.Name = "mapsInstall"
        Me.mapsInstall.Size = New System.Drawing.Size(75, 23)
        Me.mapsInstall.TabIndex = 8
        Me.mapsInstall.Text = "Install Maps!"
        Me.mapsInstall.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Lime
        Me.Label1.Location = New System.Drawing.Point(401, 260)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "-SelvaTia"
        '
        'GCVetsLink
        '
        Me.GCVetsLink.AutoSize = True
        Me.GCVetsLink.BackColor = System.Drawing.Color.Black
        Me.GCVetsLink.Font = New System.Drawing.Font("Impact", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GCVetsLink.LinkColor = System.Drawing.Color.DodgerBlue
        Me.GCVetsLink.Location = New System.Drawing.Point(12, 122)
        Me.GCVetsLink.Name = "GCVetsLink"
        Me.GCVetsLink.Size = New System.Drawing.Size(87, 20)
        Me.GCVetsLink.TabIndex = 10
        Me.GCVetsLink.TabStop = True
        Me.GCVetsLink.Text = "GCVets Site!"
        Me.GCVetsLink.VisitedLinkColor = System.Drawing.Color.DodgerBlue
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 282)
        Me.Controls.Add(Me.GCVetsLink)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.mapsInstall)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.instlRem)
        Me.Controls.Add(Me.installSelector)
        Me.Controls.Add(Me.installFind)
        Me.Controls.Add(Me.installSearch)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "GC Mod Manager!"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents installSearch As System.Windows.Forms.Button
    Friend WithEvents installFind As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents installSelector As System.Windows.Forms.ListBox
    Friend WithEvents installFinder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents instlRem As System.Windows.Forms.Button
    Friend WithEvents modOptions As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents mapsInstall As System.Windows.Forms.Button
    Friend WithEvents modSearch As System.Windows.Forms.Button
    Friend WithEvents modDetect As System.Windows.Forms.Button
    Friend WithEvents modUpdate As System.Windows.Forms.Button
    Friend WithEvents addRemove As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GCVetsLink As System.Windows.Forms.LinkLabel

End Class
