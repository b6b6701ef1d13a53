' Lists outward sale invoices in a date range that have no e-way bill transaction number yet, and
' shows the GST line breakdown of whichever invoice row is current. On load the form opens the
' database connection if it is closed, reads the company GSTIN and name, restores saved defaults
' and sets both dates to today. OK, or checking the outward option, runs FillINVOICE, which builds
' a filter from the form fields and the module-level codes, copies matching rows into the scratch
' table zzTmpEWayBill and binds them to GridInv. FillDetails then reloads GridInvoiceDet from
' SP1Gst for the current row, and GetSaleInvTotal sums it into the total labels. Moving between
' rows by click or arrow keys repeats that refresh, and a tick column lets rows be tagged.
Imports System.Data.SqlClient
Imports System.Net

Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

    Private Sub frmEWAYBILLS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The callback is set on the process-wide ServicePointManager, so it governs every HTTPS
        ' request the application makes after this form loads, not only the e-way bill calls.
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
        mUrl_EwayBills = gEWAYUrl
        If db.State = ConnectionState.Closed Then
            Dim blnReturn As Boolean = Connect()
            If blnReturn = True Then
            Else
                ' A failed connection is only logged and loading carries on, so the control query
                ' below then throws and is caught.
                CreateTextFile("Errlog_Connection.txt", "No Database Connectivity !!! Try later !", "ErrLog")
            End If
        End If


        Dim dr As SqlDataReader
        Try
            ' Only the first row of control is read; when the table is empty, mGSTNo and mCompName
            ' keep whatever values they already held.
            dr = gda.GetRecords("select gstno,compname1 from control")
            If dr.HasRows Then
                dr.Read()
                mGSTNo = dr("gstno")
                mCompName = dr("compname1")
            End If
            dr.Close()
        Catch ex As Exception
            ' This same connectivity message is written for any exception in this block, including
            ' a missing column or a DBNull value.
            CreateTextFile("GSTR1Errlog_Connection.txt", "No Database Connectivity !!! Try later !", "ErrLog")
        End Try
        ToolTip1.SetToolTip(btnBrowse, "Select Folder")
        cmbHSN.SelectedItem = "8"
        ClearLabels()

        PickDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)
        PickDefaults(Me, txtLocalCent, txtLocalCent.Text)
        PickDefaults(Me, txtRegUnreg, txtRegUnreg.Text)

        ' PickDate below overwrites both pickers with Now, so this assignment is replaced at once.
        dtpFrom.Value = Format(Now, "dd-MMM-yyyy")
        PickDate()
        InitGroupEwaySettings()

        ' Lets pending paint messages run before focus moves to the From date.
        Application.DoEvents()
        dtpFrom.Focus()
    End Sub

    ''' <summary>
    ''' Resets both pickers to the current date and time. From is set before To, so From is never
    ''' later than To, and the check in btnOk passes on a first run. Any failure is logged to
    ''' GSTR1PickDate.txt.
    ''' </summary>
    Private Sub PickDate()
        Dim lMnth As String
        Dim lYear As Integer
        lMnth = dtpFrom.Value.ToString("MMM")
        lYear = dtpFrom.Value.Year

        Try
            dtpFrom.Value = Now()
            dtpTo.Value = Now()
        Catch ex As Exception
            CreateTextFile("GSTR1PickDate.txt", ex.Message, "ErrLog")
        End Try
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' With neither direction chosen there is nothing to load, so the click does nothing.
        If rdOutward.Checked = False And rdInward.Checked = False Then Exit Sub

        ' The comparison includes time of day. From 10-Jan 09:00 with To 10-Jan 08:00 is rejected
        ' even though the SQL range uses dates only.
        If dtpFrom.Value > dtpTo.Value Then
            MessageBox.Show("From date cant't be greater than To date.", "DorreTra", MessageBoxButtons.OK)
            dtpFrom.Focus()
            Exit Sub
        End If

        btnOk.Cursor = Cursors.WaitCursor
        ' FillINVOICE builds its invoice query only for the outward option.
        If rdOutward.Checked Then
            GBInvoiceDetails.Text = "OUTWARD"
        End If
        FillINVOICE()
        btnOk.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds the invoice grid: it drops and recreates zzTmpEWayBill, applies the party-wise
    ''' amount threshold inside that table, reads it back sorted, pads the result and binds it, then
    ''' loads details for the first row. The scratch table is dropped again in every outcome.
    ''' </summary>
    Private Sub FillINVOICE()
        Dim dt As New DataTable
        Dim lFilterCond As String
        Dim lCaption As String = ""
        Dim lAddedInvCond As String = ""
        Dim strBillamt As String
        strBillamt = "" : lFilterCond = ""

        Try
            ' SELECT INTO below fails if the table already exists. The drop error is ignored
            ' because the table is normally absent.
            gda.InsertUpdateDeleteRecord("drop table zzTmpEWayBill")
        Catch ex As Exception
        End Try

        Try
            ' "R" keeps parties with a GSTIN whose invoice date is on or after ae.appdt, or have
            ' no appdt. "U" keeps parties with no GSTIN, or invoices dated before appdt. Any other
            ' value adds no registration filter.
            If txtRegUnreg.Text.Trim = "R" Then
                lFilterCond = lFilterCond & " and (a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null)) "
            ElseIf txtRegUnreg.Text.Trim = "U" Then
                lFilterCond = lFilterCond + " and (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) "
            End If

            If mAddInvoice Then
                ' mGSTvno is inserted verbatim into three IN lists, so it must already be a
                ' comma-separated list of SQL literals. An invoice matches if its GST number, the
                ' party code or the party GSTIN is in the list.
                lAddedInvCond = " and (s1.GSTvno in (" & mGSTvno & ") or a.altercode in (" + mGSTvno & ") or a.GSTNo in (" & mGSTvno & "))"
            End If
            ' A code of 0 means no filter. A non-zero customer, salesman, area or route code
            ' restricts the matching joined row by both its slcd and its code.
            If mCustCode <> 0 Then lFilterCond = lFilterCond & " and (ae.slcd='CL' and ae.code=" & mCustCode & " ) "
            If mSmanCode <> 0 Then lFilterCond = lFilterCond & " and (ms.slcd='SM' and ms.code=" & mSmanCode & " ) "
            If mAreaCode <> 0 Then lFilterCond = lFilterCond & " and (ma.slcd='AR' and ma.code=" & mAreaCode & " ) "
            If mRootCode <> 0 Then lFilterCond = lFilterCond & " and (mr.slcd='RT' and mr.code=" & mRootCode & " ) "

            ' "B" means both and skips the filter. Any other text must equal s1.localcent exactly,
            ' with quotes doubled.
            If txtLocalCent.Text.Trim() <> "B" Then lFilterCond = lFilterCond + " and s1.localcent = '" & txtLocalCent.Text.Trim().Replace("'", "''") & "' "

            ' Invoice-wise threshold: each invoice's own BillAmt must reach the amount. For
            ' example, "50000" appends " and GS.BillAmt >=50000". A zero or non-numeric amount
            ' adds nothing.
            If chkAmtInvWise.Checked Then
                If Val(txtBillAmt.Text) <> 0 Then
                    strBillamt = " and GS.BillAmt >=" & CDec(Val(txtBillAmt.Text))
                End If
            End If


            If rdOutward.Checked Then
                lCaption = "OUTWARD"
                ' The party comes from TrfAc when it is filled and does not start with '#',
                ' otherwise from s1.acno with s1.slcd. When acno is -1, Narr1 is shown as the
                ' name. The left join on eWayBillDet with TrnNo null drops invoices that already
                ' have a transaction number. Vtype is limited to S plus a digit or B, Z1 to Z9,
                ' ES, or BT with Lorc 'C'. The amt column is a 0 placeholder filled by the
                ' party-wise step.
                mStrsql = "select isnull(a.altercode,'') as altercode,case when s1.acno = -1 then s1.Narr1 else a.Name end as customerName, a.statecode,a.GSTNo as customerGSTIN,isnull(s1.GSTvno,'') as invoiceNo," & _
                "Convert(nvarchar,GS.vdt,103) as invoiceDate,GS.BillAmt as invoiceValue,s1.acno, GS.Vno as Vno,GS.Vtype as Vtype,0 as amt" & _
                " into zzTmpEWayBill from SP1GstSumm GS with (nolock)" & _
                " inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) " & _
                " inner join Acm a with (nolock) on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code)" & _
                " and case when (s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#')  then s1.slcd else a.slcd end  = a.slcd" & _
                " left join acmextra ae with (nolock) on s1.acno=ae.code " & _
                " left join Master ms with(nolock) on s1.Sman=ms.code and ms.slcd='SM'" & _
                " left join Master ma with(nolock) on s1.Area=ma.code and ma.slcd='AR'" & _
                " left join Master mr with(nolock) on s1.route=mr.code and mr.slcd='RT' " & _
                " left join eWayBillDet ew with(nolock) on s1.GSTvno=ew.DocNo " & _
                " where ew.TrnNo is null and (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) and GS.vdt between '" & _
                    Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'" & lAddedInvCond & lFilterCond & strBillamt &
                    " order by s1.vdt,s1.vno,a.name,a.altercode"
                gda.InsertUpdateDeleteRecord(mStrsql)

                ' Party-wise threshold, used when the invoice-wise box is unticked. Each row's amt
                ' becomes the total invoiceValue of its acno, and rows under the amount are
                ' deleted. For example, acno 12 with 30000 and 25000 gets amt 55000 and both rows
                ' stay at a 50000 threshold, while a party with one 40000 invoice is removed.
                If Val(txtBillAmt.Text) <> 0 And chkAmtInvWise.Checked = False Then
                    gda.InsertUpdateDeleteRecord("update z set amt =(select sum(invoiceValue) from zzTmpEWayBill z1 with (nolock) where z.acno=z1.acno group by acno) from zzTmpEWayBill z")
                    gda.InsertUpdateDeleteRecord("Delete from zzTmpEWayBill where amt <" & CDec(Val(txtBillAmt.Text)))
                End If

                ' invoiceDate is dd/mm/yyyy text (style 103), so it is converted back to datetime
                ' to sort by calendar date rather than by string.
                mStrsql = "select * from zzTmpEWayBill order by convert(datetime,invoicedate,103),vno,customername,altercode"
            End If

            dt = gda.GetDataTable(mStrsql)

            ' The count is taken before padding, so it shows only real invoices.
            lblTotalRec.Text = dt.Rows.Count
            ' The loop runs from Count to 15 inclusive, so the table always ends with 16 rows. For
            ' example, 3 rows get 13 blanks added. Blank rows hold DBNull, which FillDetails and
            ' chkTagAll treat as the end of the data.
            If dt.Rows.Count < 15 Then
                For i = dt.Rows.Count To 15
                    dt.Rows.Add(dt.NewRow)
                Next
            End If

            ' Unticking here fires chkTagAll_CheckedChanged, which clears every tick if the box
            ' was ticked before the new data is bound.
            chkTagAll.Checked = False
            GridInv.DataSource = dt
            AddDataGridColumns()

            ' Padding guarantees that row 0 exists. Making it current lets FillDetails read its
            ' voucher keys.
            GridInv.CurrentCell = GridInv.Item(0, 0)
            InitGridInv()
            FillDetails()
            GridInv.Focus()

        Catch ex As Exception
            ' The caption is still empty if the failure happened before the outward branch set it,
            ' giving "EWAYBILL_Errlog.txt".
            CreateTextFile("EWAYBILL" & lCaption & "_Errlog.txt", ex.Message, "ErrLog")
        Finally
            Try
                gda.InsertUpdateDeleteRecord("drop table zzTmpEWayBill")
            Catch ex As Exception
            End Try
            dt.Dispose()
            dt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The column names are the aliases from FillINVOICE's SELECT, so any renamed alias must be
    ''' changed here too. Vno, Vtype, acno and amt are hidden but stay bound, and FillDetails reads
    ''' Vno and Vtype by name.
    ''' </summary>
    Private Sub InitGridInv()
        With GridInv
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)

            .Columns("altercode").Width = 79
            .Columns("customerName").Width = 370
            .Columns("statecode").Width = 90
            .Columns("customerGSTIN").Width = 127
            .Columns("invoiceValue").Width = 110
            .Columns("invoiceNo").Width = 100
            .Columns("invoiceDate").Width = 75
            .Columns("invoiceValue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns("altercode").HeaderText = "Code"
            .Columns("customerName").HeaderText = "Customer Name"
            .Columns("statecode").HeaderText = "State Code"
            .Columns("customerGSTIN").HeaderText = "GSTIN"
            .Columns("invoiceValue").HeaderText = "Amount"
            .Columns("invoiceNo").HeaderText = "Invoice"
            .Columns("invoiceDate").HeaderText = "Date"
            .Columns("invoiceValue").HeaderText = "Amount"
            .Columns("Vno").Visible = False
            .Columns("Vtype").Visible = False
            .Columns("acno").Visible = False
            .Columns("amt").Visible = False

            .Columns("altercode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerName").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("statecode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerGSTIN").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceValue").SortMode = DataGridViewColumnSortMode.NotSortable
        End With
    End Sub


    ''' <summary>
    ''' Uses the current GridInv row's voucher number, type and date as the key into SP1Gst. On a
    ''' padding row, Vno is DBNull, so the query runs with 0 and empty strings instead.
    ''' </summary>
    Private Sub FillDetails()
        Dim lVno As Integer = 0
        Dim lVtype As String = ""
        Dim lVdt As String = ""

        Dim dt As DataTable = Nothing
        Try

            If Not IsDBNull(GridInv.Item("Vno", GridInv.CurrentRow.Index).Value) Then
                lVno = GridInv.Item("Vno", GridInv.CurrentRow.Index).Value
                lVtype = GridInv.Item("Vtype", GridInv.CurrentRow.Index).Value
                ' CDate parses the dd/mm/yyyy text using the current culture, and the result is
                ' reformatted to dd-MMM-yyyy for comparison with G.vdt.
                lVdt = Format(CDate(GridInv.Item("invoiceDate", GridInv.CurrentRow.Index).Value), "dd-MMM-yyyy")
            End If
            mStrsql = "select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate,G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate,G.CGSTAmt as cgstAmount," &
                " G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity,G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount" &
                " from SP1Gst G with (nolock) where G.vno=" + lVno.ToString + " and G.vtype='" + lVtype.Replace("'", "''") + "' and G.vdt='" + lVdt + "'"
            dt = gda.GetDataTable(mStrsql)

            ' Pads to 6 rows: Count to 5 inclusive. For example, 2 HSN lines get 4 blanks. The
            ' blank hsnsac cells mark where GetSaleInvTotal stops summing.
            If dt.Rows.Count < 5 Then
                For i = dt.Rows.Count To 5
                    dt.Rows.Add(dt.NewRow)
                Next
            End If

            GridInvoiceDet.DataSource = dt
            GridInvoiceDet.CurrentCell = GridInvoiceDet.Item(0, 0)
            GetSaleInvTotal()
            InitGridInvoiceDet(GridInvoiceDet)

        Catch ex As Exception
            CreateTextFile("GSTR1Filldetails_Errlog.txt", ex.Message, "ErrLog")
        Finally
            If dt IsNot Nothing Then dt.Dispose()
            dt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sums the detail rows from the top until the first row with a DBNull hsnsac, so any rows
    ''' after a gap are left out. For example, taxable values of 1000 and 500 followed by a blank
    ''' row show "1500.00". It runs only when the grid has more than one row, which padding ensures.
    ''' </summary>
    Private Sub GetSaleInvTotal()
        Dim lTaxableAmt As Decimal
        Dim lIgstTotal As Decimal
        Dim lCgstTotal As Decimal
        Dim lSgstTotal As Decimal
        Dim lCessTotal As Decimal
        Dim i As Integer
        Dim lLastRow As Integer
        If GridInvoiceDet.RowCount > 1 Then
            lTaxableAmt = 0.0 : lIgstTotal = 0.0 : lCgstTotal = 0.0 : lSgstTotal = 0.0 : lCessTotal = 0.0
            lLastRow = GridInvoiceDet.RowCount - 1

            For i = 0 To lLastRow
                If IsDBNull(GridInvoiceDet.Rows(i).Cells("hsnsac").Value) Then
                    Exit For
                End If
                lTaxableAmt = lTaxableAmt + GridInvoiceDet.Rows(i).Cells("taxablevalue").Value
                lIgstTotal = lIgstTotal + GridInvoiceDet.Rows(i).Cells("igstAmount").Value
                lCgstTotal = lCgstTotal + GridInvoiceDet.Rows(i).Cells("cgstAmount").Value
                lSgstTotal = lSgstTotal + GridInvoiceDet.Rows(i).Cells("sgstAmount").Value
                lCessTotal = lCessTotal + GridInvoiceDet.Rows(i).Cells("cessAmount").Value
            Next

            lblTaxableAmt.Text = Format(lTaxableAmt, "0.00")
            lblIgstAmt.Text = Format(lIgstTotal, "0.00")
            lblCgstAmt.Text = Format(lCgstTotal, "0.00")
            lblSgstAmt.Text = Format(lSgstTotal, "0.00")
            lblCessAmt.Text = Format(lCessTotal, "0.00")

            ' Each total label takes its column's width, while its left edge is a fixed pixel
            ' position below.
            lblTaxableAmt.Width = GridInvoiceDet.Columns("taxablevalue").Width
            lblIgstAmt.Width = GridInvoiceDet.Columns("igstAmount").Width
            lblCgstAmt.Width = GridInvoiceDet.Columns("cgstAmount").Width
            lblSgstAmt.Width = GridInvoiceDet.Columns("sgstAmount").Width
            lblCessAmt.Width = GridInvoiceDet.Columns("cessAmount").Width

            lblTaxableAmt.Left = 185
            lblIgstAmt.Left = 345
            lblCgstAmt.Left = 505
            lblSgstAmt.Left = 665
            lblCessAmt.Left = 885
        End If
    End Sub

    ''' <summary>
    ''' Formats any grid bound to FillDetails' SP1Gst aliases. The column names must match those
    ''' aliases exactly.
    ''' </summary>
    Private Sub InitGridInvoiceDet(ByVal lgrid As DataGridView)
        With lgrid
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)

            .Columns("hsnsac").Width = 188
            .Columns("taxablevalue").Width = 90
            .Columns("igstRate").Width = 60
            .Columns("igstAmount").Width = 100
            .Columns("cgstRate").Width = 60
            .Columns("cgstAmount").Width = 100

            .Columns("sgstRate").Width = 60
            .Columns("sgstAmount").Width = 100
            .Columns("quantity").Width = 60
            .Columns("cessRate").Width = 60
            .Columns("cessAmount").Width = 100

            .Columns("igstRate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("igstAmount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("cgstRate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("cgstAmount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("sgstRate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("sgstAmount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("quantity").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("cessRate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("cessAmount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("taxablevalue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns("hsnsac").HeaderText = "HSN Code"
            .Columns("taxablevalue").HeaderText = "Taxable"
            .Columns("igstRate").HeaderText = "IGST%"
            .Columns("igstAmount").HeaderText = "IGST Amt"
            .Columns("cgstRate").HeaderText = "CGST%"
            .Columns("cgstAmount").HeaderText = "CGST Amt"
            .Columns("sgstRate").HeaderText = "SGST%"
            .Columns("sgstAmount").HeaderText = "SGST Amt"
            .Columns("quantity").HeaderText = "Qty."
            .Columns("cessRate").HeaderText = "Cess%"
            .Columns("cessAmount").HeaderText = "Cess Amt"

            .Columns("igstRate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("igstAmount").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("cgstRate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("cgstAmount").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("sgstRate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("sgstAmount").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("quantity").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("cessRate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("cessAmount").SortMode = DataGridViewColumnSortMode.NotSortable
        End With
    End Sub

    ''' <summary>
    ''' Adds the tick column once. GridInv.Columns.Insert(9, ...) needs at least nine columns
    ''' already bound, which the invoice query supplies. Afterwards only Tag is editable. lInx runs
    ''' in step with the For Each order, so it indexes the same column as dgCol.
    ''' </summary>
    Private Sub AddDataGridColumns()
        Dim lInx As Integer = 0
        If Not GridInv.Columns.Contains("Tag") Then
            Dim ColTag As New DataGridViewCheckBoxColumn
            ColTag.HeaderText = ""
            ColTag.Width = 30
            ColTag.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ColTag.Name = "Tag"
            GridInv.Columns.Insert(9, ColTag)
            For Each dgCol As DataGridViewColumn In GridInv.Columns
                If dgCol.Name = "Tag" Then
                    GridInv.Columns(lInx).ReadOnly = False
                Else
                    GridInv.Columns(lInx).ReadOnly = True
                End If
                lInx += 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' A two-stage exit. While iFocus is 0, a press first closes an open find box. Otherwise it
    ''' resets the progress bar, hides the message, closes an open connection and sets iFocus to 1.
    ''' Only a press with iFocus non-zero closes the form.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If iFocus = 0 Then
            If gbFind.Visible Then
                gbFind.Visible = False
                GridInv.Focus()
                Exit Sub
            End If
            ProgressBar1.Value = 0
            ShowHideMessage(False, "Generating Data Please wait...")
            If db.State = ConnectionState.Open Then db.Close()
            dtpFrom.Focus()
            iFocus = 1
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when outward is checked and when it is unchecked, so switching
    ''' direction also reruns the load.
    ''' </summary>
    Private Sub rdOutward_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdOutward.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        btnOk_Click(Nothing, Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub GridInv_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridInv.CellClick
        FillDetails()
    End Sub

    Private Sub GridInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridInv.KeyDown
        If e.KeyCode = Keys.Down Then
            ' Suppressing the default arrow handling lets the row move and the detail refresh
            ' happen together. At the first or last row the selection stays put, but the details
            ' are still reloaded.
            e.SuppressKeyPress = True
            If GridInv.CurrentRow.Index < GridInv.RowCount - 1 Then
                GridInv.CurrentCell = GridInv.Item(0, GridInv.CurrentRow.Index + 1)
            End If
            GridInv_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Up Then
            e.SuppressKeyPress = True
            If GridInv.CurrentRow.Index > 0 Then
                GridInv.CurrentCell = GridInv.Item(0, GridInv.CurrentRow.Index - 1)
            End If
            GridInv_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F1 Or e.KeyCode = Keys.F Then
            gbFind.Width = 683
            gbFind.Height = 74
            gbFind.Location = New Point(164, 210)
            gbFind.Visible = True
            txtFind.Focus()
            mFindNext = False
        End If
    End Sub

    Private Sub chkTagAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagAll.CheckedChanged

        If chkTagAll.Checked Then
            For Each r As DataGridViewRow In GridInv.Rows
                ' Tagging stops at the first padding row. Real rows never have a DBNull invoiceNo,
                ' because the query applies isnull to it. Unticking clears every row, padding
                ' included.
                If IsDBNull(GridInv.Item("invoiceNo", r.Index).Value) Then Exit For
                CType(r.Cells("Tag"), DataGridViewCheckBoxCell).Value = True
            Next
        Else
            For Each r As DataGridViewRow In GridInv.Rows
                CType(r.Cells("Tag"), DataGridViewCheckBoxCell).Value = False
            Next
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim FolderDlg As FolderBrowserDialog
        Dim result As DialogResult
        Try
            ' The folder picker is used only in offline mode. In any other mode the click does
            ' nothing.
            If rdOffline.Checked Then
                FolderDlg = New FolderBrowserDialog

                FolderDlg.ShowNewFolderButton = True
                FolderDlg.RootFolder = Environment.SpecialFolder.Desktop
                result = FolderDlg.ShowDialog()
                ' txtFolderPath changes only when the dialog returns OK, so cancelling keeps the
                ' earlier path.
                If result = Windows.Forms.DialogResult.OK Then
                    txtFolderPath.Text = FolderDlg.SelectedPath
                    ' This is assigned only when a folder is chosen.
                    mFolderPath = FolderDlg.SelectedPath
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DorreTra", MessageBoxButtons.OK)
        End Try

    End Sub
End Class
