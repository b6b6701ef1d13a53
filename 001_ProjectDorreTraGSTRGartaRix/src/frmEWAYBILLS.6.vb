' Builds e-way bill JSON files from the invoices ticked in GridInv, and also handles find-in-grid,
' keyboard navigation and input checks on the same form. CreateJsonFile walks the grid row by row.
' For each ticked invoice it drops two scratch tables and calls EwayBillsJson, which fills them
' with a SELECT INTO batch. It then reads the header rows back, attaches each header's matching
' item rows as an itemList array and writes the result into txtFolderPath. SqlText and SqlNumber
' prepare control values for splicing into that SQL. SearchGrid shares mFindText, mFoundRow and
' mFindNext with the find buttons and txtFind, so repeated searches continue from the last hit.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; for example
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Val reads the leading number and ignores the rest, and the invariant culture keeps a dot as
    ''' the decimal separator whatever the Windows locale; "12.5 km" gives "12.5", and blank or
    ''' non-numeric text gives "0".
    ''' </summary>
    Private Function SqlNumber(ByVal value As String) As String
        Return Val(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The progress bar advances once per grid row, ticked or not, so its maximum is the row count.
    ''' No file is written for an invoice when the query fails or returns no header rows.
    ''' </summary>
    Private Sub CreateJsonFile()
        Dim mUpload As Boolean
        Dim sJson As String = ""
        Dim sItemJson As String = ""
        Dim dtHD As New DataTable
        Dim dtItem As New DataTable
        Dim mFinaljson As String = ""

        Dim mInvValue As String = ""
        Dim lInvoiceNo As String = ""
        Dim mSelValue As String = ""
        Dim lSupplyType As String = ""

        Dim m As String
        Dim MaxCount As Integer
        Dim recCount1 As Integer

        m = ""
        lInvoiceNo = ""
        mInvValue = ""
        MaxCount = 500
        recCount1 = 500
        ' Read once, so the file names and the error log label match for the whole run; "O" names
        ' files Outward, and any other value names them Inward.
        lSupplyType = cmbSupplyType.SelectedValue.ToString()
        Application.DoEvents()
        Dim lRowCount As Integer = 0
        lRowCount = GridInv.RowCount
        ' Returns before the wait message and progress bar are shown, and before the Try block, so
        ' nothing needs undoing.
        If lRowCount = 0 Then
            Exit Sub
        End If
        ShowHideMessage(True, "Create Json data please wait !!!")
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = lRowCount
        Dim iRow As Integer = 0

        Dim mRefvno As String = ""
        Dim mRefvdt As String = ""

        Try
            For iRow = 0 To GridInv.RowCount - 1
                ProgressBar1.Value = ProgressBar1.Value + 1
                ' Ticked rows turn green as they are reached, and their invoice number is captured
                ' for the queries below.
                If GridInv.Item("Tag", iRow).Value = True Then
                    GridInv.Rows(iRow).DefaultCellStyle.ForeColor = Color.Green
                    GridInv.Rows(iRow).DefaultCellStyle.SelectionForeColor = Color.Green
                    lInvoiceNo = GridInv.Item("invoiceNo", iRow).Value.ToString()
                End If

                If GridInv.Item("Tag", iRow).Value = True Then
                    Try
                        ' SELECT INTO in the query batch creates these tables and fails if they
                        ' already exist, so any leftover copy is dropped first; the error raised
                        ' when a table is absent is ignored.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpOffEwayJson", 0)
                    Catch ex As Exception

                    End Try
                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpOffEwayJsonItems", 0)
                    Catch ex As Exception

                    End Try

                    ' The dates go in as day, abbreviated month and year text for a SQL BETWEEN,
                    ' and the captured invoice number narrows the set to that invoice.
                    mUpload = EwayBillsJson(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), lInvoiceNo)

                    If mUpload = True Then


                        ' Serializing the DataTable and parsing it back gives a JArray with one
                        ' object per header row, whose column names become the JSON property
                        ' names.
                        dtHD = gda.GetDataTable("select * from zzTmpOffEwayJson ")
                        sJson = JsonConvert.SerializeObject(dtHD)
                        Dim Headobj As JArray = JArray.Parse(sJson)

                        sJson = String.Empty
                        dtHD.Dispose()


                        Dim lDocNo As String = ""
                        Dim lDocDate As String = ""

                        For J = 0 To Headobj.Count - 1
                            lDocNo = Headobj.Item(J)("docNo").ToString()
                            lDocDate = Headobj.Item(J)("docDate").ToString()

                            ' Items are matched on the header's docNo and docDate text; both sides
                            ' use convert(...,103) in the same batch, so the dd/mm/yyyy strings
                            ' compare equal.
                            dtItem = gda.GetDataTable("select * from zzTmpOffEwayJsonItems where GSTvno ='" & SqlText(lDocNo) & "' and Vdt='" & SqlText(lDocDate) & "'")
                            ' Drops the two join columns so they do not appear inside itemList.
                            dtItem.Columns.Remove("GSTvno")
                            dtItem.Columns.Remove("Vdt")

                            sJson = JsonConvert.SerializeObject(Headobj.Item(J))
                            sItemJson = JsonConvert.SerializeObject(dtItem)

                            If lDocNo <> "" And sItemJson <> "" Then
                                ' Splices the item array into the header object: the header's
                                ' closing brace is cut off, the itemList property is added, and
                                ' the brace comes back with a trailing comma, so {"docNo":"A1"}
                                ' becomes {"docNo":"A1","itemList":[...]},
                                mFinaljson = mFinaljson + sJson
                                mFinaljson = Microsoft.VisualBasic.Left(mFinaljson, Len(mFinaljson) - 1)
                                mFinaljson = mFinaljson & ",""itemList"":" & sItemJson & "},"
                            End If

                            dtItem.Dispose()
                            sJson = ""
                            sItemJson = ""
                            lDocNo = ""
                        Next J


                    End If
                    lInvoiceNo = ""
                    MaxCount = MaxCount + recCount1
                End If
                ' This check sits inside the row loop, so each ticked invoice that produced bills
                ' is written to its own file straight away, and the buffer is then emptied.
                If mFinaljson <> "" Then
                    ' Cuts the final "}," and wraps the result: {a,"itemList":[x]}, becomes
                    ' {"billLists":[{a,"itemList":[x]}]}, with the cut brace restored by the
                    ' closing text.
                    mFinaljson = mFinaljson.Substring(0, mFinaljson.Length - 2)
                    mFinaljson = "{""billLists"":[" & mFinaljson & "}]}"
                    ' The timestamp runs down to ten-thousandths of a second, which keeps the
                    ' names of files written one after another apart.
                    System.IO.File.WriteAllText(txtFolderPath.Text & "\\" & "EWAYBILL_" & IIf(lSupplyType = "O", "Outward", "Inward") & "_" & Date.Now.ToString("dd-MM-yyHHmmssffff") & ".json", mFinaljson)
                    mFinaljson = ""
                End If
            Next
        Catch ex As Exception
            ' Frame 0 of an exception trace built with file info gives the line where the
            ' exception was thrown. That line is logged with the message, and colons are stripped
            ' from the timestamp because Windows file names cannot contain them.
            Dim newST As StackTrace = New StackTrace(ex, True)
            CreateTextFile("EWAYBILL_" & lSupplyType & "_Errlog_" & Replace(Date.Now, ":", "") & ".txt", ex.Message + vbCrLf & " STACK " & newST.GetFrame(0).GetFileLineNumber().ToString, "ErrLog")
        Finally
            ' Runs after success or failure: it hides the wait message, resets the bar and drops
            ' both scratch tables so the next run starts clean.
            dtHD.Dispose()
            dtHD = Nothing
            ShowHideMessage(False, "Generating Data Please wait...")

            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
            Try
                gda.InsertUpdateDeleteRecord("drop table zzTmpOffEwayJson", 0)
            Catch ex As Exception

            End Try
            Try
                gda.InsertUpdateDeleteRecord("drop table zzTmpOffEwayJsonItems", 0)
            Catch ex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Runs a two-statement SELECT INTO batch for one invoice. It returns True only when the batch
    ''' raises no exception; on error it shows the message and returns False, and CreateJsonFile
    ''' then skips that invoice.
    ''' </summary>
    Function EwayBillsJson(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String) As Boolean
        EwayBillsJson = False
        Dim mSql As String = ""
        Dim mAddcond As String
        mAddcond = String.Empty
        Dim mType As String = cmbSupplyType.SelectedValue.ToString()
        Try

            ' Both modes join SP1GstSumm, Salepurchase1, Acm and acmextra with the same
            ' voucher-type and date filters. Each row is paired with every row of control, which
            ' supplies the company fields; the modes differ in column names and shape.
            If rdOnline.Checked = True Then
                ' The party comes from TrfAc when it is set, otherwise from acno, matched as text
                ' together with the same slcd. A company pin of null or 0 becomes 0. Here gstvno
                ' goes into the IN list as given, so it must already be SQL list text. Item HSN
                ' keeps mHSNno characters as an int. Transport details repeat on every item row,
                ' and a blank distance or document number becomes NULL.
                mSql = "select '" + SqlText(mCompName) + "' as company_name,'" + SqlText(mType) + "' as supply_type," &
                       "'" & SqlText(cmbSubType.Text.ToString()) & "' as supply_subtype,'" & SqlText(cmbDocType.Text.ToString()) & "' as doc_type," &
                       "GS.GSTvno as inum " &
                       " ,Convert(nvarchar,GS.Vdt,103) as idt,GS.BillAmt as val,'' as vcode,c.Compname1 as vname," &
                       "c.GSTNo as vtin,c.Address as v_address_1,c.Address1 as v_address_2 " &
                       " ,c.City as v_place,isnull(Case when c.Pin is null or c.Pin=0 then NULL else convert(int,c.Pin) End,0) as v_pin_code," &
                       "left(c.GSTNo,2) as v_state,Convert(nvarchar,s1.acno) as ccode,a.Name as cname,a.GSTNo as ctin,a.address as c_address_1 " &
                       " ,a.address1 as c_address_2,case when ae.city is null or ae.city<>'' then ae.city else isnull(a.address3,'') end as c_place," &
                       "case when ae.PIN is null or ae.PIN=0 then null else convert(int,ae.PIN) End as c_pin_code " &
                       " ,convert(int,Left(a.StateCode,2)) as c_state into zzTmpEwayJson from SP1GstSumm GS with (nolock) " &
                       "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) " &
                       " inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno)" &
                       " else s1.TrfAc end = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd " &
                       " left join acmextra ae with (nolock) on s1.acno=ae.code,control c with(nolock) " &
                       " where (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) " &
                       "and GS.vdt between '" & dtfrom & "' and '" & dtto & "' " & mAddcond &
                       " and s1.GSTvno in (" & gstvno & ") ;" &
                       " " &
                       " select GS.GSTvno as [GSTvno],convert(varchar,M.code) as product_code,M.name as product_name,M.name as [desc]," &
                       "case when G.HSNCode is null then NULL else convert(int,left(G.HSNCode," & mHSNno & ")) End as hsn_sac,'PAC' as uqc,convert(int,G.TotQty) as qty " &
                       " ,g.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper + G.GSTCessPer) as rt,G.IGSTAmt as iamt ," &
                       "g.CGSTAmt as camt,G.SGSTAmt as samt " &
                       " ,G.GSTCessAmt as csamt," & cmbTransMode.SelectedValue & " as tmode," & IIf(txtDistance.Text.Trim() = "", "NULL", SqlNumber(txtDistance.Text.Trim())) & " as tdistance,'" & SqlText(mTransCode) & "' as tcode," &
                       "'" & SqlText(txtGSTIN.Text.Trim()) & "' as ttin,'" & SqlText(txtTransName.Text.Trim()) & "' as tname " &
                       " ," & IIf(txtTransDocNo.Text.Trim() = "", "NULL", SqlNumber(txtTransDocNo.Text.Trim())) & " as tinum,replace('" & dtpTransDate.Value.ToString("dd-MM-yyyy") & "','-','/') as tdate," &
                       "'" & SqlText(txtVehicleNo.Text.Trim()) & "' as tvnum into zzTmpEwayJsonItems from SP1Gst G with (nolock)  " &
                       " inner join SP1GstSumm GS with (nolock)on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " &
                       "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) " &
                       " left join master M with (nolock) on (G.HSNCode=M.altercode and G.CGSTPer = M.CGST and G.SGSTPer=M.SGST and G.IGSTPer = M.IGST and M.slcd = 'HC') " &
                       " where (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) and GS.vdt between '" & dtfrom & "' and '" &
                       dtto & "' " & mAddcond & " and S1.GSTvno in (" & gstvno & ") "

            Else
                ' subSupplyType and transMode are inserted without quotes, so their selected
                ' values must be numeric. A blank distance becomes 0. The "/" in the date format
                ' is the culture's separator in .NET, so the SQL replace turns any '-' back into
                ' '/'. gstvno is quoted as a single value.
                mSql = "select 'Excel' as genMode ,c.GSTNo as userGstin,'" + SqlText(mType) + "' as supplyType," &
                       cmbSubType.SelectedValue.ToString() & " as subSupplyType,'" & SqlText(cmbDocType.Text.ToString()) & "' as docType," &
                       "s1.GSTvno as docNo  ,convert(nvarchar,s1.Vdt,103) as docDate,c.GSTNo as fromGstin " &
                       " ,c.Compname1 as fromTrdName,c.Address as fromAddr1,c.Address1 as fromAddr2  ,c.City as fromPlace,c.Pin as fromPincode," &
                       "Left(c.GSTNo,2) as fromStateCode,a.GSTNo as toGstin,a.Name as toTrdName, a.address as toAddr1 " &
                       " ,a.address1 as toAddr2,a.address3 as toPlace,case when ae.PIN is null or ae.PIN=0 then null else ae.PIN End as toPincode," &
                       "left(a.StateCode,2) as toStateCode,convert(decimal(18,2),GS.BillAmt) as totalValue " &
                       " ,convert(decimal(18,2),GS.CGSTTax) as cgstValue,convert(decimal(18,2),GS.SGSTTax) as sgstValue," &
                       "convert(decimal(18,2),GS.IGSTTax) as igstValue,convert(decimal(18,2),GS.GstTCess) as cessValue," & cmbTransMode.SelectedValue & " as transMode " &
                       " ," & IIf(txtDistance.Text.Trim() = "", 0, SqlNumber(txtDistance.Text.Trim)) & " as transDistance,'" & SqlText(txtTransName.Text.Trim()) & "' as transporterName," &
                       "'" & SqlText(txtTransId.Text.Trim()) & "' as transporterId,'" & SqlText(txtTransDocNo.Text.Trim()) & "' as transDocNo," &
                       " replace('" & dtpTransDate.Value.ToString("dd/MM/yyyy") & "','-','/') as transDocDate,'" & SqlText(txtVehicleNo.Text.Trim()) & "' as vehicleNo " &
                       " into zzTmpOffEwayJson from SP1GstSumm GS with (nolock) " &
                       "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) " &
                       " inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno)" &
                       " else s1.TrfAc end = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd " &
                       " left join acmextra ae with (nolock) on s1.acno=ae.code,control c with(nolock) where " &
                       "(GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) " &
                       " and GS.vdt between '" & dtfrom & "' and '" & dtto & "' " & mAddcond & " and s1.GSTvno in ( '" & SqlText(gstvno) & "');" &
                       " " &
                       " select s1.GSTvno,Convert(nvarchar,S1.Vdt,103) as [Vdt],ROW_NUMBER() OVER(ORDER BY (SELECT 1)) as itemNo," &
                       "'DRUGS AND MEDICINES' as productName,'DRUGS AND MEDICINES' as productDesc,left(G.HSNCode," & mHSNno & ") as hsnCode," &
                       "convert(int,G.TotQty) as quantity,'NUMBERS/UNITS' as qtyUnit,Convert(decimal(18,2),g.GSTOn) as taxableAmount " &
                       " ,Convert(decimal(18,2),G.SGSTPer) as sgstRate,Convert(decimal(18,2),G.CGSTPer) as cgstRate,Convert(decimal(18,2),G.IGSTPer) as igstRate," &
                       "Convert(decimal(18,2),G.GSTCessPer) as cessRate " &
                       " into zzTmpOffEwayJsonItems from SP1Gst G with (nolock)  " &
                       " inner join SP1GstSumm GS with (nolock)on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " &
                       "inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) " &
                       " where (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) and GS.vdt between '" & dtfrom & "' and '" &
                       dtto & "' and s1.GSTvno in ('" & SqlText(gstvno) & "') "
            End If
            ' Both statements run in one call, so the header and item tables are created together
            ' or the exception reports the failure.
            gda.InsertUpdateDeleteRecord(mSql, 0)
            EwayBillsJson = True
        Catch ex As Exception
            EwayBillsJson = False
            MsgBox(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Leaves mFindNext set so SearchGrid continues after the previous hit.
    ''' </summary>
    Private Sub btnFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindNext.Click
        If GridInv.RowCount > 0 Then
            mFindNext = True
            SearchGrid()
        End If
    End Sub

    Sub SearchGrid()
        ' mFindText holds the last searched text and mFoundRow the last matched row. Changing the text restarts
        ' the search at the first row, while Find Next continues after mFoundRow.
        If mFindText <> Trim(txtFind.Text) Then mFindNext = False
        If mFindNext = False Then mFindText = Trim(txtFind.Text)
        If mFindNext = False Then mFoundRow = -1 : 'find first row
        If Trim(mFindText) <> "" Then
            Dim nStart As Integer = mFoundRow
            mFoundRow = -1
            ' Stops at the first row whose invoiceNo is DBNull; rows below it are not searched.
            For k = nStart + 1 To GridInv.Rows.Count - 1
                If IsDBNull(GridInv.Item("invoiceNo", k).Value) Then Exit For
                ' A row matches when the text occurs in its code, name, GSTIN, invoice number or
                ' state code joined with spaces, or when the search text is a nonzero number equal
                ' to the invoice value; "1200" finds an invoiceValue of 1200 as well as any field
                ' containing 1200.
                If (InStr(GridInv.Item("altercode", k).Value + " " + GridInv.Item("customerName", k).Value + " " + GridInv.Item("customerGSTIN", k).Value + " " + GridInv.Item("invoiceNo", k).Value + " " + GridInv.Item("statecode", k).Value + " ", mFindText) <> 0) Or IIf(Val(mFindText) = 0, False, Val(GridInv.Item("invoiceValue", k).Value) = Val(mFindText)) Then
                    mFoundRow = k
                    mFindNext = True
                    Exit For
                End If
            Next
        End If

        gbFind.Visible = False
        ' mFoundRow is -1 when nothing matched after the last hit, and in that case the next search starts
        ' from the top again.
        If mFoundRow = -1 Then
            MsgBox(" Not Found", MsgBoxStyle.Information)
            GridInv.Focus()
            mFindNext = False
        Else
            GridInv.CurrentCell = GridInv.Item(0, mFoundRow)
            GridInv.Focus()
            ' Selecting a row five above the hit first scrolls that row into view, so the hit
            ' lands with rows showing above it. A match at row 20 brings row 15 into view before
            ' row 20 is selected; matches at row 13 or above are selected directly.
            If mFoundRow > 13 Then
                GridInv.CurrentCell = GridInv.Item(0, mFoundRow - 5)
            Else
                GridInv.CurrentCell = GridInv.Item(0, mFoundRow)
            End If
            ' The final selection is column 1 of the matched row.
            GridInv.CurrentCell = GridInv.Item(1, mFoundRow)
            GridInv.Focus()


        End If
    End Sub

    Private Sub txtFind_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.GotFocus
        txtFind.SelectAll()
    End Sub

    Private Sub txtFind_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        ''Enter Press
        e.KeyChar = UCase(e.KeyChar)
        If e.KeyChar = Chr(13) Then SearchGrid()
        'Esc Press
        If e.KeyChar = Chr(27) Then gbFind.Visible = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        gbFind.Visible = False
        GridInv.Focus()
    End Sub

    Private Sub btnFindOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindOk.Click
        If GridInv.RowCount > 0 Then
            ' Clearing mFindNext makes SearchGrid start again from the first row.
            mFindNext = False
            SearchGrid()
        End If
    End Sub

    ''' <summary>
    ''' Enter and Down move to the next control and Up to the previous one; "+" in SendKeys stands
    ''' for Shift.
    ''' </summary>
    Private Sub rdOutward_KeyDown(sender As Object, e As KeyEventArgs) Handles rdOutward.KeyDown, rdInward.KeyDown, rdOffline.KeyDown, rdOnline.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.Up Then
            SendKeys.Send("+{TAB}")
        ElseIf e.KeyCode = Keys.Down Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub dtpFrom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpFrom.KeyDown, dtpTo.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub ClearLabels()
        lblTaxableAmt.Text = ""
        lblIgstAmt.Text = ""
        lblCgstAmt.Text = ""
        lblSgstAmt.Text = ""
        lblCessAmt.Text = ""
    End Sub
    ''' <summary>
    ''' One handler serves all four controls and always checks them in the same order: txtLocalCent,
    ''' txtRegUnreg, txtBillAmt, then cmbHSN. Validating any of them therefore cancels and sends
    ''' focus to the first empty one.
    ''' </summary>
    Private Sub txtRegUnreg_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRegUnreg.Validating, cmbHSN.Validating, txtBillAmt.Validating, txtLocalCent.Validating
        If txtLocalCent.Text.Trim = "" Then
            e.Cancel = True
            txtLocalCent.Focus()
        ElseIf txtRegUnreg.Text.Trim() = "" Then
            e.Cancel = True
            txtRegUnreg.Focus()
        ElseIf txtBillAmt.Text.Trim = "" Then
            e.Cancel = True
            txtBillAmt.Focus()
        ElseIf cmbHSN.SelectedIndex < 0 Then
            e.Cancel = True
            cmbHSN.Focus()
        End If
    End Sub
    Private Sub dtpFrom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.GotFocus
        ' iFocus is 1 only while dtpFrom has focus, or while a mouse press on Exit takes it away.
        iFocus = 1
    End Sub

    Private Sub dtpFrom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.LostFocus
        ' MousePosition is in screen coordinates, so the button's client rectangle is converted to
        ' screen coordinates before the test.
        If Not (MouseButtons = MouseButtons.Left AndAlso btnExit.RectangleToScreen(btnExit.ClientRectangle).Contains(MousePosition)) Then iFocus = 0
    End Sub
    Private Sub dtpTo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtpTo.Validating
        ' Cancelling keeps focus in dtpTo until the range is valid.
        If dtpFrom.Value > dtpTo.Value Then
            e.Cancel = True
            System.Windows.Forms.MessageBox.Show("From date cant't be greater than To date.", "DorreTra", MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub cmbHSN_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHSN.SelectedIndexChanged
        ' mHSNno is the character count for left(G.HSNCode, ...) in both queries; choosing 4 keeps
        ' the first four characters of each code.
        mHSNno = cmbHSN.SelectedItem.ToString()
    End Sub
End Class
