<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainScreen))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.stsDay = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsDateTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.REGISTRATIONToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemGSTR1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.MenuItemGSTR2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemEWAYBills = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemUtility = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadNewVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.statusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.[Flat]
        Me.btnExit.Location = New System.Drawing.Point(1187, -25)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(38, 23)
        Me.btnExit.TabIndex = 1
        Me.btnExit.TabStop = False
        Me.btnExit.Text = "Button1"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'statusStrip1
        '
        Me.statusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stsDay, Me.stsMessage, Me.stsDateTime})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 613)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Size = New System.Drawing.Size(963, 22)
        Me.statusStrip1.TabIndex = 11
        Me.statusStrip1.Text = "StatusStrip1"
        '
        'stsDay
        '
        Me.stsDay.AutoSize = False
        Me.stsDay.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.stsDay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stsDay.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.stsDay.ForeColor = System.Drawing.Color.White
        Me.stsDay.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.stsDay.Name = "stsDay"
        Me.stsDay.Size = New System.Drawing.Size(150, 17)
        Me.stsDay.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'stsMessage
        '
        Me.stsMessage.AutoSize = False
        Me.stsMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.stsMessage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stsMessage.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.stsMessage.Name = "stsMessage"
        Me.stsMessage.Size = New System.Drawing.Size(660, 17)
        '
        'stsDateTime
        '
        Me.stsDateTime.AutoSize = False
        Me.stsDateTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.stsDateTime.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stsDateTime.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.stsDateTime.ForeColor = System.Drawing.Color.White
        Me.stsDateTime.Name = "stsDateTime"
        Me.stsDateTime.Size = New System.Drawing.Size(140, 17)
        Me.stsDateTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackgroundImage = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.GST16
        Me.MenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.REGISTRATIONToolStripMenuItem, Me.MenuItemGSTR1, Me.ToolStripTextBox2, Me.MenuItemGSTR2, Me.MenuItemEWAYBills, Me.MenuItemUtility})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.MdiWindowListItem = Me.MenuItemGSTR1
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(963, 28)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'REGISTRATIONToolStripMenuItem
        '
        Me.REGISTRATIONToolStripMenuItem.BackgroundImage = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.GST17
        Me.REGISTRATIONToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.REGISTRATIONToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.REGISTRATIONToolStripMenuItem.Name = "REGISTRATIONToolStripMenuItem"
        Me.REGISTRATIONToolStripMenuItem.Size = New System.Drawing.Size(94, 24)
        Me.REGISTRATIONToolStripMenuItem.Text = "REGISTRATION"
        '
        'MenuItemGSTR1
        '
        Me.MenuItemGSTR1.BackgroundImage = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.GST17
        Me.MenuItemGSTR1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuItemGSTR1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MenuItemGSTR1.Font = New System.Drawing.Font("Lucida Handwriting", 11.25!, System.Drawing.FontStyle.Bold)
        Me.MenuItemGSTR1.ForeColor = System.Drawing.Color.White
        Me.MenuItemGSTR1.Image = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.GST17
        Me.MenuItemGSTR1.Name = "MenuItemGSTR1"
        Me.MenuItemGSTR1.Size = New System.Drawing.Size(77, 24)
        Me.MenuItemGSTR1.Text = "GSTR1"
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        Me.ToolStripTextBox2.Size = New System.Drawing.Size(2, 24)
        '
        'MenuItemGSTR2
        '
        Me.MenuItemGSTR2.BackgroundImage = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.GST17
        Me.MenuItemGSTR2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuItemGSTR2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MenuItemGSTR2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.MenuItemGSTR2.ForeColor = System.Drawing.Color.White
        Me.MenuItemGSTR2.Name = "MenuItemGSTR2"
        Me.MenuItemGSTR2.Size = New System.Drawing.Size(75, 24)
        Me.MenuItemGSTR2.Text = "GSTR2"
        '
        'MenuItemEWAYBills
        '
        Me.MenuItemEWAYBills.BackgroundImage = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.GST17
        Me.MenuItemEWAYBills.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuItemEWAYBills.ForeColor = System.Drawing.Color.White
        Me.MenuItemEWAYBills.Name = "MenuItemEWAYBills"
        Me.MenuItemEWAYBills.Size = New System.Drawing.Size(116, 24)
        Me.MenuItemEWAYBills.Text = "EWAY BILLS"
        '
        'MenuItemUtility
        '
        Me.MenuItemUtility.BackgroundImage = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.GST17
        Me.MenuItemUtility.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuItemUtility.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MenuItemUtility.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DownloadNewVersionToolStripMenuItem})
        Me.MenuItemUtility.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.MenuItemUtility.ForeColor = System.Drawing.Color.White
        Me.MenuItemUtility.Name = "MenuItemUtility"
        Me.MenuItemUtility.Size = New System.Drawing.Size(95, 24)
        Me.MenuItemUtility.Text = "UTILITIES"
        '
        'DownloadNewVersionToolStripMenuItem
        '
        Me.DownloadNewVersionToolStripMenuItem.Name = "DownloadNewVersionToolStripMenuItem"
        Me.DownloadNewVersionToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.DownloadNewVersionToolStripMenuItem.Text = "Download Latest Version"
        '
        'MainScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.BackgroundImage = Global.ProjectDorreTraGSTRGartaRix.My.Resources.Resources.gst7
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(963, 635)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.statusStrip1)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "MainScreen"
        Me.Text = "DorreTraGSTRGartaRix"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents statusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stsMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stsDay As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stsDateTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents REGISTRATIONToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemGSTR1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBox2 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents MenuItemGSTR2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemUtility As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadNewVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemEWAYBills As System.Windows.Forms.ToolStripMenuItem
End Class
