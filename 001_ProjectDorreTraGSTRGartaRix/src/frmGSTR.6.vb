' Shows, for a chosen month, one of several views of outgoing GST data (B2B sales, B2C sales,
' credit and debit notes, exports, or the upload status of each) and lists the matching invoices
' with their HSN lines and totals. Each invoice view first rebuilds the work table
' zzTmpUploadGSTR1 through FillB2bSale, FillDNCN or FillExport. FillSALE_INVOICE then reads that
' table grouped by invoice, and FillDetails reads it again for the selected invoice, so the table
' has to be refilled before either of them reads it. All SQL goes through the module's RunSql on
' the shared connection, with the GSTIN, branch, HSN digit count and date range bound as @p0 to
' @p4. The radio buttons reload each view once per switch, and several temporary objects are
' dropped when the form closes.
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The name of the view button handled last. CheckedChanged also fires for the button that is
    ''' cleared, so comparing names reloads each switch once.
    ''' </summary>
    Private mOldEvent As String = ""

    Private Sub frmGSTR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If db.State = ConnectionState.Closed Then
            ' A failed connection is only logged, so the form still opens; later RunSql calls try
            ' Connect again.
            If Connect() = False Then
                CreateTextFile("Errlog_Connection.txt", "No Database Connectivity !!! Try later !")
            End If
        End If

        ' Addresses for saving, fetching, deleting and saving amended copies of each document
        ' kind; each fetch address ends in transid= so that an id can be appended.
        mUrl_SaleInvoice = "https://api.karvygst.com/Save/GSTR1SalesInvoice"
        mUrl_GetSaleInvoice = "https://api.karvygst.com/GetData/SalesInvoice?transid="
        mUrl_SaleDelete = "http://api2.karvygst.com/Delete/GSTR1DeleteSalesInvoice"
        mUrl_SaleInvoiceAmended = "https://api2.karvygst.com/Save/GSTR1SalesInvoiceAmended"

        mUrl_SaleCdn = "https://api.karvygst.com/Save/GSTR1SalesCDN"
        mUrl_GetSaleCdn = "https://api.karvygst.com/GetData/SalesCDN?transid="
        mUrl_CdnDelete = "http://api2.karvygst.com/Delete/GSTR1DeleteSalesCDN"
        mUrl_SaleCdnAmended = "http://api2.karvygst.com/Save/GSTR1SalesCDNAmended"

        mUrl_SaleExport = "https://api.karvygst.com/Save/GSTR1SalesExportInvoice"
        mUrl_GetSaleExport = "https://api.karvygst.com/GetData/ExportSalesInvoice?transid="
        mUrl_ExportDelete = "https://api.karvygst.com/Delete/GSTR1DeleteSalesExportInvoice"
        mUrl_SaleExportAmended = "https://api.karvygst.com/Save/GSTR1SalesExportInvoiceAmended"

        Try
            ' gGSTNo is bound as processgstin on every row the fill procedures write; if control
            ' has no row, it keeps its earlier value.
            Dim dRead As SqlClient.SqlDataReader = gda.GetRecords("select gstno from control")
            If dRead.HasRows Then
                dRead.Read()
                gGSTNo = dRead.Item("gstno").ToString
            End If
            dRead.Close()
        Catch ex As Exception
            CreateTextFile("GSTR1Errlog_Connection.txt", "No Database Connectivity !!! Try later !")
        End Try

        ' "8" is selected first, so its index is what gets stored on the first run; PickDefaults
        ' then replaces it with any index saved for this form, and the number shown is how many
        ' leading HSN digits the fill queries keep.
        cmbHSN.SelectedItem = "8"
        PickDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)

        ' PickMonth fills the year and month boxes before PickDate reads their selections; called
        ' the other way round, PickDate would find nothing selected and its Catch would hide that.
        PickMonth()
        PickDate()
        GridInvoice.Focus()
    End Sub

    Private Sub frmGSTR_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The HSN choice is stored as an index, the same form that PickDefaults read on load.
        UpdateDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)
        DropTempTables()
        If db.State = ConnectionState.Open Then
            db.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each drop runs on its own, so a missing object does not stop the others from being dropped.
    ''' </summary>
    Private Sub DropTempTables()
        DropIfThere("drop procedure [ResultGSTR1]")
        DropIfThere("drop type [TableType]")
        DropIfThere("drop table zzTmpGSTR1Result")
        DropIfThere("drop table zzTmpUploadGSTR")
        DropIfThere("drop table zzTmpUploadItemsGSTR")
    End Sub

    ''' <summary>
    ''' The first press closes an open panel, or else puts the focus on the From date; a press from
    ''' there closes the form.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' iFocus is 1 only while dtpFrom has the focus, as set by its GotFocus and LostFocus
        ' handlers.
        If iFocus = 0 Then
            If gbGetSaleInvoice.Visible = True Then
                gbGetSaleInvoice.Visible = False
                ' Leaving the status panel returns to the B2C view; its CheckedChanged reloads the
                ' list unless B2C was already the last view handled.
                rdB2C.Checked = True
                GridInvoice.Focus()
                Exit Sub
            ElseIf gbFind.Visible = True Then
                gbFind.Visible = False
                GridInvoice.Focus()
                Exit Sub
            End If
            ProgressBar1.Value = 0
            ShowHideMessage(False, "Generating Data Please wait...")
            ' The next query reopens db through Connect, so closing it here costs only a
            ' reconnect.
            If db.State = ConnectionState.Open Then
                db.Close()
            End If
            dtpFrom.Focus()
            iFocus = 1
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reloads whichever view is checked; the radio handlers call it with Nothing for both
    ''' arguments, so it must not rely on sender or e.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        btnOk.Cursor = Cursors.WaitCursor
        If rdB2C.Checked = True Then
            Label8.Text = "Total No. of Records (B2C) :"
            GBInvoiceDetails.Text = "B2C INVOICE"
            lblInvoiceNo.Text = "B2C INV.NO./ CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("INVOICE", "B2C")
        ElseIf rdB2B.Checked = True Then
            Label8.Text = "Total No. of Records (B2B) :"
            GBInvoiceDetails.Text = "B2B INVOICE"
            lblInvoiceNo.Text = "B2B INV.NO. / CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("INVOICE", "B2B")
        ElseIf rdExportView.Checked = True Then
            Label8.Text = "Total No. of Records (EXPORTS) :"
            GBInvoiceDetails.Text = "SALE EXPORT"
            lblInvoiceNo.Text = "EXPORT INV.NO. / CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("EXPORT")
        ElseIf rdCdnView.Checked = True Then
            Label8.Text = "Total No. of Records (CDN) :"
            GBInvoiceDetails.Text = "SALE CDN"
            lblInvoiceNo.Text = "CDN INV.NO. / CODE / GSTIN :"
            gbGetSaleInvoice.Visible = False
            FillSALE_INVOICE("CDN")
        ElseIf rdSaleStatus.Checked = True Then
            GBInvoiceDetails.Text = "SALE INVOICE STATUS"
            SetgbGetSaleInvoice()
            GetSale_Invoices_Status("INVOICE")
        ElseIf rdCdnStatus.Checked = True Then
            GBInvoiceDetails.Text = "SALE CDN STATUS"
            SetgbGetSaleInvoice()
            GetSale_Invoices_Status("CDN")
        ElseIf rdExportStatus.Checked = True Then
            GBInvoiceDetails.Text = "SALE EXPORT STATUS"
            SetgbGetSaleInvoice()
            GetSale_Invoices_Status("EXPORT")
        End If
        btnOk.Cursor = Cursors.Default
    End Sub

    Private Sub rdB2B_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdB2B.CheckedChanged, rdB2C.CheckedChanged, rdExportView.CheckedChanged, rdCdnView.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        Dim lname As String = CType(sender, RadioButton).Name
        ' A switch between views clears the added-invoice list (mGSTvno, mAddInvoice), so the new
        ' list starts unfiltered; the status handler below does not clear them.
        If lname <> mOldEvent Then
            mGSTvno = ""
            mAddInvoice = False
            btnOk_Click(Nothing, Nothing)
            mOldEvent = lname
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub rdSaleStatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdSaleStatus.CheckedChanged, rdExportStatus.CheckedChanged, rdCdnStatus.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        Dim lname As String = CType(sender, RadioButton).Name
        If lname <> mOldEvent Then
            btnOk_Click(Nothing, Nothing)
            mOldEvent = lname
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpload.Click
        ' Padding rows have DBNull in invoiceNo, so Upload on a padding row does nothing.
        If IsDBNull(GridInvoice.Item("invoiceNo", GridInvoice.CurrentRow.Index).Value) Then Exit Sub
        btnUpload.Cursor = Cursors.WaitCursor
        ' Each view sends its own amendment box.
        If rdB2C.Checked = True Then
            UploadDataPRISAVO("B2C", "", ChkShowSaleAmend.Checked)
        ElseIf rdB2B.Checked = True Then
            UploadDataPRISAVO("B2B", "", ChkShowSaleAmend.Checked)
        ElseIf rdCdnView.Checked = True Then
            UploadDataPRISAVO("CDN", "", chkShowCDNAmend.Checked)
        ElseIf rdExportView.Checked = True Then
            UploadDataPRISAVO("EXPORT", "", chkShowExpAmend.Checked)
        End If
        btnUpload.Cursor = Cursors.Default
    End Sub

    Private Sub btnCreateExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreateExcel.Click
        btnCreateExcel.Cursor = Cursors.WaitCursor
        ' DBNull in the first row means the list holds only padding rows, so no Excel is made.
        If Not IsDBNull(GridInvoice.Item(1, 0).Value) Then
            ShowHideMessage(True, "Generating Data Please wait...")
            ' Only the B2B, B2C and note views produce Excel here; in any other view only the
            ' status message appears and is cleared.
            If rdB2B.Checked = True Or rdB2C.Checked = True Then
                ExcelB2BorB2C()
            ElseIf rdCdnView.Checked = True Then
                ExcelCNDN()
            End If
            ShowHideMessage(False, "Generating Data Please wait...")
        End If
        btnCreateExcel.Cursor = Cursors.Default
    End Sub

    Private Sub GridInvoice_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridInvoice.CellClick
        ' Every click reloads the detail grid for the current row.
        FillDetails()
    End Sub

    Private Sub GridInvoice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridInvoice.KeyDown
        If e.KeyCode = Keys.Down Then
            ' SuppressKeyPress stops the grid's own move, so the row changes exactly once;
            ' FillDetails is then run directly, because setting CurrentCell from code raises no
            ' CellClick.
            e.SuppressKeyPress = True
            ' At the last row the current cell stays put, and the detail grid is still refreshed.
            If GridInvoice.CurrentRow.Index < (GridInvoice.RowCount - 1) Then
                GridInvoice.CurrentCell = GridInvoice(0, GridInvoice.CurrentRow.Index + 1)
            End If
            GridInvoice_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Up Then
            e.SuppressKeyPress = True
            If GridInvoice.CurrentRow.Index > 0 Then
                GridInvoice.CurrentCell = GridInvoice(0, GridInvoice.CurrentRow.Index - 1)
            End If
            GridInvoice_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F1 Then
            ' The find panel is opened at a fixed size and position.
            gbFind.Width = 683
            gbFind.Height = 74
            gbFind.Location = New Point(164, 210)
            gbFind.Visible = True
            txtFind.Focus()
            mFindNext = False
        ElseIf e.KeyCode = Keys.F3 And rdCdnView.Checked = True Then
            If IsDBNull(GridInvoice.Item("invoiceNo", GridInvoice.CurrentRow.Index).Value) = True Then
                Exit Sub
            End If
            ' The month and list groups are disabled while the reference panel is open; Esc goes
            ' to the panel's Exit through CancelButton.
            gBMonthInput.Enabled = False
            GBInvoiceDetails.Enabled = False
            Me.CancelButton = BtnExitRef
            FraUpdateRef.Width = 579
            FraUpdateRef.Height = 58
            FraUpdateRef.Location = New Point(213, 180)
            FraUpdateRef.Visible = True
            TxtInvoiceRef.Focus()
        End If
    End Sub

    Private Sub dtpFrom_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles dtpFrom.GotFocus
        ' btnExit_Click reads this flag to decide whether its next press closes the form.
        iFocus = 1
    End Sub

    Private Sub dtpFrom_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dtpFrom.KeyDown, dtpTo.KeyDown
        ' Enter on either date picker moves on to the next control, as Tab would.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{tab}")
    End Sub

    Private Sub dtpFrom_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles dtpFrom.LostFocus
        iFocus = 0
    End Sub

    ''' <summary>
    ''' Fills zzTmpUploadGSTR1 for the view (Vno1 1 B2B, 2 B2C, 3 CDN, 4 Export) and lists its
    ''' invoices with their totals. Notes and the returns among exports count negative.
    ''' </summary>
    Private Sub FillSALE_INVOICE(ByVal lFlag As String, Optional ByVal lSaleType As String = "", Optional ByVal lShowAll As Boolean = False)
        Dim lDtTmp As DataTable
        Dim lDtTmp1 As DataTable
        Dim lVno1 As Integer
        ' lSign multiplies each listed invoice value in SQL: "1" for B2B and B2C; for notes a DN
        ' of 500 lists as -500 and a CN of 300 as 300; for exports BE, SR, CN and R-digit types
        ' turn negative.
        Dim lSign As String = "1"
        ' Only notes sign their tax totals; for exports lSumSign stays "1", so export taxes sum
        ' unsigned.
        Dim lSumSign As String = "1"
        Dim lRef As String = ""

        ' Totals are reset first, so a failed query leaves zeros instead of the previous view's
        ' figures.
        lblTotInvAmt.Text = "0.00"
        lblTotTaxable.Text = "0.00"
        lblTotTaxAmt.Text = "0.00"
        lblTotIgstAmt.Text = "0.00"
        lblInvTot.Text = "0.00"
        lblCgstTot.Text = "0.00"
        lblSgstTot.Text = "0.00"
        lbligsttot.Text = "0.00"

        Try
            If lFlag = "INVOICE" Then
                FillB2bSale()
                ' vno1 marks the rows of each view: 1 B2B, 2 B2C, 3 notes, 4 exports, the same
                ' values the fill procedures write.
                lVno1 = IIf(rdB2B.Checked, 1, 2)
            ElseIf lFlag = "CDN" Then
                FillDNCN()
                lVno1 = 3
                lSign = "case when vtyp in ('DN') or Vtyp Like 'R[0-9]' then -1 else 1 end"
                lSumSign = lSign
                ' Notes also return the original invoice number, which is added to both the select
                ' list and the group by.
                lRef = ",RefGstVno"
            ElseIf lFlag = "EXPORT" Then
                FillExport()
                lVno1 = 4
                lSign = "case when vtyp in ('BE','SR','CN') or Vtyp Like 'R[0-9]' then -1 else 1 end"
            End If

            ' Groups the HSN lines back into one row per invoice; invoiceValue carries the sign
            ' for display, invoiceValue1 the raw amount, and IdResult 'F' shows as Failed.
            mStrsql = "select Altercode as altercode,PartyName as customerName,statecode,GSTNo as customerGSTIN,GSTvno as invoiceNo," & _
                "convert(varchar(10),vdt,103) as invoiceDate,(Amt * " & lSign & ") as invoiceValue," & _
                "case when IdResult = 'F' then 'Failed' else '' end as Status,Vno as Vno,Vtyp as Vtype,Amt as invoiceValue1" & lRef & _
                " from zzTmpUploadGSTR1 where vno1=@p0" & _
                " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp" & lRef & _
                " order by PartyName,vdt,Vtyp,vno"
            lDtTmp = RunSql(mStrsql, lVno1)
            lDtTmp1 = RunSql("select isnull(sum(GSTOn * " & lSumSign & "),0) as taxable,isnull(sum(CGSTAmt * " & lSumSign & "),0) as Cgstamt," & _
                "isnull(sum(SGSTAmt * " & lSumSign & "),0) as Sgstamt,isnull(sum(IGSTAmt * " & lSumSign & "),0) as Igstamt," & _
                "isnull(sum(CGSTAmt),0) as Cgstamt1,isnull(sum(SGSTAmt),0) as Sgstamt1,isnull(sum(IGSTAmt),0) as Igstamt1" & _
                " from zzTmpUploadGSTR1 where vno1=@p0", lVno1)
            lblTotalRec.Text = lDtTmp.Rows.Count

            If lDtTmp.Rows.Count > 0 Then
                ' The invoice total keeps its sign, while the three tax labels show the absolute
                ' value of signed sums; for example, CGST of 90 on a DN and 30 on a CN sums to -60
                ' and shows as 60.
                lblTotInvAmt.Text = Format(Convert.ToDouble(lDtTmp.Compute("SUM(invoiceValue)", "")), "0.00")
                lblTotTaxable.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Cgstamt)", ""))), "0.00")
                lblTotTaxAmt.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Sgstamt)", ""))), "0.00")
                lblTotIgstAmt.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Igstamt)", ""))), "0.00")

                ' This second set of labels sums the raw amounts without any sign and shows their
                ' absolute values.
                lblInvTot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp.Compute("SUM(invoiceValue1)", ""))), "0.00")
                lblCgstTot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Cgstamt1)", ""))), "0.00")
                lblSgstTot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Sgstamt1)", ""))), "0.00")
                lbligsttot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Igstamt1)", ""))), "0.00")
            End If

            ' Pads the list with blank rows: 3 results add rows for i = 3 to 15, that is 13 rows,
            ' for 16 in all; 15 or more results get no padding, and the DBNull cells of blank rows
            ' are how the other handlers recognise them.
            If lDtTmp.Rows.Count < 15 Then
                For i As Integer = lDtTmp.Rows.Count To 15
                    lDtTmp.Rows.Add(lDtTmp.NewRow())
                Next
            End If

            GridInvoice.DataSource = lDtTmp
            ' Because of the padding, row 0 always exists, even when the query returned nothing.
            GridInvoice.CurrentCell = GridInvoice.Item(0, 0)
            InitGridInvoice()
            ' The detail grid is filled for row 0, so it matches the first listed invoice.
            FillDetails()
            GridInvoice.Focus()
        Catch ex As Exception
            ' One log per view, for example GSTR1FillCDN_Errlog.txt.
            CreateTextFile("GSTR1Fill" & lFlag & "_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' The condition that limits a list to the invoices named in txtAddInvoice (number, party code
    ''' or GSTIN).
    ''' </summary>
    Private Function AddedInvoices() As String
        ' mGSTvno is placed into the SQL as it stands, so it must already be a comma list of
        ' quoted values; each value is tried as invoice number, party code and GSTIN, and the
        ' query must use the aliases s and A.
        Return " and (s.GSTvno in (" & mGSTvno & ") or A.altercode in (" & mGSTvno & ") or A.GSTNo in (" & mGSTvno & "))"
    End Function

    Private Sub FillB2bSale()
        Dim lstrsql As String
        Dim lSCheck As String = ""
        Dim lSCheck1 As String = ""

        ' The table is rebuilt by SELECT INTO on each fill, so the earlier copy has to go first.
        DropIfThere("drop table zzTmpUploadGSTR1")

        Try
            If ChkEsAdd.Checked = True Then
                ' With ChkEsAdd checked, vouchers of type ES are taken as well.
                lSCheck1 = " or s.vtyp='ES'"
            End If

            ' Status filter: with Amend checked only 'A'; otherwise, unless Show All is checked or
            ' an added list is in use, B2B takes blank or 'F' and B2C only blank.
            If ChkShowSaleAmend.Checked = True Then
                lSCheck = " and sp1.IdResult = 'A' "
            ElseIf ChkShowAllSale.Checked = False And mAddInvoice = False And rdB2B.Checked = True Then
                lSCheck = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
            ElseIf ChkShowAllSale.Checked = False And mAddInvoice = False And rdB2C.Checked = True Then
                lSCheck = " and sp1.IdResult = ''"
            End If
            If ChkShowAllSale.Checked = True And ChkShowSaleAmend.Checked = True Then
                ' Show All together with Amend asks only for '#'.
                lSCheck = " and sp1.IdResult = '#'"
            End If

            ' B2C is reported without the party's GSTIN; the B2B list and the status view keep it.
            lstrsql = "select s.vdt,s.vtyp,s.vno,isnull(a.altercode,'') as Altercode,case when s.acno = -1 then s.Narr1 else a.Name end as PartyName,a.statecode," & _
                IIf(rdB2C.Checked, "case when a.gstno <> '' then '' else a.GSTNo end as GSTNo", "a.GSTNo") & "," & _
                "isnull(s.GSTvno,'') as GstVno,s.amt,s.amt01,s.taxamt,sp1.IdResult,@p0 as processgstin,@p1 as branchcode," & _
                "isnull(s.rem2,'') as Rem2,isnull(s.rem1,'') as Rem1,s.Rem1dt,left(sg.hsncode,@p2) as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston," & _
                "sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,0 as Vno1,ae.appdt,s.mRefVdt,s.mRefvtype,s.mRefvno,s.GSTVnoParty,s.GSTVnoPartyDT,sp1.TransId,sp1.UploadMsg,s.Localcent " & _
                "into zzTmpUploadGSTR1 " & _
                "from Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt and s.vtyp=sg.vtype and s.vno=sg.vno " & _
                "inner join Sp1GstSumm sp1 on s.vdt=sp1.vdt and s.vtyp=sp1.vtype and s.vno=sp1.vno " & _
                "inner join Acm a on s.acno = a.code and s.slcd = a.slcd left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd " & _
                "where s.vdt >= @p3 and s.vdt <= @p4 " & _
                "and (s.vtyp like 'S[0-9B]' or s.vtyp like 'Z[1-9]'" & lSCheck1 & " or (s.vtyp like 'BT' and s.Localcent = 'C')) " & _
                "and (s.Status <> 'C' or s.Status is null) and s.vno > 0" & lSCheck & IIf(mAddInvoice, AddedInvoices(), "")
            ' B2B takes parties with a GSTIN whose appdt is empty or not after the voucher date;
            ' B2C takes the rest, so a voucher dated the 5th for a party whose appdt is the 10th
            ' goes to B2C.
            If rdB2B.Checked = True Then
                lstrsql = lstrsql & " and (a.GSTno <> '' and (s.vdt >= ae.appdt or ae.appdt is null))"
            ElseIf rdB2C.Checked = True Then
                lstrsql = lstrsql & " and (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and s.vdt < ae.appdt))"
            End If
            ' @p2 is the HSN digit count: with 4, HSN 30049099 is cut to 3004.
            RunSql(lstrsql, gGSTNo & "", gBranch & "", CInt(cmbHSN.Text), dtpFrom.Value.Date, dtpTo.Value.Date)

            If rdB2B.Checked = True Then
                ' Sales entered as journals (VS) carry the customer on trndet, not on Acm.
                If mAddInvoice = True Then
                    ' With an added list, lSCheck is replaced rather than extended, so journal
                    ' rows are matched on invoice number or GSTIN alone; otherwise they keep the
                    ' status filter built above, which also uses the alias sp1.
                    lSCheck = " and (sp1.GSTvno in (" & mGSTvno & ") or s.GSTNo in (" & mGSTvno & "))"
                End If
                ' Journal rows are written with vno1 1; taxamt is the sum of the three taxes, and
                ' cess is written as 0.
                RunSql("insert into zzTmpUploadGSTR1(vdt,vtyp,vno,Altercode,PartyName,statecode,GSTNo,GstVno,amt,IdResult,processgstin,branchcode,hsncode," & _
                    "cgstper,sgstper,igstper,gston,cgstamt,sgstamt,igstamt,taxamt,gstcessper,gstcessamt,TotQty,VNO1,TransId,UploadMsg,GSTvnoParty) " & _
                    "select s.vdt,s.vtype,s.vno,'',s.suppname,s.statecode,s.GSTNo,sp1.GSTvno,s.dramt,sp1.IdResult,@p0,@p1,left(sg.hsncode,@p2)," & _
                    "sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.cgstamt+sg.sgstamt+sg.igstamt,0,0,sg.TotQty,1,sp1.TransId,sp1.UploadMsg,s.pbillno " & _
                    "from SP1GstSumm sp1 inner join trndet s on s.Vdt = sp1.Vdt and s.vtype = sp1.Vtype and s.Vno = sp1.vno " & _
                    "inner join Sp1gst sg on s.Vdt = sg.Vdt and s.vtype = sg.Vtype and s.Vno = sg.vno " & _
                    "where s.GSTno <> '' and s.vtype = 'VS' and s.vdt between @p3 and @p4" & lSCheck,
                    gGSTNo & "", gBranch & "", CInt(cmbHSN.Text), dtpFrom.Value.Date, dtpTo.Value.Date)
                ' Sets vno1 on every row, including those from the select into, which wrote 0.
                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set vno1=1", 0)
            ElseIf rdB2C.Checked = True Then
                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set vno1=2", 0)
            End If
        Catch ex As Exception
            CreateTextFile("FillB2BSale_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' Credit and debit notes (and the expiry returns when asked), with the original invoice set on
    ''' each note (RefGstVno, RefGstVdt). In the status view every note is taken.
    ''' </summary>
    Private Sub FillDNCN()
        Dim lSCheck As String = ""
        Dim lSCheck1 As String = ""

        DropIfThere("drop table zzTmpUploadGSTR1")

        Try
            ' Expiry returns (trntype BE) join the list of types only when this box is checked.
            If ChkAddExpiry.Checked = True Then
                lSCheck = ",'BE'"
            End If
            ' The status filter applies only in the note view, so the status view takes every
            ' note.
            If chkShowCDNAmend.Checked = True Then
                lSCheck1 = " and sp1.IdResult = 'A' "
            ElseIf chkShowAllCDN.Checked = False And rdCdnView.Checked = True Then
                lSCheck1 = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
            End If
            If mAddInvoice = True Then
                lSCheck1 = lSCheck1 & AddedInvoices()
            End If

            ' s11 is a left join, so a note whose original invoice is not found keeps RefGstVno
            ' and RefGstVdt null; CN and DN vouchers count only with slcd1 SA, and only rows with
            ' rcm 'N' are taken.
            RunSql("select s.vdt,s.vtyp,s.vno,isnull(a.altercode,'') as Altercode,case when s.acno = -1 then s.Narr1 else a.Name end as PartyName,a.statecode,a.GSTNo," & _
                "isnull(s.GSTvno,'') as GstVno,s.amt,s.amt01,s.taxamt,sp1.IdResult,@p0 as processgstin,@p1 as branchcode," & _
                "isnull(s.rem2,'') as Rem2,isnull(s.rem1,'') as Rem1,s.Rem1dt,left(sg.hsncode,@p2) as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston," & _
                "sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,3 as Vno1,ae.appdt,s.mRefVdt,s.mRefvtype,s.mRefvno,s.GSTVnoParty,s.GSTVnoPartyDT," & _
                "sp1.TransId,sp1.UploadMsg,s.Localcent,s11.gstvno as RefGstVno,s11.vdt as RefGstVdt " & _
                "into zzTmpUploadGSTR1 " & _
                "from Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt and s.vtyp=sg.vtype and s.vno=sg.vno " & _
                "left join Salepurchase1 s11 on s.mrefvdt=s11.vdt and s.mrefvtype=s11.vtyp and s.mrefvno=s11.vno " & _
                "inner join Sp1GstSumm sp1 on s.vdt=sp1.vdt and s.vtyp=sp1.vtype and s.vno=sp1.vno " & _
                "inner join Acm a on s.acno=a.code and s.slcd = a.slcd left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd " & _
                "where s.vdt >= @p3 and s.vdt <= @p4 and (s.status is null or s.status <> 'C') and s.trntype in ('SR','DN','CN'" & lSCheck & ") " & _
                "and s.vtyp not in ('SC','RC') and (s.slcd1='SA' or (s.vtyp <>'CN' and s.vtyp <>'DN')) and sp1.rcm = 'N' and s.vno > 0" & lSCheck1,
                gGSTNo & "", gBranch & "", CInt(cmbHSN.Text), dtpFrom.Value.Date, dtpTo.Value.Date)
        Catch ex As Exception
            CreateTextFile("FillDNCN_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    Private Sub FillExport()
        Dim lStatusCond As String = ""

        DropIfThere("drop table zzTmpUploadGSTR1")

        Try
            ' The same status rules as the note view: Amend gives only 'A', and without Show All
            ' or an added list the view takes blank or 'F'.
            If chkShowExpAmend.Checked = True Then
                lStatusCond = " and sp1.IdResult = 'A' "
            ElseIf chkShowAllExp.Checked = False And mAddInvoice = False And rdExportView.Checked = True Then
                lStatusCond = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
            End If
            If mAddInvoice = True Then
                lStatusCond = lStatusCond & AddedInvoices()
            End If

            ' Only vouchers of type SE are taken, with vno1 fixed at 4.
            RunSql("select s.vdt,s.vtyp,s.vno,isnull(a.altercode,'') as Altercode,case when s.acno = -1 then s.Narr1 else a.Name end as PartyName,a.statecode,a.GSTNo," & _
                "isnull(s.GSTvno,'') as GstVno,s.amt,s.amt01,s.taxamt,sp1.IdResult,@p0 as processgstin,@p1 as branchcode,s.Rem2,s.Rem1,s.Rem1dt," & _
                "left(sg.hsncode,@p2) as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,4 as Vno1,ae.appdt," & _
                "s.mRefVdt,s.mRefvtype,s.mRefvno,s.GSTVnoParty,s.GSTVnoPartyDT,sp1.TransId,sp1.UploadMsg,s.Localcent " & _
                "into zzTmpUploadGSTR1 " & _
                "from Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt and s.vtyp=sg.vtype and s.vno=sg.vno " & _
                "inner join Sp1GstSumm sp1 on s.vdt=sp1.vdt and s.vtyp=sp1.vtype and s.vno=sp1.vno " & _
                "inner join Acm a on s.acno=a.code and s.slcd = a.slcd left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd " & _
                "where s.vdt >= @p3 and s.vdt <= @p4 and (s.status is null or s.status <> 'C') and s.vtyp in ('SE') and sp1.rcm = 'N'" & lStatusCond,
                gGSTNo & "", gBranch & "", CInt(cmbHSN.Text), dtpFrom.Value.Date, dtpTo.Value.Date)
        Catch ex As Exception
            CreateTextFile("FillExport_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' Lists the HSN lines of the selected invoice under the invoice list, with their totals.
    ''' </summary>
    Private Sub FillDetails()
        Dim tblFillDetails As DataTable
        Dim lDate As Date = #1/1/2000#
        Dim lVno As Integer
        Dim lVtyp As String = ""

        Try
            ' On a padding row the lookup keys keep their default values.
            If IsDBNull(GridInvoice.Item("Vno", GridInvoice.CurrentRow.Index).Value) = False Then
                lVno = GridInvoice.Item("Vno", GridInvoice.CurrentRow.Index).Value
                lVtyp = GridInvoice.Item("Vtype", GridInvoice.CurrentRow.Index).Value.ToString
                ' invoiceDate was formatted in SQL as dd/mm/yyyy (style 103) text, and CDate reads
                ' it back with the current culture.
                lDate = CDate(GridInvoice.Item("invoiceDate", GridInvoice.CurrentRow.Index).Value.ToString)
            End If

            tblFillDetails = RunSql("select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate," & _
                "G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate,G.CGSTAmt as cgstAmount," & _
                "G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity," & _
                "G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount from zzTmpUploadGSTR1 G " & _
                "where G.vno=@p0 and G.vtyp=@p1 and G.vdt=@p2", lVno, lVtyp, lDate)

            ' Pads to at least six rows: 2 HSN lines add rows for I = 2 to 5, that is 4 rows.
            If tblFillDetails.Rows.Count < 5 Then
                For I As Integer = tblFillDetails.Rows.Count To 5
                    tblFillDetails.Rows.Add(tblFillDetails.NewRow())
                Next
            End If

            GridInvoiceDet.DataSource = tblFillDetails
            GridInvoiceDet.CurrentCell = GridInvoiceDet(0, 0)
            ' The totals read the detail grid that has just been bound.
            GetSaleInvTotal()
            InitGridInvoiceDet(GridInvoiceDet)
        Catch ex As Exception
            CreateTextFile("GSTR1Filldetails_Errlog.txt", ex.Message)
        End Try
    End Sub

    Private Sub GetSaleInvTotal()
        Dim lTotTaxableVal As Decimal
        Dim lTotIGSTAmt As Decimal
        Dim lTotCGSTAmt As Decimal
        Dim lTotSGSTAmt As Decimal
        Dim lTotCessAmt As Decimal

        If GridInvoiceDet.RowCount > 1 Then
            For Ii As Int32 = 0 To GridInvoiceDet.RowCount - 1
                ' Summing stops at the first row with a DBNull HSN, so padding rows and anything
                ' after them are left out.
                If IsDBNull(GridInvoiceDet.Rows(Ii).Cells("hsnsac").Value) = True Then
                    Exit For
                End If
                lTotTaxableVal = lTotTaxableVal + GridInvoiceDet.Rows(Ii).Cells("taxablevalue").Value
                lTotIGSTAmt = lTotIGSTAmt + GridInvoiceDet.Rows(Ii).Cells("igstAmount").Value
                lTotCGSTAmt = lTotCGSTAmt + GridInvoiceDet.Rows(Ii).Cells("cgstAmount").Value
                lTotSGSTAmt = lTotSGSTAmt + GridInvoiceDet.Rows(Ii).Cells("sgstAmount").Value
                ' A DBNull cess gives empty text, and 0 is added in its place.
                lTotCessAmt = lTotCessAmt + IIf(GridInvoiceDet.Rows(Ii).Cells("cessAmount").Value.ToString <> "", GridInvoiceDet.Rows(Ii).Cells("cessAmount").Value, 0)
            Next

            lblTaxableAmt.Text = Format(lTotTaxableVal, "0.00")
            lblIgstAmt.Text = Format(lTotIGSTAmt, "0.00")
            lblCgstAmt.Text = Format(lTotCGSTAmt, "0.00")
            lblSgstAmt.Text = Format(lTotSGSTAmt, "0.00")
            lblCessAmt.Text = Format(lTotCessAmt, "0.00")

            ' Each total sits under its column of the detail grid.
            lblTaxableAmt.Width = GridInvoiceDet.Columns("taxablevalue").Width
            lblIgstAmt.Width = GridInvoiceDet.Columns("igstAmount").Width
            lblCgstAmt.Width = GridInvoiceDet.Columns("cgstAmount").Width
            lblSgstAmt.Width = GridInvoiceDet.Columns("sgstAmount").Width
            lblCessAmt.Width = GridInvoiceDet.Columns("cessAmount").Width

            ' Fixed left positions for each total label.
            lblTaxableAmt.Left = 185
            lblIgstAmt.Left = 345
            lblCgstAmt.Left = 505
            lblSgstAmt.Left = 665
            lblCessAmt.Left = 885
        End If
    End Sub

    Private Sub PickMonth()
        Dim lii As Integer
        Dim lmonth As String
        Try
            ' The current year and the one before; index 0 is the current year.
            cmbYear.Items.Add(Now.Year)
            cmbYear.Items.Add(Now.Year - 1)
            cmbYear.SelectedIndex = 0
            For lii = 1 To 12
                cmbMonth.Items.Add(MonthName(lii, True))
            Next
            ' "MMM" gives the current culture's abbreviation, the same form MonthName(i, True) put
            ' in the list, so setting SelectedItem finds it.
            lmonth = Now.ToString("MMM")
            dtpFrom.Value = CDate("01-" & lmonth & "-" & Now.Year)
            cmbMonth.SelectedItem = lmonth
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the From and To dates to the month picked; in the current year a month not yet over
    ''' runs from the first of the current month to its last day.
    ''' </summary>
    Private Sub PickDate()
        Dim lToday As DateTime
        Dim lmonth As String
        Dim lYear As Int32
        Dim lImonth As Integer

        Try
            ' Turns the abbreviated month name back into a number from 1 to 12 with the culture
            ' that produced it.
            lImonth = DateTime.ParseExact(cmbMonth.SelectedItem.ToString, "MMM", System.Globalization.CultureInfo.CurrentCulture).Month
            ' For example, with today in month 6 of the current year, picking month 9 still gives
            ' the 1st to the 30th of month 6.
            If cmbYear.SelectedItem.ToString = Now.Year.ToString AndAlso lImonth >= Now.Month Then
                lToday = Now
                dtpFrom.Value = CDate("01-" & MonthName(lToday.Month) & "-" & lToday.Year)
                dtpTo.Value = CDate(DateTime.DaysInMonth(lToday.Year, lToday.Month) & "-" & MonthName(lToday.Month) & "-" & lToday.Year)
            Else
                lYear = cmbYear.SelectedItem.ToString
                lmonth = cmbMonth.SelectedItem.ToString
                ' Earlier months get their full range; month 2 of a leap year ends on the 29th
                ' through DaysInMonth.
                dtpFrom.Value = CDate("01-" & lmonth & "-" & lYear)
                dtpTo.Value = CDate(DateTime.DaysInMonth(lYear, lImonth) & "-" & lmonth & "-" & lYear)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
