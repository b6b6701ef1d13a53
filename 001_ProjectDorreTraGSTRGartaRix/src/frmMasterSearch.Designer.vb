<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMasterSearch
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.grdMasterDetails = New System.Windows.Forms.DataGridView()
        Me.grCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grAltecode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCancle = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdMasterDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Tan
        Me.GroupBox1.Controls.Add(Me.lblHeading)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.grdMasterDetails)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(662, 487)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lblHeading
        '
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.Color.Black
        Me.lblHeading.Location = New System.Drawing.Point(4, 10)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(653, 29)
        Me.lblHeading.TabIndex = 4
        Me.lblHeading.Text = "Master"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Tan
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtSearch)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 34)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(648, 52)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 18)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Search :"
        '
        'txtSearch
        '
        Me.txtSearch.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSearch.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.Location = New System.Drawing.Point(82, 18)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(558, 23)
        Me.txtSearch.TabIndex = 0
        '
        'grdMasterDetails
        '
        Me.grdMasterDetails.AllowUserToAddRows = False
        Me.grdMasterDetails.AllowUserToDeleteRows = False
        Me.grdMasterDetails.AllowUserToResizeColumns = False
        Me.grdMasterDetails.AllowUserToResizeRows = False
        Me.grdMasterDetails.BackgroundColor = System.Drawing.Color.White
        Me.grdMasterDetails.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdMasterDetails.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Maroon
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMasterDetails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdMasterDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMasterDetails.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.grCode, Me.grName, Me.grAltecode})
        Me.grdMasterDetails.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grdMasterDetails.EnableHeadersVisualStyles = False
        Me.grdMasterDetails.Location = New System.Drawing.Point(6, 88)
        Me.grdMasterDetails.MultiSelect = False
        Me.grdMasterDetails.Name = "grdMasterDetails"
        Me.grdMasterDetails.RowHeadersVisible = False
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.PeachPuff
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.grdMasterDetails.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.grdMasterDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grdMasterDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdMasterDetails.Size = New System.Drawing.Size(650, 396)
        Me.grdMasterDetails.TabIndex = 1
        '
        'grCode
        '
        Me.grCode.HeaderText = "Code"
        Me.grCode.Name = "grCode"
        Me.grCode.ReadOnly = True
        Me.grCode.Visible = False
        '
        'grName
        '
        Me.grName.HeaderText = "Name"
        Me.grName.Name = "grName"
        Me.grName.ReadOnly = True
        Me.grName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.grName.Width = 510
        '
        'grAltecode
        '
        Me.grAltecode.HeaderText = "AlterCode"
        Me.grAltecode.Name = "grAltecode"
        Me.grAltecode.ReadOnly = True
        Me.grAltecode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.grAltecode.Width = 120
        '
        'btnCancle
        '
        Me.btnCancle.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCancle.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancle.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancle.ForeColor = System.Drawing.Color.White
        Me.btnCancle.Location = New System.Drawing.Point(585, 491)
        Me.btnCancle.Name = "btnCancle"
        Me.btnCancle.Size = New System.Drawing.Size(84, 28)
        Me.btnCancle.TabIndex = 2
        Me.btnCancle.Text = "Exit"
        Me.btnCancle.UseVisualStyleBackColor = False
        '
        'frmMasterSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Tan
        Me.CancelButton = Me.btnCancle
        Me.ClientSize = New System.Drawing.Size(671, 522)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancle)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(20, 60)
        Me.Name = "frmMasterSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMasterSearch"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.grdMasterDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grdMasterDetails As System.Windows.Forms.DataGridView
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnCancle As System.Windows.Forms.Button
    Friend WithEvents grCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grAltecode As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
