' Handles master-record selection, keystroke filtering and the start of e-way bill output on this
' form. The customer, salesman, area, root and transport code boxes resolve what is typed through
' FillMasterDetails, or through the search dialog when Enter is pressed on a blank box. Each
' resolved record's numeric code is kept in a form field (mCustCode, mSmanCode and so on), and the
' box shows its alternate code. ClearForm resets one pair to code 0 and the "00" placeholder.
' Output runs in a fixed order: btnUpload_Click checks the tagged bills and locks the selection,
' then btnSave_Click validates and either writes a JSON file (offline) or calls UploadData
' (online).
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

#Region "Master Search"
    ''' <summary>
    ''' Both radio buttons share this handler, and CheckedChanged fires for the one being cleared as
    ''' well as the one being set, so each branch also tests rb.Checked. Only the newly selected
    ''' button acts. Offline restores the remembered mFolderPath and re-enables browsing. Online
    ''' blanks the path and marks the browse button with a red "X".
    ''' </summary>
    Private Sub rdOffline_CheckedChanged(sender As Object, e As EventArgs) Handles rdOffline.CheckedChanged, rdOnline.CheckedChanged
        Dim rbName As String
        Dim rb As RadioButton = sender
        rbName = rb.Name.ToString
        If rbName = "rdOffline" And rb.Checked = True Then
            btnBrowse.Text = ""
            txtFolderPath.Text = mFolderPath
            btnBrowse.BackColor = Color.Transparent
            btnBrowse.Enabled = True
        ElseIf rbName = "rdOnline" And rb.Checked = True Then
            btnBrowse.Text = "X"
            txtFolderPath.Text = ""
            btnBrowse.ForeColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Resets one master pair to "no selection": the stored code becomes 0 and the box shows the
    ''' "00" placeholder that the key and leave handlers treat as empty. Any lType other than the
    ''' five listed leaves the form unchanged.
    ''' </summary>
    Private Sub ClearForm(lType As String)
        If lType = "CL" Then
            mCustCode = 0
            txtCustCode.Text = "00"
            txtCustName.Text = ""
        ElseIf lType = "SM" Then
            mSmanCode = 0
            txtSmanCode.Text = "00"
            txtSmanName.Text = ""
        ElseIf lType = "AR" Then
            mAreaCode = 0
            txtAreaCode.Text = "00"
            txtAreaName.Text = ""
        ElseIf lType = "RT" Then
            mRootCode = 0
            txtRootCode.Text = "00"
            txtRootName.Text = ""
        ElseIf lType = "TM" Then
            mTransCode = 0
            txtTransCode.Text = "00"
            txtTransName.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Runs when focus leaves any of the five code boxes. A "00" or blank entry clears that master
    ''' and stops. Any other text is looked up, except "--". FillMasterDetails writes "--" when a
    ''' record has no alternate code, so skipping it keeps such a record from being searched again
    ''' by that placeholder.
    ''' </summary>
    Private Sub txtCustCode_Leave(sender As Object, e As EventArgs) Handles txtCustCode.Leave, txtAreaCode.Leave, txtSmanCode.Leave, txtRootCode.Leave, txtTransCode.Leave
        Dim txt As TextBox = sender
        If txt.Name.ToString = "txtCustCode" AndAlso (txt.Text.Trim = "00" Or txt.Text.Trim = "") Then ClearForm("CL") : Exit Sub
        If txt.Name.ToString = "txtSmanCode" AndAlso (txt.Text.Trim = "00" Or txt.Text.Trim = "") Then ClearForm("SM") : Exit Sub
        If txt.Name.ToString = "txtAreaCode" AndAlso (txt.Text.Trim = "00" Or txt.Text.Trim = "") Then ClearForm("AR") : Exit Sub
        If txt.Name.ToString = "txtRootCode" AndAlso (txt.Text.Trim = "00" Or txt.Text.Trim = "") Then ClearForm("RT") : Exit Sub
        If txt.Name.ToString = "txtTransCode" AndAlso (txt.Text.Trim = "00" Or txt.Text.Trim = "") Then ClearForm("TM") : Exit Sub
        If txt.Name.ToString = "txtCustCode" And txt.Text.Trim <> "--" Then FillMasterDetails("CL", txt.Text.Trim)
        If txt.Name.ToString = "txtSmanCode" And txt.Text.Trim <> "--" Then FillMasterDetails("SM", txt.Text.Trim)
        If txt.Name.ToString = "txtAreaCode" And txt.Text.Trim <> "--" Then FillMasterDetails("AR", txt.Text.Trim)
        If txt.Name.ToString = "txtRootCode" And txt.Text.Trim <> "--" Then FillMasterDetails("RT", txt.Text.Trim)
        If txt.Name.ToString = "txtTransCode" And txt.Text.Trim <> "--" Then FillMasterDetails("TM", txt.Text.Trim)
    End Sub
    ''' <summary>
    ''' Resolves a master record by its alternate code and fills the matching code field, code box
    ''' and name box. Customers come from the acm table; every other type comes from master,
    ''' filtered by slcd equal to the type letters. Single quotes in the search text are doubled
    ''' before being embedded in the SQL. With no search text, or "--", no altercode filter is added
    ''' and the first returned row is used.
    ''' </summary>
    Private Sub FillMasterDetails(ByVal lType As String, Optional ByVal lSearch As String = "")
        Dim strSql As String = String.Empty
        Dim strCondn As String = ""
        Dim mCode As String = ""
        Dim mAltCode As String = ""
        Dim mName As String = ""
        Dim mCheck As Integer = 0
        Dim mTable As New DataTable
        Try
            ' Example: a search of O'NEIL becomes altercode='O''NEIL', which keeps the literal
            ' intact inside the query string.
            If lSearch <> "" And lSearch <> "--" Then strCondn = " and altercode='" & lSearch.Trim.Replace("'", "''") & "' "
            If lType.ToUpper = "CL" Then
                strSql = "select code,altercode,name from acm where slcd='" & lType & "' and name<>'' " & strCondn
            Else
                strSql = "select code,altercode,name from master where slcd='" & lType & "' and name<>'' " & strCondn
            End If
            mTable = gda.GetDataTable(strSql)
            ' Only the first matching row is used. On success, focus moves on to the next entry
            ' box in sequence (customer, salesman, area, root, local/central). The transport box
            ' has no fixed successor, so a Tab is sent instead.
            If mTable.Rows.Count > 0 Then
                mCode = mTable.Rows(0)("code").ToString
                mAltCode = mTable.Rows(0)("altercode").ToString
                mName = mTable.Rows(0)("name").ToString
                If lType.ToUpper = "CL" Then
                    mCustCode = mCode
                    ' A blank alternate code is shown as "--" rather than left empty. An empty box
                    ' would send a later Enter into the search-dialog branch.
                    txtCustCode.Text = IIf(mAltCode = "", "--", mAltCode)
                    txtCustName.Text = mName
                    txtSmanCode.Focus()
                ElseIf lType.ToUpper = "SM" Then
                    mSmanCode = mCode
                    txtSmanCode.Text = IIf(mAltCode = "", "--", mAltCode)
                    txtSmanName.Text = mName
                    txtAreaCode.Focus()
                ElseIf lType.ToUpper = "AR" Then
                    mAreaCode = mCode
                    txtAreaCode.Text = IIf(mAltCode = "", "--", mAltCode)
                    txtAreaName.Text = mName
                    txtRootCode.Focus()
                ElseIf lType.ToUpper = "RT" Then
                    mRootCode = mCode
                    txtRootCode.Text = IIf(mAltCode = "", "--", mAltCode)
                    txtRootName.Text = mName
                    txtLocalCent.Focus()
                ElseIf lType.ToUpper = "TM" Then
                    mTransCode = mCode
                    txtTransCode.Text = IIf(mAltCode = "", "--", mAltCode)
                    txtTransName.Text = mName
                    SendKeys.Send("{TAB}")
                End If
            Else
                If lType.ToUpper = "CL" Then
                    MessageBox.Show("Invalid Customer Code.", "DorreTra")
                    txtCustCode.Focus()
                ElseIf lType.ToUpper = "SM" Then
                    MessageBox.Show("Invalid Salesman Code.", "DorreTra")
                    txtSmanCode.Focus()
                ElseIf lType.ToUpper = "AR" Then
                    MessageBox.Show("Invalid Area Code.", "DorreTra")
                    txtAreaCode.Focus()
                ElseIf lType.ToUpper = "RT" Then
                    MessageBox.Show("Invalid Root Code.", "DorreTra")
                    txtRootCode.Focus()
                ElseIf lType.ToUpper = "TM" Then
                    MessageBox.Show("Invalid Transport Code.", "DorreTra")
                    txtTransCode.Focus()
                End If
                ' The failed type's fields are cleared only while at least one of the five stored
                ' codes is still 0. For example, with all five already resolved, an invalid new
                ' area code shows the message but keeps the previous area selection.
                If mCustCode = 0 Or mAreaCode = 0 Or mRootCode = 0 Or mSmanCode = 0 Or mTransCode = 0 Then ClearForm(lType.ToUpper)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DorreTra", MessageBoxButtons.OK)
        End Try
    End Sub
    ''' <summary>
    ''' Handles Enter, Up and Down for the code boxes and the three plain entry boxes. Enter on "00"
    ''' clears the master. Enter on a blank box opens the search dialog with the slcd to browse.
    ''' Enter on other text runs the lookup. The transport box is not wired here, so it is resolved
    ''' only through its Leave handler.
    ''' </summary>
    Private Sub txtCustCode_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCustCode.KeyDown, txtAreaCode.KeyDown, txtSmanCode.KeyDown, txtRootCode.KeyDown, txtLocalCent.KeyDown, txtRegUnreg.KeyDown, txtBillAmt.KeyDown
        Dim txt As TextBox = sender
        Dim txtName As String = txt.Name.ToString.Trim
        If e.KeyCode = Keys.Enter AndAlso txt.Text.Trim = "00" Then
            If txt.Name.ToString = "txtCustCode" Then ClearForm("CL")
            If txt.Name.ToString = "txtSmanCode" Then ClearForm("SM")
            If txt.Name.ToString = "txtAreaCode" Then ClearForm("AR")
            If txt.Name.ToString = "txtRootCode" Then ClearForm("RT")
            SendKeys.Send("{tab}")
        ElseIf e.KeyCode = Keys.Enter AndAlso txt.Text.Trim = "" Then
            If txtName = "txtCustCode" Then
                mCustCode = 0
                txtCustName.Text = ""
                frmMasterSearch.mSlcd = "CL"
                frmMasterSearch.ShowDialog()
                ' A stored code still at 0 after the dialog closes is treated as "nothing chosen",
                ' and the pair is reset.
                If mCustCode = 0 Then
                    ClearForm("CL")
                Else
                    txtSmanCode.Focus()
                End If
            ElseIf txtName = "txtSmanCode" Then
                mSmanCode = 0
                txtSmanName.Text = ""
                frmMasterSearch.mSlcd = "SM"
                frmMasterSearch.ShowDialog()
                If mSmanCode = 0 Then
                    ClearForm("SM")
                Else
                    txtAreaCode.Focus()
                End If
            ElseIf txtName = "txtAreaCode" Then
                mAreaCode = 0
                txtAreaName.Text = ""
                frmMasterSearch.mSlcd = "AR"
                frmMasterSearch.ShowDialog()
                If mAreaCode = 0 Then
                    ClearForm("AR")
                Else
                    txtRootCode.Focus()
                End If
            ElseIf txtName = "txtRootCode" Then
                mRootCode = 0
                txtRootName.Text = ""
                frmMasterSearch.mSlcd = "RT"
                frmMasterSearch.ShowDialog()
                If mRootCode = 0 Then
                    ClearForm("RT")
                Else
                    txtLocalCent.Focus()
                End If
            ElseIf txtName = "txtLocalCent" Or txtName = "txtRegUnreg" Or txtName = "txtBillAmt" Then
                SendKeys.Send("{Tab}")
            End If
            ' If the box is still blank after the branch above, focus is pulled back to it, which
            ' overrides the focus moves made just before.
            If txt.Text.Trim = "" Then txt.Focus()
        ElseIf e.KeyCode = Keys.Enter AndAlso txt.Text.Trim <> "00" Then
            If txtName = "txtCustCode" Then FillMasterDetails("CL", txt.Text.Trim)
            If txtName = "txtSmanCode" Then FillMasterDetails("SM", txt.Text.Trim)
            If txtName = "txtAreaCode" Then FillMasterDetails("AR", txt.Text.Trim)
            If txtName = "txtRootCode" Then FillMasterDetails("RT", txt.Text.Trim)
            If txtName = "txtLocalCent" Or txtName = "txtRegUnreg" Or txtName = "txtBillAmt" Then SendKeys.Send("{Tab}")
        ElseIf e.KeyCode = Keys.Up And (txtName = "txtSmanCode" Or txtName = "txtAreaCode" Or txtName = "txtRootCode" Or txtName = "txtLocalCent" Or txtName = "txtRegUnreg") Then
            SendKeys.Send("+{TAB}")
        ElseIf e.KeyCode = Keys.Down And (txtName = "txtCustCode" Or txtName = "txtAreaCode" Or txtName = "txtSmanCode" Or txtName = "txtRootCode") Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.Up And (txtName = "txtCustCode" Or txtName = "txtRegUnreg" Or txtName = "txtBillAmt") Then
            SendKeys.Send("+{TAB}")
        ElseIf e.KeyCode = Keys.Down And (txtName = "txtRegUnreg" Or txtName = "txtBillAmt" Or txtName = "txtLocalCent" Or txtName = "txtRootCode") Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Filters keystrokes per box, because KeyChar is a single character: local/central accepts
    ''' only c, l or b; registered/unregistered accepts only r, u or a; bill amount accepts only
    ''' digits and a dot. Enter and Backspace are always allowed. For example, typing "x" into
    ''' txtLocalCent sets Handled and the character is dropped.
    ''' </summary>
    Private Sub txtRegUnreg_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRegUnreg.KeyPress, txtLocalCent.KeyPress, txtBillAmt.KeyPress
        Dim txt As TextBox = DirectCast(sender, TextBox)
        Dim txtName As String = txt.Name.ToString
        If ((txtName = "txtLocalCent" And System.Text.RegularExpressions.Regex.IsMatch(e.KeyChar, "^[cClLbB]*$")) Or (txtName = "txtRegUnreg" And System.Text.RegularExpressions.Regex.IsMatch(e.KeyChar, "^[rRuUaA]*$")) Or (txtName = "txtBillAmt" And System.Text.RegularExpressions.Regex.IsMatch(e.KeyChar, "^[0-9.]*$")) Or e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Back)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
        ' Allows at most one decimal point in the bill amount. With "12.5" already present,
        ' another "." is found at index 2 and rejected. The test looks at the whole current text,
        ' including any selected part.
        If (txtName = "txtBillAmt") And e.KeyChar = "." AndAlso (TryCast(sender, TextBox)).Text.IndexOf("."c) > -1 Then
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Upload and Ewayfile Create"

    ''' <summary>
    ''' First step of output. It needs at least one tagged grid row, and in offline mode also a
    ''' folder path. An empty grid leaves mIsTag False, so it reports "Tag atleast One Bill". On
    ''' success it locks the month inputs, the upload button and the Tag column so the chosen bills
    ''' cannot change while the settings panel is open. It then loads the settings before showing
    ''' the panel.
    ''' </summary>
    Private Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click
        Dim mIsTag = False
        Cursor = Cursors.WaitCursor
        If GridInv.RowCount > 0 Then
            ' The folder path matters only for the offline JSON file; online mode skips this
            ' check.
            If txtFolderPath.Text.Trim = "" And rdOffline.Checked = True Then
                MessageBox.Show("Folder path can't be empty.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                btnBrowse.Focus()
                Cursor = Cursors.Default
                Exit Sub
            End If
            For i = 0 To GridInv.RowCount - 1
                If GridInv.Item("Tag", i).Value = True Then
                    mIsTag = True
                    Exit For
                End If
            Next
        End If
        Cursor = Cursors.Default
        If mIsTag = False Then
            MessageBox.Show("Tag atleast One Bill.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            chkTagAll.Focus()
            Exit Sub
        End If
        gBMonthInput.Enabled = False : btnUpload.Enabled = False : GridInv.Columns("Tag").ReadOnly = True
        BindEwaySettings()
        gbEwaySettings.Visible = True : cmbSupplyType.Focus()
    End Sub
    ''' <summary>
    ''' Checks the e-way settings fields in a fixed order and stops at the first empty one, focusing
    ''' it and returning False. The transport is checked through the stored mTransCode, not the text
    ''' box. Only when every field is present does it ask for confirmation, and only Yes returns
    ''' True.
    ''' </summary>
    Public Function ValidateForm() As Boolean
        Dim mSave As Boolean = False
        Dim ans As Integer = 0
        If txtPartyName.Text.Trim = "" Then
            MessageBox.Show("Enter Party Name.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPartyName.Focus() : Return False
        End If
        If txtPin.Text.Trim = "" Then
            MessageBox.Show("Enter Pin Code.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPin.Focus() : Return False
        End If
        If txtGSTIN.Text.Trim = "" Then
            MessageBox.Show("Enter GSTIN Number.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtGSTIN.Focus() : Return False
        End If
        If txtAddress1.Text.Trim = "" Then
            MessageBox.Show("Enter Party Address.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtAddress1.Focus() : Return False
        End If
        If txtPlace.Text.Trim = "" Then
            MessageBox.Show("Enter Place Name.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPlace.Focus() : Return False
        End If
        If txtDistance.Text.Trim = "" Then
            MessageBox.Show("Enter eWay from Distance.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDistance.Focus() : Return False
        End If
        If mTransCode = 0 Or mTransCode = Nothing Then
            MessageBox.Show("Enter Transport Name.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtTransCode.Focus() : Return False
        End If
        If txtTransId.Text.Trim = "" Then
            MessageBox.Show("Enter Transport Id.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtTransId.Focus() : Return False
        End If
        If txtTransDocNo.Text.Trim = "" Then
            MessageBox.Show("Enter Transport Document Number.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtTransDocNo.Focus() : Return False
        End If
        If txtVehicleNo.Text.Trim = "" Then
            MessageBox.Show("Enter Vehicle Number.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtVehicleNo.Focus() : Return False
        End If
        ans = MessageBox.Show("Do you want to Save ?", "DorreTra", MessageBoxButtons.YesNo)
        If ans = vbYes Then
            mSave = True
        ElseIf ans = vbNo Then
            mSave = False
        End If
        Return mSave
    End Function
    ''' <summary>
    ''' Second step of output. After a confirmed save it undoes the locks applied by btnUpload_Click
    ''' and hides the settings panel, then chooses the output by mode: CreateJsonFile when offline,
    ''' UploadData otherwise. When validation fails or the user answers No, the panel stays open and
    ''' the locks remain.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim mSave As Boolean = ValidateForm()
        If mSave = True Then
            gBMonthInput.Enabled = True : btnUpload.Enabled = True : gbEwaySettings.Visible = False
            GridInv.Columns("Tag").ReadOnly = False
            If rdOffline.Checked = True Then
                CreateJsonFile()
            Else
                UploadData()
            End If
        End If
    End Sub
#End Region

End Class
