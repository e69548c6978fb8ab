<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class UC1
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.frameSettings = New System.Windows.Forms.GroupBox()
        cmdChooseMultiFolder = New C1.Win.C1Input.C1Button()
        cmdChooseSingleFolder = New C1.Win.C1Input.C1Button()
        cmdPerformSort = New C1.Win.C1Input.C1Button()
        lstSortFolders = New System.Windows.Forms.ListBox()
        frameProgress = New System.Windows.Forms.GroupBox()
        ProgressBar1 = New System.Windows.Forms.ProgressBar()
        lblFolderName = New System.Windows.Forms.Label()
        chkStripSingleQuotes = New System.Windows.Forms.CheckBox()
        chkSwapNames = New System.Windows.Forms.CheckBox()
        cboSortBy = New System.Windows.Forms.ComboBox()
        lblSortBy = New System.Windows.Forms.Label()
        lblSortFolders = New System.Windows.Forms.Label()
        Me.frameSettings.SuspendLayout()
        CType(Me.cmdChooseMultiFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdChooseSingleFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPerformSort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameSettings
        '
        Me.frameSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.frameSettings.Controls.Add(Me.cmdChooseMultiFolder)
        Me.frameSettings.Controls.Add(Me.cmdChooseSingleFolder)
        Me.frameSettings.Controls.Add(Me.cmdPerformSort)
        Me.frameSettings.Controls.Add(Me.lstSortFolders)
        Me.frameSettings.Controls.Add(Me.frameProgress)
        Me.frameSettings.Controls.Add(Me.chkStripSingleQuotes)
        Me.frameSettings.Controls.Add(Me.chkSwapNames)
        Me.frameSettings.Controls.Add(Me.cboSortBy)
        Me.frameSettings.Controls.Add(Me.lblSortBy)
        Me.frameSettings.Controls.Add(Me.lblSortFolders)
        Me.frameSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameSettings.Location = New System.Drawing.Point(12, 22)
        Me.frameSettings.Name = "frameSettings"
        Me.frameSettings.Padding = New System.Windows.Forms.Padding(0)
        Me.frameSettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameSettings.Size = New System.Drawing.Size(456, 330)
        Me.frameSettings.TabIndex = 1
        Me.frameSettings.TabStop = False
        Me.frameSettings.Text = m_friendlyName
        '
        'cmdChooseMultiFolder
        '
        cmdChooseMultiFolder.Location = New System.Drawing.Point(315, 102)
        cmdChooseMultiFolder.Name = "cmdChooseMultiFolder"
        cmdChooseMultiFolder.Size = New System.Drawing.Size(129, 22)
        cmdChooseMultiFolder.TabIndex = 21
        cmdChooseMultiFolder.Text = "Choose Multi Folder..."
        cmdChooseMultiFolder.UseVisualStyleBackColor = True
        cmdChooseMultiFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'cmdChooseSingleFolder
        '
        cmdChooseSingleFolder.Location = New System.Drawing.Point(315, 74)
        cmdChooseSingleFolder.Name = "cmdChooseSingleFolder"
        cmdChooseSingleFolder.Size = New System.Drawing.Size(129, 22)
        cmdChooseSingleFolder.TabIndex = 20
        cmdChooseSingleFolder.Text = "Choose Folder..."
        cmdChooseSingleFolder.UseVisualStyleBackColor = True
        cmdChooseSingleFolder.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'cmdPerformSort
        '
        cmdPerformSort.Image = My.Resources.ContactsSortOrder
        cmdPerformSort.Location = New System.Drawing.Point(56, 203)
        cmdPerformSort.Name = "cmdPerformSort"
        cmdPerformSort.Size = New System.Drawing.Size(130, 25)
        cmdPerformSort.TabIndex = 17
        cmdPerformSort.Text = "Update Contacts"
        cmdPerformSort.TextImageRelation = TextImageRelation.ImageBeforeText
        cmdPerformSort.UseVisualStyleBackColor = True
        cmdPerformSort.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
        '
        'lstSortFolders
        '
        Me.lstSortFolders.BackColor = System.Drawing.SystemColors.Window
        Me.lstSortFolders.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSortFolders.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSortFolders.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSortFolders.Items.AddRange(New Object() {"lstFolderName"})
        Me.lstSortFolders.Location = New System.Drawing.Point(13, 71)
        Me.lstSortFolders.Name = "lstSortFolders"
        Me.lstSortFolders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSortFolders.Size = New System.Drawing.Size(287, 69)
        Me.lstSortFolders.TabIndex = 19
        '
        'frameProgress
        '
        Me.frameProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.frameProgress.Controls.Add(Me.ProgressBar1)
        Me.frameProgress.Controls.Add(Me.lblFolderName)
        Me.frameProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameProgress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameProgress.Location = New System.Drawing.Point(6, 243)
        Me.frameProgress.Name = "frameProgress"
        Me.frameProgress.Padding = New System.Windows.Forms.Padding(0)
        Me.frameProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameProgress.Size = New System.Drawing.Size(444, 67)
        Me.frameProgress.TabIndex = 18
        Me.frameProgress.TabStop = False
        Me.frameProgress.Text = "Progress"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 39)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(428, 17)
        Me.ProgressBar1.TabIndex = 6
        '
        'lblFolderName
        '
        Me.lblFolderName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFolderName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolderName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFolderName.Location = New System.Drawing.Point(9, 18)
        Me.lblFolderName.Name = "lblFolderName"
        Me.lblFolderName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFolderName.Size = New System.Drawing.Size(428, 15)
        Me.lblFolderName.TabIndex = 7
        Me.lblFolderName.Text = "Folder Name"
        '
        'chkStripSingleQuotes
        '
        Me.chkStripSingleQuotes.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.chkStripSingleQuotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStripSingleQuotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStripSingleQuotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkStripSingleQuotes.Location = New System.Drawing.Point(13, 151)
        Me.chkStripSingleQuotes.Name = "chkStripSingleQuotes"
        Me.chkStripSingleQuotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStripSingleQuotes.Size = New System.Drawing.Size(346, 20)
        Me.chkStripSingleQuotes.TabIndex = 15
        Me.chkStripSingleQuotes.Text = "Strip leading and trailing single quotes from the File As name"
        Me.chkStripSingleQuotes.UseVisualStyleBackColor = False
        '
        'chkSwapNames
        '
        Me.chkSwapNames.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.chkSwapNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSwapNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSwapNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSwapNames.Location = New System.Drawing.Point(13, 171)
        Me.chkSwapNames.Name = "chkSwapNames"
        Me.chkSwapNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSwapNames.Size = New System.Drawing.Size(346, 18)
        Me.chkSwapNames.TabIndex = 16
        Me.chkSwapNames.Text = "Swap the First Name and Last Name during processing"
        Me.chkSwapNames.UseVisualStyleBackColor = False
        '
        'cboSortBy
        '
        Me.cboSortBy.BackColor = System.Drawing.SystemColors.Window
        Me.cboSortBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSortBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cboSortBy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSortBy.Location = New System.Drawing.Point(58, 20)
        Me.cboSortBy.Name = "cboSortBy"
        Me.cboSortBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSortBy.Size = New System.Drawing.Size(279, 21)
        Me.cboSortBy.TabIndex = 0
        '
        'lblSortBy
        '
        Me.lblSortBy.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblSortBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSortBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSortBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSortBy.Location = New System.Drawing.Point(12, 23)
        Me.lblSortBy.Name = "lblSortBy"
        Me.lblSortBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSortBy.Size = New System.Drawing.Size(55, 18)
        Me.lblSortBy.TabIndex = 14
        Me.lblSortBy.Text = "Sort By:"
        '
        'lblSortFolders
        '
        Me.lblSortFolders.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblSortFolders.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSortFolders.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSortFolders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSortFolders.Location = New System.Drawing.Point(12, 54)
        Me.lblSortFolders.Name = "lblSortFolders"
        Me.lblSortFolders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSortFolders.Size = New System.Drawing.Size(119, 15)
        Me.lblSortFolders.TabIndex = 13
        Me.lblSortFolders.Text = "Operate On Folders:"
        '
        'UC1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.frameSettings)
        Me.Name = "UC1"
        Me.Size = New System.Drawing.Size(480, 400)
        Me.frameSettings.ResumeLayout(False)
        CType(Me.cmdChooseMultiFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdChooseSingleFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPerformSort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameProgress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents frameSettings As System.Windows.Forms.GroupBox
    Friend WithEvents cboSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblSortBy As System.Windows.Forms.Label
    Friend WithEvents lblSortFolders As System.Windows.Forms.Label
    Friend WithEvents cmdChooseMultiFolder As C1.Win.C1Input.C1Button
    Friend WithEvents cmdChooseSingleFolder As C1.Win.C1Input.C1Button
    Friend WithEvents cmdPerformSort As C1.Win.C1Input.C1Button
    Friend WithEvents lstSortFolders As System.Windows.Forms.ListBox
    Friend WithEvents frameProgress As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFolderName As System.Windows.Forms.Label
    Friend WithEvents chkStripSingleQuotes As System.Windows.Forms.CheckBox
    Friend WithEvents chkSwapNames As System.Windows.Forms.CheckBox
End Class
