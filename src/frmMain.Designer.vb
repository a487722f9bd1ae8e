<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents frameLineA1 As System.Windows.Forms.GroupBox
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents lblAppraiser As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblLastMod As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents frameLeftB As System.Windows.Forms.GroupBox
    Public WithEvents txtCity As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents frameLeftA As System.Windows.Forms.GroupBox
    Public WithEvents frameLeft As System.Windows.Forms.GroupBox
    Public WithEvents frameLine1 As System.Windows.Forms.GroupBox
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents btnLoad As System.Windows.Forms.Button
    Public WithEvents btnDelete As System.Windows.Forms.Button
    Public WithEvents btnClear As System.Windows.Forms.Button
    Public WithEvents btnUpdate As System.Windows.Forms.Button
    Public WithEvents btnInsert As System.Windows.Forms.Button
    Public WithEvents btnPrevious As System.Windows.Forms.Button
    Public WithEvents btnNext As System.Windows.Forms.Button
    Public WithEvents btnLast As System.Windows.Forms.Button
    Public WithEvents btnFirst As System.Windows.Forms.Button
    Public WithEvents btnSearch As System.Windows.Forms.Button
    Public WithEvents frameRight As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frameLeft = New System.Windows.Forms.GroupBox()
        Me.frameLeftB = New System.Windows.Forms.GroupBox()
        Me.frameLineA1 = New System.Windows.Forms.GroupBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblAppraiser = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblLastMod = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.frameLeftA = New System.Windows.Forms.GroupBox()
        Me.cmbNeighId = New System.Windows.Forms.ComboBox()
        Me.txtCity = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.frameLine1 = New System.Windows.Forms.GroupBox()
        Me.frameRight = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.frameLeft.SuspendLayout()
        Me.frameLeftB.SuspendLayout()
        Me.frameLeftA.SuspendLayout()
        Me.frameRight.SuspendLayout()
        Me.MainMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameLeft
        '
        Me.frameLeft.BackColor = System.Drawing.SystemColors.Control
        Me.frameLeft.Controls.Add(Me.frameLeftB)
        Me.frameLeft.Controls.Add(Me.frameLeftA)
        Me.frameLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLeft.Location = New System.Drawing.Point(12, 31)
        Me.frameLeft.Name = "frameLeft"
        Me.frameLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLeft.Size = New System.Drawing.Size(413, 261)
        Me.frameLeft.TabIndex = 28
        Me.frameLeft.TabStop = False
        '
        'frameLeftB
        '
        Me.frameLeftB.BackColor = System.Drawing.SystemColors.Control
        Me.frameLeftB.Controls.Add(Me.frameLineA1)
        Me.frameLeftB.Controls.Add(Me.txtDescription)
        Me.frameLeftB.Controls.Add(Me.Label6)
        Me.frameLeftB.Controls.Add(Me.lblAppraiser)
        Me.frameLeftB.Controls.Add(Me.Label4)
        Me.frameLeftB.Controls.Add(Me.lblLastMod)
        Me.frameLeftB.Controls.Add(Me.Label2)
        Me.frameLeftB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameLeftB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLeftB.Location = New System.Drawing.Point(4, 88)
        Me.frameLeftB.Name = "frameLeftB"
        Me.frameLeftB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLeftB.Size = New System.Drawing.Size(405, 169)
        Me.frameLeftB.TabIndex = 4
        Me.frameLeftB.TabStop = False
        '
        'frameLineA1
        '
        Me.frameLineA1.BackColor = System.Drawing.SystemColors.Control
        Me.frameLineA1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameLineA1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLineA1.Location = New System.Drawing.Point(2, 128)
        Me.frameLineA1.Name = "frameLineA1"
        Me.frameLineA1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLineA1.Size = New System.Drawing.Size(401, 3)
        Me.frameLineA1.TabIndex = 27
        Me.frameLineA1.TabStop = False
        '
        'txtDescription
        '
        Me.txtDescription.AcceptsReturn = True
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Window
        Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDescription.Location = New System.Drawing.Point(9, 25)
        Me.txtDescription.MaxLength = 0
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDescription.Size = New System.Drawing.Size(389, 100)
        Me.txtDescription.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(7, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(81, 18)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Description:"
        '
        'lblAppraiser
        '
        Me.lblAppraiser.BackColor = System.Drawing.SystemColors.Control
        Me.lblAppraiser.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppraiser.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppraiser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAppraiser.Location = New System.Drawing.Point(250, 138)
        Me.lblAppraiser.Name = "lblAppraiser"
        Me.lblAppraiser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppraiser.Size = New System.Drawing.Size(69, 18)
        Me.lblAppraiser.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(224, 138)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(19, 18)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "by"
        '
        'lblLastMod
        '
        Me.lblLastMod.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastMod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastMod.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastMod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastMod.Location = New System.Drawing.Point(147, 138)
        Me.lblLastMod.Name = "lblLastMod"
        Me.lblLastMod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastMod.Size = New System.Drawing.Size(73, 18)
        Me.lblLastMod.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(47, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(75, 15)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Last Modified"
        '
        'frameLeftA
        '
        Me.frameLeftA.BackColor = System.Drawing.SystemColors.Control
        Me.frameLeftA.Controls.Add(Me.cmbNeighId)
        Me.frameLeftA.Controls.Add(Me.txtCity)
        Me.frameLeftA.Controls.Add(Me.Label8)
        Me.frameLeftA.Controls.Add(Me.Label7)
        Me.frameLeftA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameLeftA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLeftA.Location = New System.Drawing.Point(64, 9)
        Me.frameLeftA.Name = "frameLeftA"
        Me.frameLeftA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLeftA.Size = New System.Drawing.Size(286, 72)
        Me.frameLeftA.TabIndex = 3
        Me.frameLeftA.TabStop = False
        '
        'cmbNeighId
        '
        Me.cmbNeighId.FormattingEnabled = True
        Me.cmbNeighId.Location = New System.Drawing.Point(135, 12)
        Me.cmbNeighId.Name = "cmbNeighId"
        Me.cmbNeighId.Size = New System.Drawing.Size(141, 22)
        Me.cmbNeighId.Sorted = True
        Me.cmbNeighId.TabIndex = 0
        '
        'txtCity
        '
        Me.txtCity.AcceptsReturn = True
        Me.txtCity.BackColor = System.Drawing.SystemColors.Window
        Me.txtCity.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCity.Location = New System.Drawing.Point(101, 43)
        Me.txtCity.MaxLength = 0
        Me.txtCity.Name = "txtCity"
        Me.txtCity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCity.Size = New System.Drawing.Size(119, 20)
        Me.txtCity.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(41, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(55, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "City :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(11, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(117, 17)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Neighborhood ID :"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frameLine1
        '
        Me.frameLine1.BackColor = System.Drawing.SystemColors.Control
        Me.frameLine1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameLine1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLine1.Location = New System.Drawing.Point(9, 298)
        Me.frameLine1.Name = "frameLine1"
        Me.frameLine1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLine1.Size = New System.Drawing.Size(574, 3)
        Me.frameLine1.TabIndex = 26
        Me.frameLine1.TabStop = False
        '
        'frameRight
        '
        Me.frameRight.BackColor = System.Drawing.SystemColors.Control
        Me.frameRight.Controls.Add(Me.GroupBox5)
        Me.frameRight.Controls.Add(Me.GroupBox4)
        Me.frameRight.Controls.Add(Me.GroupBox3)
        Me.frameRight.Controls.Add(Me.GroupBox2)
        Me.frameRight.Controls.Add(Me.GroupBox1)
        Me.frameRight.Controls.Add(Me.btnClose)
        Me.frameRight.Controls.Add(Me.btnLoad)
        Me.frameRight.Controls.Add(Me.btnDelete)
        Me.frameRight.Controls.Add(Me.btnClear)
        Me.frameRight.Controls.Add(Me.btnUpdate)
        Me.frameRight.Controls.Add(Me.btnInsert)
        Me.frameRight.Controls.Add(Me.btnPrevious)
        Me.frameRight.Controls.Add(Me.btnNext)
        Me.frameRight.Controls.Add(Me.btnLast)
        Me.frameRight.Controls.Add(Me.btnFirst)
        Me.frameRight.Controls.Add(Me.btnSearch)
        Me.frameRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameRight.Location = New System.Drawing.Point(431, 31)
        Me.frameRight.Name = "frameRight"
        Me.frameRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameRight.Size = New System.Drawing.Size(138, 261)
        Me.frameRight.TabIndex = 2
        Me.frameRight.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox5.Location = New System.Drawing.Point(0, 45)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox5.Size = New System.Drawing.Size(139, 3)
        Me.GroupBox5.TabIndex = 32
        Me.GroupBox5.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox4.Location = New System.Drawing.Point(0, 85)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox4.Size = New System.Drawing.Size(139, 3)
        Me.GroupBox4.TabIndex = 31
        Me.GroupBox4.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(0, 125)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(139, 3)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(0, 165)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(139, 3)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(0, 205)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(139, 3)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClose.Location = New System.Drawing.Point(69, 214)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClose.Size = New System.Drawing.Size(57, 38)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnLoad
        '
        Me.btnLoad.BackColor = System.Drawing.SystemColors.Control
        Me.btnLoad.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnLoad.Enabled = False
        Me.btnLoad.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnLoad.Location = New System.Drawing.Point(12, 214)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnLoad.Size = New System.Drawing.Size(57, 38)
        Me.btnLoad.TabIndex = 3
        Me.btnLoad.Text = "&Load"
        Me.btnLoad.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.SystemColors.Control
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnDelete.Enabled = False
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDelete.Location = New System.Drawing.Point(69, 174)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnDelete.Size = New System.Drawing.Size(57, 22)
        Me.btnDelete.TabIndex = 13
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.SystemColors.Control
        Me.btnClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClear.Location = New System.Drawing.Point(12, 174)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClear.Size = New System.Drawing.Size(57, 22)
        Me.btnClear.TabIndex = 12
        Me.btnClear.Text = "Clea&r"
        Me.btnClear.UseVisualStyleBackColor = False
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.SystemColors.Control
        Me.btnUpdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnUpdate.Location = New System.Drawing.Point(69, 134)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnUpdate.Size = New System.Drawing.Size(57, 22)
        Me.btnUpdate.TabIndex = 11
        Me.btnUpdate.Text = "&Update"
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'btnInsert
        '
        Me.btnInsert.BackColor = System.Drawing.SystemColors.Control
        Me.btnInsert.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnInsert.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsert.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnInsert.Location = New System.Drawing.Point(12, 134)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnInsert.Size = New System.Drawing.Size(57, 22)
        Me.btnInsert.TabIndex = 10
        Me.btnInsert.Text = "&Insert"
        Me.btnInsert.UseVisualStyleBackColor = False
        '
        'btnPrevious
        '
        Me.btnPrevious.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrevious.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPrevious.Enabled = False
        Me.btnPrevious.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrevious.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnPrevious.Location = New System.Drawing.Point(69, 94)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnPrevious.Size = New System.Drawing.Size(57, 22)
        Me.btnPrevious.TabIndex = 9
        Me.btnPrevious.Text = "&Previous"
        Me.btnPrevious.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnNext.Enabled = False
        Me.btnNext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNext.Location = New System.Drawing.Point(12, 94)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnNext.Size = New System.Drawing.Size(57, 22)
        Me.btnNext.TabIndex = 8
        Me.btnNext.Text = "&Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnLast
        '
        Me.btnLast.BackColor = System.Drawing.SystemColors.Control
        Me.btnLast.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnLast.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnLast.Location = New System.Drawing.Point(69, 54)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnLast.Size = New System.Drawing.Size(57, 22)
        Me.btnLast.TabIndex = 7
        Me.btnLast.Text = "Las&t"
        Me.btnLast.UseVisualStyleBackColor = False
        '
        'btnFirst
        '
        Me.btnFirst.BackColor = System.Drawing.SystemColors.Control
        Me.btnFirst.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnFirst.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFirst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnFirst.Location = New System.Drawing.Point(12, 54)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnFirst.Size = New System.Drawing.Size(57, 22)
        Me.btnFirst.TabIndex = 6
        Me.btnFirst.Text = "&First"
        Me.btnFirst.UseVisualStyleBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSearch.Location = New System.Drawing.Point(41, 14)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSearch.Size = New System.Drawing.Size(57, 22)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "&Search"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(36, 308)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(39, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Status :"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Window
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(97, 308)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(421, 17)
        Me.lblStatus.TabIndex = 29
        Me.lblStatus.Text = "Initializing"
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(603, 24)
        Me.MainMenu.TabIndex = 30
        Me.MainMenu.Text = "MenuStrip1"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogFileToolStripMenuItem, Me.HelpToolStripMenuItem, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'LogFileToolStripMenuItem
        '
        Me.LogFileToolStripMenuItem.Name = "LogFileToolStripMenuItem"
        Me.LogFileToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LogFileToolStripMenuItem.Text = "&Log File"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(152, 22)
        Me.mnuAbout.Text = "&About..."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(603, 338)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.frameLeft)
        Me.Controls.Add(Me.frameLine1)
        Me.Controls.Add(Me.frameRight)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(9, 25)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Neighborhood Database"
        Me.frameLeft.ResumeLayout(False)
        Me.frameLeftB.ResumeLayout(False)
        Me.frameLeftB.PerformLayout()
        Me.frameLeftA.ResumeLayout(False)
        Me.frameLeftA.PerformLayout()
        Me.frameRight.ResumeLayout(False)
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbNeighId As System.Windows.Forms.ComboBox
    Friend WithEvents LogFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
