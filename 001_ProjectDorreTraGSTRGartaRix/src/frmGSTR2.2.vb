' Drives a form that lists purchase invoices, credit/debit notes and import records for a return,
' shows their upload status, and sends them to a web service. methodRequest posts a JSON body and
' leaves the HTTP status and the response text in the shared fields mStatusCode and mStrResponse;
' CheckStatusErr then reads that status. btnOk_Click picks a mode from the radio buttons and
' either loads invoices or builds the status grid. In the status path, GetPUR_INVOICES_STATUS
' fills and filters the zzTmpUploadGSTR2 table, binds it, and then fills the detail grid for the
' first row. Grid key handlers and btnUpload_Click act on whichever invoice row is current.
Option Explicit On
Imports System.Net
Imports System.IO
Imports Newtonsoft
Imports System.Text
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.Convert
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends reqString as a UTF-8 body with the login headers and returns the response text. The
    ''' status code is also stored in mStatusCode so CheckStatusErr can judge it afterwards. When
    ''' the server answers with an error status, the error body is still read and returned instead
    ''' of being thrown. Only a failure that carries no response at all, such as a timeout or DNS
    ''' error, reaches the caller as an exception.
    ''' </summary>
    Public Function methodRequest(ByVal url As String, ByVal reqString As String, Optional ByVal lReqMethod As String = "POST", Optional ByVal lSaleType As String = "") As String
        Dim request As HttpWebRequest = WebRequest.Create(url)

        request.Method = lReqMethod
        request.ContentType = "application/json"

        request.Headers.Add("clientid", "YOUR_CLIENT_ID")
        request.Headers.Add("clientsecret", "YOUR_CLIENT_SECRET")
        request.Headers.Add("emailid", gUserID)
        request.Headers.Add("password", gPassword)
        request.Headers.Add("type", "Magic")

        request.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/43.0.2357.134 Safari/537.36"
        request.KeepAlive = True
        ' HttpWebRequest.Timeout is in milliseconds, so this allows 500 seconds for the call.
        request.Timeout = 500000

        ' ContentLength must equal the byte count, not the character count, because multi-byte
        ' UTF-8 characters would otherwise make the lengths differ.
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(reqString)
        request.ContentLength = byteArray.Length

        ' Get the request stream.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        ' TLS 1.2 is set just before this call because the connection and its handshake are opened
        ' when the request stream is first taken.
        Dim dataStream As Stream = request.GetRequestStream()   ' Write the data to the request stream.

        Try
            ' The body has to be fully written and the stream disposed before GetResponse, which
            ' sends the request.
            dataStream.Write(byteArray, 0, byteArray.Length)    ' Write the data to the request stream.
        Finally
            If dataStream IsNot Nothing Then
                DirectCast(dataStream, IDisposable).Dispose()   ' Avoid an exception as stream might be null
            End If
        End Try

        If IsDBNull(request) Then Throw New ArgumentNullException("request")

        Try
            ' Get the response.
            Using Response As WebResponse = request.GetResponse
                Me.mStatusCode = CType(DirectCast(Response, HttpWebResponse).StatusCode, Integer)
                Using sr As StreamReader = New StreamReader(Response.GetResponseStream())

                    Try
                        mStrResponse = sr.ReadToEnd()
                    Catch ex As Exception
                        Throw
                    Finally
                        sr.Close()
                    End Try
                End Using
            End Using
        Catch ex As WebException
            ' Without a response object there is no status code or body to record, so the original
            ' exception is rethrown unchanged.
            If ex.Response Is Nothing Then Throw
            ' Records the server's error status, for example 401, which CheckStatusErr then
            ' reports as an error.
            Me.mStatusCode = CType(DirectCast(ex.Response, HttpWebResponse).StatusCode, Integer)
            Using sr As New StreamReader(ex.Response.GetResponseStream)
                Try
                    mStrResponse = sr.ReadToEnd()
                Catch ex1 As Exception
                    Throw
                Finally
                    sr.Close()
                End Try
            End Using
        End Try

        Return mStrResponse
    End Function

    ''' <summary>
    ''' Serialises each DataRow as a dictionary keyed by column name, giving a JSON array of objects
    ''' with one object per row. An empty table produces an empty array.
    ''' </summary>
    Private Function CreateJson(ByVal dt As DataTable) As String
        Dim serializer As JavaScriptSerializer = New JavaScriptSerializer()
        Dim rows As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))()
        Dim row As Dictionary(Of String, Object)
        ' The string is converted implicitly to Integer and equals Int32.MaxValue, which lifts the
        ' serializer's default size limit for large tables.
        serializer.MaxJsonLength = "2147483647"
        For Each dr As DataRow In dt.Rows
            row = New Dictionary(Of String, Object)
            For Each col As DataColumn In dt.Columns
                row.Add(col.ColumnName, dr(col))
            Next
            rows.Add(row)
        Next
        Return serializer.Serialize(rows)
    End Function

    ''' <summary>
    ''' Returns True when the last recorded status is 400, 401, 403, 404, 405, 412 or any code above
    ''' 400. For example, 500 passes the final test and returns True, while 200 matches nothing and
    ''' returns the Boolean default False.
    ''' </summary>
    Public Function CheckStatusErr() As Boolean
        Select Case mStatusCode
            Case HttpStatusCode.NotFound
                Return True
            Case HttpStatusCode.Forbidden
                Return True
            Case HttpStatusCode.BadRequest
                Return True
            Case HttpStatusCode.MethodNotAllowed
                Return True
            Case HttpStatusCode.PreconditionFailed
                Return True
            Case HttpStatusCode.Unauthorized
                Return True
        End Select

        ' The explicit Case for BadRequest is what catches 400, because this test is strictly
        ' greater than 400.
        If (mStatusCode > 400) Then Return True

    End Function
    Private Sub GridInvoice_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridInvoice.CellClick
        FillDetails()
    End Sub
    ''' <summary>
    ''' Up and Down move one row at a time, stopping at the first and last rows, and refresh the
    ''' details for the new row. F1 opens the find panel. F3 opens the invoice-number editor in B2BR
    ''' mode or the reference panel in CDN view.
    ''' </summary>
    Private Sub GridInvoice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridInvoice.KeyDown

        If e.KeyCode = Keys.Down Then
            ' Suppressing the key stops the grid's own arrow handling, so the row never moves
            ' twice.
            e.SuppressKeyPress = True
            If GridInvoice.CurrentRow.Index < GridInvoice.RowCount - 1 Then
                GridInvoice.CurrentCell = GridInvoice.Item(0, GridInvoice.CurrentRow.Index + 1)
            End If
            ' Details are refreshed even at the grid's edge, where the current row stays the same.
            GridInvoice_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Up Then
            e.SuppressKeyPress = True
            If GridInvoice.CurrentRow.Index > 0 Then
                GridInvoice.CurrentCell = GridInvoice.Item(0, GridInvoice.CurrentRow.Index - 1)
            End If
            GridInvoice_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F1 Then
            gbFind.Width = 683
            gbFind.Height = 74
            gbFind.Location = New Point(164, 210)

            gbFind.Visible = True
            txtFind.Focus()
            mFindNext = False
        ElseIf e.KeyCode = Keys.F3 And rdB2BR.Checked = True Then
            ' Blank padding rows have a DBNull invoice number and are skipped.
            If IsDBNull(GridInvoice.Item("invoiceNo", GridInvoice.CurrentRow.Index).Value) = True Then
                Exit Sub
            End If
            gBMonthInput.Enabled = False
            GBInvoiceDetails.Enabled = False
            Me.CancelButton = Button2
            FraInvoice.Width = 403
            FraInvoice.Height = 44
            FraInvoice.Location = New Point(320, 303)
            FraInvoice.Visible = True
            TxtInvoice.Text = GridInvoice.Item("invoiceNo", GridInvoice.CurrentRow.Index).Value
            ' The edit box starts with at most the first 16 characters of the invoice number; for
            ' example, a 20-character number is cut to its first 16.
            TxtInvoice.Text = Microsoft.VisualBasic.Left(TxtInvoice.Text, 16)
            TxtInvoice.Focus()
        ElseIf e.KeyCode = Keys.F3 And rdCdnView.Checked = True Then
            If IsDBNull(GridInvoice.Item("invoiceDate", GridInvoice.CurrentRow.Index).Value) = True Then
                Exit Sub
            End If
            gBMonthInput.Enabled = False
            GBInvoiceDetails.Enabled = False
            Me.CancelButton = BtnExitRef
            FraUpdateRef.Width = 579
            FraUpdateRef.Height = 58
            FraUpdateRef.Location = New Point(213, 180)
            FraUpdateRef.Visible = True
            ' The supplier invoice is looked up on or before the note's date.
            DTFromRef.Value = CDate(GridInvoice.Item("invoiceDate", GridInvoice.CurrentRow.Index).Value)
            TxtInvoiceRef.Focus()
        End If
    End Sub
    ''' <summary>
    ''' iFocus is 1 only while dtpFrom has focus and is reset to 0 when it loses focus.
    ''' </summary>
    Private Sub dtpFrom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.GotFocus
        iFocus = 1
    End Sub
    ''' <summary>
    ''' Enter acts like Tab in both date pickers and moves focus to the next control.
    ''' </summary>
    Private Sub dtpFrom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpTo.KeyDown, dtpFrom.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{tab}")
        End If
    End Sub
    Private Sub dtpFrom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.LostFocus
        iFocus = 0
    End Sub

    ''' <summary>
    ''' The checked mode radio decides both the captions and which loader runs. Only the CDN view
    ''' passes a show-all flag taken from chkShowAllCDN; every other view passes False.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim lShowAll As Boolean = False
        If rdB2BUR.Checked = True Then
            Label8.Text = "Total No. of Records (B2BUR) :"
            GBInvoiceDetails.Text = "B2BUR INVOICE"
            gbGetSaleInvoice.Visible = False
            FillPUR_INVOICE("INVOICE", "B2BUR", lShowAll)
        ElseIf rdB2BR.Checked = True Then
            Label8.Text = "Total No. of Records (B2BR) :"
            GBInvoiceDetails.Text = "B2BR INVOICE"
            gbGetSaleInvoice.Visible = False
            FillPUR_INVOICE("INVOICE", "B2BR", lShowAll)
        ElseIf rdIMPGView.Checked = True Then
            Label8.Text = "Total No. of Records (IMPG) :"
            GBInvoiceDetails.Text = "IMPG"
            gbGetSaleInvoice.Visible = False
            FillPUR_INVOICE("IMPG", "", lShowAll)
        ElseIf rdCdnView.Checked = True Then
            Label8.Text = "Total No. of Records (CDN) :"
            GBInvoiceDetails.Text = "PURCHASE CDN"
            gbGetSaleInvoice.Visible = False
            If chkShowAllCDN.Checked = True Then
                lShowAll = True
            Else
                lShowAll = False
            End If
            FillPUR_INVOICE("CDN", "", lShowAll)
        ElseIf rdPurchaseStatus.Checked = True Then
            GBInvoiceDetails.Text = "PURCHASE INVOICE STATUS"
            SetgbGetPurInvoice()
            GetPUR_INVOICES_STATUS("INVOICE")

        ElseIf rdCdnStatus.Checked = True Then
            GBInvoiceDetails.Text = "PURCHASE CDN STATUS"
            SetgbGetPurInvoice()
            GetPUR_INVOICES_STATUS("CDN")
        ElseIf rdIMPGStatus.Checked = True Then
            GBInvoiceDetails.Text = "IMPG STATUS"
            SetgbGetPurInvoice()
            GetPUR_INVOICES_STATUS("IMPG")
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs a Fill routine for the chosen flag and then reads zzTmpUploadGSTR2. Before reading, it
    ''' deletes every row whose idresult is anything other than 'F'. In SQL a NULL idresult fails
    ''' the &lt;&gt; test, so such rows are kept as well. The invoice number falls back to Pbillno
    ''' when GSTVNOParty is blank or null, and dates come back as dd/mm/yyyy text because of style
    ''' 103.
    ''' </summary>
    Private Sub GetPUR_INVOICES_STATUS(ByVal lFlag As String)
        Dim ErrorMsg As String = ""
        Dim dt As New DataTable
        Dim lInvDt As String = ""

        Try
            If lFlag = "INVOICE" Then
                FillB2BR()
                mStrsql = "select altercode, PartyName as customerName, Statecode, GSTNo as customerGSTIN, case " &
                            "when GSTVNOParty = '' or GSTVNOParty is null then isnull(Pbillno,'') else isnull(GSTVNOParty,'') end as invoiceNo," &
                            "Convert(nvarchar,vdt,103) as invoiceDate,Amt as invoiceValue,UploadMsg as Reason, Vno as Vno,Vtyp as Vtype " &
                            " from zzTmpUploadGSTR2 group by altercode, PartyName,Statecode, GSTNo,GSTVNOParty,Pbillno,vdt,Amt,UploadMsg,Vno,Vtyp order by Partyname,Vdt,Vtyp,vno"
            ElseIf lFlag = "CDN" Then
                FillDNCN()
                ' Every branch of the nested CASE gives GSTNo when it is non-empty and an empty
                ' string otherwise.
                mStrsql = "select Altercode, PartyName as customerName, Statecode, " &
                        "case when GSTNo = '' and Localcent= 'C' and Amt >= 250000 then '' else " &
                        "case when GSTNo = '' and Localcent = 'L' and Amt < 250000 then '' else case when gstno <> '' then gstno else '' end end end " &
                        "as customerGSTIN, " &
                        "case when GSTVNOParty = '' or GSTVNOParty is null then isnull(Pbillno,'') else isnull(GSTVNOParty,'') end as invoiceNo," &
                        "Convert(nvarchar,vdt,103) as invoiceDate,Amt as invoiceValue,UploadMsg as Reason, Vno,Vtyp as Vtype " &
                        "from zzTmpUploadGSTR2 group by altercode, PartyName,Statecode, GSTNo,GSTVNOParty,Pbillno,vdt,Amt,UploadMsg,Vno,Vtyp,Localcent  order by Vdt, Vtyp,vno"
            ElseIf lFlag = "IMPG" Then
                FillIMPG()
                mStrsql = "select Altercode,PartyName as customerName,statecode,GSTNo as customerGSTIN, " &
                       "case when GSTVNOParty = '' or GSTVNOParty is null then isnull(Pbillno,'') else isnull(GSTVNOParty,'') end as invoiceNo," &
                       "Convert(nvarchar,vdt,103) as invoiceDate,Amt as invoiceValue,UploadMsg as Reason," &
                       "case when GSTVNOParty = '' or GSTVNOParty is null then isnull(Pbillno,'') else isnull(GSTVNOParty,'') end as Vno,Vtyp as Vtype " &
                       " from zzTmpUploadGSTR2  group by altercode, PartyName,Statecode, GSTNo,GSTVNOParty,Pbillno,vdt,Amt,UploadMsg,Vno,Vtyp  order by Partyname,Vdt, Vtyp,vno"
            End If

            dt = gda.GetDataTable(" delete from zzTmpUploadGSTR2 where idresult <> 'F' ")

            dt = gda.GetDataTable(mStrsql)
            ' Pads the grid with blank rows. The loop runs from the current count up to 15
            ' inclusive, so 10 result rows gain 6 blanks, giving 16 rows.
            If dt.Rows.Count < 15 Then
                For rowCount = dt.Rows.Count To 15
                    dt.Rows.Add(dt.NewRow)
                Next
            End If
            Me.grid_SaleInvoice.DataSource = dt

            ' Runs after binding so the Tag column's insert position can rely on the generated
            ' columns.
            AddDataGridColumns()

            ' FillInvalidPurInvSummary reads CurrentRow, so the first cell must be selected before
            ' it runs.
            grid_SaleInvoice.CurrentCell = grid_SaleInvoice.Item(0, 0)

            '--Get the Invalid Sale Invoice
            FillInvalidPurInvSummary()

            InitGridGetPurInv()

            grid_SaleInvoice.Focus()
        Catch ex As Exception
            ' Any failure in the chain is written to a log file rather than shown to the user.
            CreateTextFile("GSTR2InvalidPurInvoice_Errlog.txt", ex.Message, "ErrLog")
        Finally
            dt = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Column names here must match the query aliases, otherwise the indexer fails and the caller's
    ''' handler logs the exception. Vno and Vtype are hidden but stay in the grid so the detail
    ''' query can read them.
    ''' </summary>
    Private Sub InitGridGetPurInv()
        With Me.grid_SaleInvoice
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)

            .Columns("altercode").Width = 80
            .Columns("customerName").Width = 225
            .Columns("statecode").Width = 90
            .Columns("customerGSTIN").Width = 120
            .Columns("invoiceNo").Width = 90
            .Columns("invoiceDate").Width = 85
            .Columns("invoiceValue").Width = 90
            .Columns("Reason").Width = 160

            .Columns("Vno").Visible = False
            .Columns("Vtype").Visible = False

            .Columns("invoiceValue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("altercode").HeaderText = "Altercode"
            .Columns("customerName").HeaderText = "Customer Name"
            .Columns("statecode").HeaderText = "State Code"
            .Columns("customerGSTIN").HeaderText = "GSTIN"
            .Columns("invoiceNo").HeaderText = "Invoice"
            .Columns("invoiceDate").HeaderText = "Date"
            .Columns("invoiceValue").HeaderText = "Amount"

            '-DISABLE SORTING
            .Columns("altercode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerName").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("statecode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("customerGSTIN").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceNo").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceDate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceValue").SortMode = DataGridViewColumnSortMode.NotSortable
        End With
    End Sub
    ''' <summary>
    ''' Loads the tax lines for the current status row, matching it by voucher number, voucher type
    ''' and date. On a blank padding row the keys stay at 0 and empty strings. The detail grid is
    ''' padded the same way as the main one: 2 result rows gain 4 blanks, giving 6.
    ''' </summary>
    Private Sub FillInvalidPurInvSummary()
        Dim dt As DataTable
        Dim lVNO As Integer
        Dim lVTYPE As String = ""
        Dim lInvDt As String = ""
        Try
            If IsDBNull(Me.grid_SaleInvoice.Item("Vno", Me.grid_SaleInvoice.CurrentRow.Index).Value) = False Then
                lVNO = Me.grid_SaleInvoice.Item("Vno", Me.grid_SaleInvoice.CurrentRow.Index).Value
                lVTYPE = Me.grid_SaleInvoice.Item("Vtype", Me.grid_SaleInvoice.CurrentRow.Index).Value
                ' The dd/mm/yyyy text from the status query is parsed by CDate under the current
                ' culture and then reformatted with a month name for the SQL comparison.
                lInvDt = Format(CDate(Me.grid_SaleInvoice.Item("invoiceDate", Me.grid_SaleInvoice.CurrentRow.Index).Value), "dd-MMM-yyyy")
            End If

            mStrsql = "select G.HSNCode as hsnsac,G.GSTOn as taxablevalue," &
                                            "G.IGSTPer as igstRate,G.IGSTAmt as igstAmount," &
                                            "G.CGSTPer as cgstRate,G.CGSTAmt as cgstAmount, " &
                                            "G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount," &
                                            "G.TotQty as quantity,G.GSTCessPer as cessRate," &
                                            "G.GSTCessAmt as cessAmount from zzTmpUploadGSTR2 G with (nolock) where G.vno=" & lVNO & " and G.vtyp ='" & Replace(lVTYPE, "'", "''") & "' and G.vdt='" & lInvDt & "'"
            dt = gda.GetDataTable(mStrsql)
            If dt.Rows.Count < 5 Then
                For rowCount = dt.Rows.Count To 5
                    dt.Rows.Add(dt.NewRow)
                Next
            End If

            Me.grid_InvalidSaleInvSummary.DataSource = dt
            Me.grid_InvalidSaleInvSummary.CurrentCell = Me.grid_InvalidSaleInvSummary.Item(0, 0)

            InitGridInvoiceDet(grid_InvalidSaleInvSummary)

        Catch ex As Exception
            CreateTextFile("GSTR1InvalidSaleInvSummary_Errlog" + Me.mStatusCode.ToString + ".txt", ex.Message, "ErrLog")
        Finally
            dt = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Adds the checkbox column named Tag once. The Contains check keeps repeated loads from
    ''' inserting a second one. Index 9 places it after the ten query columns' Reason and Vno and
    ''' before Vtype, so it shows right after Reason.
    ''' </summary>
    Private Sub AddDataGridColumns()
        If grid_SaleInvoice.Columns.Contains("Tag") = False Then
            Dim tagColumn As New DataGridViewCheckBoxColumn
            tagColumn.HeaderText = ""
            tagColumn.Width = 30
            tagColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            tagColumn.Name = "Tag"
            grid_SaleInvoice.Columns.Insert(9, tagColumn)
        End If
    End Sub
    ''' <summary>
    ''' Shows the status panel over the form. The B2BR and B2BUR sub-options appear only for
    ''' purchase invoice status, with B2BR selected by default; for the CDN and IMPG status views
    ''' they are hidden and cleared.
    ''' </summary>
    Private Sub SetgbGetPurInvoice()
        gbGetSaleInvoice.Visible = True
        gbGetSaleInvoice.Height = 533
        gbGetSaleInvoice.Width = 1002
        gbGetSaleInvoice.Location = New Point(3, 15)
        If rdPurchaseStatus.Checked = True Then
            rdStatusB2BR.Visible = True
            rdStatusB2BUR.Visible = True
            rdStatusB2BR.Checked = True
        Else
            rdStatusB2BR.Visible = False
            rdStatusB2BUR.Visible = False
            rdStatusB2BR.Checked = False
            rdStatusB2BUR.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Sets the from and to pickers to the first and last day of the chosen month and year. A month
    ''' in the current year that is not earlier than the current month is replaced by the current
    ''' month. For example, if it is now June and August of this year is picked, the range becomes 1
    ''' to 30 June. Parse errors are ignored and leave the pickers as they were.
    ''' </summary>
    Private Sub PickDate()
        Dim lToday As Date

        Dim lMonth As String = ""
        Dim lYear As Integer = 0
        Dim lImonth As Integer
        Try
            ' The month is parsed from its abbreviated name under the current culture, which
            ' matches the MonthName(lImonth, True) items added in PickMonth.
            lImonth = Date.ParseExact(cmbMonth.SelectedItem.ToString, "MMM", System.Globalization.CultureInfo.CurrentCulture).Month
            If cmbYear.SelectedItem.ToString = Now.ToString("yyyy") AndAlso lImonth >= Now.Month Then
                lToday = Now
                dtpFrom.Value = "01-" & MonthName(lToday.Month, False) & "-" & lToday.Year
                ' DaysInMonth gives the last day, for example 29 for February in a leap year.
                dtpTo.Value = Date.DaysInMonth(lToday.Year, lToday.Month) & "-" & MonthName(lToday.Month, False) & "-" & lToday.Year
            Else
                lYear = cmbYear.SelectedItem.ToString
                lMonth = cmbMonth.SelectedItem.ToString
                dtpFrom.Value = "01-" & lMonth & "-" & lYear
                ' The date strings are built as day-monthname-year and converted implicitly to
                ' Date under the current culture.
                dtpTo.Value = Date.DaysInMonth(lYear, lImonth) & "-" & lMonth & "-" & lYear
            End If
        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Fills the year list with the current and previous year, and the month list with abbreviated
    ''' month names. It then selects the current month and starts the from-date at its first day.
    ''' Any exception leaves the combos partly filled.
    ''' </summary>
    Private Sub PickMonth()
        Dim i As Integer = 1
        Dim lMonth As String
        Try
            cmbYear.Items.Add(Now.Year)
            cmbYear.Items.Add(Now.Year - 1)
            cmbYear.SelectedIndex = 0

            For i = 1 To 12
                lMonth = MonthName(i, True)
                cmbMonth.Items.Add(lMonth)
            Next
            ' Now.ToString("MMM") and MonthName(i, True) both use the current culture, so this
            ' text matches one of the list items and can be selected.
            lMonth = Now.ToString("MMM")

            dtpFrom.Value = "01-" & lMonth & "-" & Now.Year
            cmbMonth.SelectedItem = lMonth
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Sends the current grid's data for the selected view, but only when the current row holds a
    ''' real invoice number rather than a blank padding row. The wait cursor is shown only while the
    ''' upload call runs synchronously.
    ''' </summary>
    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        If IsDBNull(Me.GridInvoice.Item("invoiceNo", Me.GridInvoice.CurrentRow.Index).Value) = True Then
            Exit Sub
        End If
        btnUpload.Cursor = Cursors.WaitCursor
        If rdB2BUR.Checked = True Then
            UploadDataKARVY("B2BUR", "", False)
        ElseIf rdB2BR.Checked = True Then
            UploadDataKARVY("B2BR", "", False)
        ElseIf rdCdnView.Checked = True Then
            UploadDataKARVY("CDN", "", False)
        ElseIf rdIMPGView.Checked = True Then
            UploadDataKARVY("IMPG", "", False)
        End If
        btnUpload.Cursor = Cursors.Default
    End Sub
End Class
