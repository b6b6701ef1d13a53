' Uploads sale invoices, credit/debit notes and export invoices to a remote API in batches, and
' lays out the invoice grids. Each upload routine walks a grid row by row and builds a quoted list
' of invoice numbers. At each batch boundary it calls GSTRInvoiceDataPRISAVO to fill
' zzTmpUploadGSTR, serializes that table to JSON under a caption chosen by sale type, and POSTs it
' with methodRequest. When the response passes CheckStatusErr and carries a transid, status 'P'
' and that id are written to SP1GstSumm and the id goes to Get_SaleInvoice. The mUrl_* fields and
' mHSNno must be set before an upload, and both routines end by calling DropTempTables.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Threading
Imports System.Data.SqlClient

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form
#Region "   Sale Invoice  "
#Region "   Variable Of Sale Invoice"
    ''' <summary>
    ''' Read here only to name the error log once CheckStatusErr returns True, so a code of 400
    ''' gives SaleInv_Errlog400.txt.
    ''' </summary>
    Dim mStatusCode As Integer
    ''' <summary>
    ''' Raw body of the latest methodRequest call, shared by both upload routines; it is logged with
    ''' the request, checked by CheckStatusErr, then parsed as a JSON object to find transid.
    ''' </summary>
    Dim mStrResponse As String
    ''' <summary>
    ''' Passed unchanged to every GSTRInvoiceDataPRISAVO call made by either upload routine.
    ''' </summary>
    Dim mHSNno As String
    ''' <summary>
    ''' Endpoints picked per upload by lSaleType: B2B/B2C use the invoice URL, CDN uses the CDN URL,
    ''' and any other value uses the export URL.
    ''' </summary>
    Dim mUrl_SaleInvoice As String
    Dim mUrl_SaleCdn As String
    Dim mUrl_SaleExport As String
#End Region
#Region "   Grid Initialization -> InitGridInvoice()    InitGridInvoiceDet()"
    ''' <summary>
    ''' Lays out the invoice header grid. The grid must already hold columns with every name used
    ''' below, since each column is looked up by name. Row order matters because the upload loop
    ''' addresses rows by index and marks sent rows by index range.
    ''' </summary>
    Private Sub InitGridInvoice()
        With GridInvoice
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)
            .Columns("altercode").Width = 90
            .Columns("customerName").Width = 330
            .Columns("statecode").Width = 90
            .Columns("customerGSTIN").Width = 120
            .Columns("invoiceNo").Width = 113
            .Columns("invoiceDate").Width = 75
            .Columns("invoiceValue").Width = 90
            .Columns("Status").Width = 70
            ' Vno and Vtype stay in the grid as hidden columns, so their values remain available
            ' on each row.
            .Columns("Vno").Visible = False
            .Columns("Vtype").Visible = False

            ' invoiceNo is editable, and UploadDataPRISAVO reads this cell's current value, so an
            ' edited number is the one sent to GSTRInvoiceDataPRISAVO.
            .Columns("invoiceNo").ReadOnly = False
            .Columns("invoiceValue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("altercode").HeaderText = "Altercode"
            .Columns("customerName").HeaderText = "Customer Name"
            .Columns("statecode").HeaderText = "State Code"
            .Columns("customerGSTIN").HeaderText = "GSTIN"
            .Columns("invoiceNo").HeaderText = "Invoice"
            .Columns("invoiceDate").HeaderText = "Date"
            .Columns("invoiceValue").HeaderText = "Amount"

            ' With sorting off for these columns, a header click cannot reorder rows between
            ' loading and the index-based batch marking in the upload loop.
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
    ''' Applies the same fonts and layout to a detail grid passed in by the caller. The grid must
    ''' already contain the hsnsac, taxable, IGST, CGST, SGST, cess and quantity columns named here.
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

            ' Rate, amount, quantity and taxable columns are right-aligned so numbers line up;
            ' hsnsac keeps the default alignment.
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
#End Region
    ''' <summary>
    ''' Re-uploads only the rows of grid_SaleInvoice whose Tag cell is True, in batches of gBatch
    ''' rows. Unlike UploadDataPRISAVO, it writes the 'P' status straight into SP1GstSumm through a
    ''' join on Salepurchase1, not through zzTmpUploadGSTR1.
    ''' </summary>
    Private Sub UploadDataPRISAVO_Failed(lSaleType As String, Optional lStatusvno As String = "", Optional lAmendment As Boolean = False)
        Dim mSTRJSONInv As String = ""
        Dim mRes As Boolean
        Dim mBFailedCount As Integer
        Dim mSTRJSONHdr As String = ""
        Dim mSTRJSONComplete As String = ""
        Dim mVnos As String = ""
        Dim ta As New DataTable
        Dim tb As New DataTable
        Dim JO As JObject
        Dim JA As JArray
        Dim TResult As String
        Dim mBatch As Integer

        ' The first batch boundary is row number gBatch, counted from 1.
        mBatch = Module1.gBatch

        Dim mSTRJSONCaption As String = ""
        Dim lUrl As String

        Dim mTotalCount As Integer
        Dim K As Integer

        System.Windows.Forms.Application.DoEvents()

        Try
            If Module1.CheckForInternetConnection() = False Then
                Module1.CreateTextFile("GSTR1SaleInv.txt", "No Internet Connection", "ErrLog")
            End If
        Catch ex As Exception
        End Try

        ' Selects both the JSON root key and the endpoint; any type other than B2B, B2C or CDN is
        ' treated as export.
        If lSaleType = "B2B" Or lSaleType = "B2C" Then
            mSTRJSONCaption = "salesinvoicelist"
            lUrl = mUrl_SaleInvoice
        ElseIf lSaleType = "CDN" Then
            mSTRJSONCaption = "salescdnlist"
            lUrl = mUrl_SaleCdn
        Else
            mSTRJSONCaption = "exportinvlist"
            lUrl = mUrl_SaleExport
        End If


        ' The count covers every grid row, tagged or not, because batch boundaries are counted
        ' over all rows.
        mTotalCount = grid_SaleInvoice.RowCount
        If mTotalCount = 0 Then
            Exit Sub
        Else
            ShowHideMessage(True, "Uploading data please wait !!!")
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = mTotalCount
        End If

        Try
            For K = 0 To grid_SaleInvoice.RowCount - 1
                ' One step per row, so the bar reaches Maximum exactly at the last row.
                ProgressBar1.Value += 1

                ' Only rows whose Tag cell is True are collected.
                If grid_SaleInvoice.Item("Tag", K).Value = True Then
                    ' Each number is wrapped in single quotes, with embedded quotes doubled, for a
                    ' SQL IN list: A1 and B'2 give 'A1','B''2', with a trailing comma removed at
                    ' flush time.
                    mVnos = mVnos & "'" & Replace(grid_SaleInvoice.Item("invoiceNo", K).Value.ToString, "'", "''") & "',"
                End If

                ' A batch is flushed when the row count reaches mBatch or the last row. mBatch is
                ' a running threshold that grows by gBatch at each boundary. With gBatch = 50 and
                ' 120 rows, batches end at rows 50, 100 and 120.
                If mVnos = "" And mBatch = K + 1 Then mBatch = mBatch + Module1.gBatch
                If mVnos <> "" And (mBatch = K + 1 OrElse mTotalCount = K + 1) Then
                    Try
                        ' Dropping a table that does not exist raises an error, which is ignored
                        ' so the first batch can proceed.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR", 0)
                    Catch ex As Exception
                    End Try

                    ' Removes the trailing comma left by the last appended number.
                    mVnos = mVnos.Substring(0, Len(mVnos) - 1)
                    mRes = GSTRInvoiceDataPRISAVO(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), mVnos, lSaleType, mHSNno, lAmendment)

                    If mRes = True Then

                        ta = gda.GetDataTable("select   *  from zzTmpUploadGSTR")
                        ' JsonConvert turns the DataTable into a JSON array with one object per
                        ' row, keyed by column name.
                        mSTRJSONInv = JsonConvert.SerializeObject(ta)
                        If ta.Rows.Count > 0 Then
                            ' Wraps the array under the caption, so a CDN batch is sent as
                            ' {"salescdnlist":[...]}. An empty table sends nothing for this batch.
                            mSTRJSONComplete = "{""" & mSTRJSONCaption & """:" & mSTRJSONInv & "}"
                            ' Blocks the UI thread for two seconds before each POST, so every
                            ' batch takes at least that long.
                            Thread.Sleep(2000)

                            '----- API Call -----
                            mStrResponse = methodRequest(lUrl, mSTRJSONComplete, "POST", lSaleType)

                            ' ------- Test Write To DeBug --------------
                            Module1.CreateTextFile1("SaleDet_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & mSTRJSONComplete, "ErrLog")
                            ' On a status error the routine leaves at once. Later batches are not
                            ' sent, and the Finally block still runs, but DropTempTables below is
                            ' skipped.
                            If CheckStatusErr() = True Then
                                Module1.CreateTextFile("SaleInv_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
                                ProgressBar1.Value = 0
                                ProgressBar1.Visible = False
                                Exit Sub
                            End If
                            ' Marks the rows of this batch window as sent. When the existing
                            ' comment's last batch ends at row 120, mBatch is 150, so the range
                            ' runs from index 100 to K = 119.
                            MarkSent(grid_SaleInvoice, mBatch - Module1.gBatch, K, True)
                            ' A body that is not a JSON object makes Parse throw; the general
                            ' handler logs it and the remaining batches are not sent.
                            JO = JObject.Parse(mStrResponse)
                            Dim lTransId = CType(JO.GetValue("transid"), JValue)
                            ' Without a transid, no status is written back, although the grid rows
                            ' are already marked.
                            If Not lTransId Is Nothing Then
                                ' Sets status P and the returned id on SP1GstSumm rows in the date
                                ' range whose Salepurchase1 GSTvno is in this batch's list.
                                gda.InsertUpdateDeleteRecord("update Gs set IDResult ='P', TransId=" & CLng(lTransId).ToString & " from  SP1GstSumm GS with (nolock)  inner join Salepurchase1 s1 with (nolock) on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)  where Gs.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and s1.GSTvno in(" & mVnos & ")", 0)
                                Get_SaleInvoice(lTransId, lSaleType)
                            End If
                        End If
                    End If
                    mVnos = ""

                    ' The threshold advances after every flushed batch.
                    mBatch = mBatch + Module1.gBatch
                End If

            Next
        Catch ex As SqlException
            Dim mLine As Integer = 0
            If Int32.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), mLine) Then
            Else
                ' Colons from the current date and time are replaced because Windows file names
                ' cannot contain them.
                Module1.CreateTextFile("GSTR1SaleInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
            End If
            Module1.CreateTextFile("GSTR1SaleInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
        Catch ex As System.IO.IOException
            Dim mLine As Integer = 0
            If Int32.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), mLine) Then
            Else
                mLine = 0
            End If
            Module1.CreateTextFile("GSTR1SaleInvIO_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
        Catch ex As Exception
            Dim mLine As Integer = 0
            If Int32.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), mLine) Then
            Else
                mLine = 0
            End If
            Module1.CreateTextFile("GSTR1SaleInv_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
        Finally
            ' Runs after every path, including the status-error exit, so the message and progress
            ' bar are always reset.
            ta = Nothing
            JA = Nothing
            JO = Nothing
            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try
        ' Reached only after the loop ends normally or an exception is caught.
        DropTempTables()
    End Sub

    ''' <summary>
    ''' Uploads every row of GridInvoice, up to the count shown in lblTotalRec, in batches of gBatch
    ''' rows. Statuses pass through zzTmpUploadGSTR1 before being copied into SP1GstSumm.
    ''' </summary>
    Private Sub UploadDataPRISAVO(lSaleType As String, Optional lStatusvno As String = "", Optional lAmendment As Boolean = False)
        Dim mSTRJSONInv As String = ""
        Dim mRes As Boolean
        Dim mBFailedCount As Integer
        Dim mSTRJSONHdr As String = ""
        Dim mSTRJSONComplete As String = ""
        Dim mVnos As String = ""
        Dim ta As New DataTable
        Dim tb As New DataTable
        Dim JO As JObject
        Dim JA As JArray
        Dim TResult As String
        Dim mBatch As Integer

        mBatch = Module1.gBatch

        Dim mSTRJSONCaption As String = ""
        Dim lUrl As String

        Dim mTotalCount As Integer
        Dim K As Integer

        System.Windows.Forms.Application.DoEvents()

        Try
            If Module1.CheckForInternetConnection() = False Then
                Module1.CreateTextFile("GSTR1SaleInv.txt", "No Internet Connection", "ErrLog")
            End If
        Catch ex As Exception
        End Try

        If lSaleType = "B2B" Or lSaleType = "B2C" Then
            mSTRJSONCaption = "salesinvoicelist"
            lUrl = mUrl_SaleInvoice
        ElseIf lSaleType = "CDN" Then
            mSTRJSONCaption = "salescdnlist"
            lUrl = mUrl_SaleCdn
        Else
            mSTRJSONCaption = "exportinvlist"
            lUrl = mUrl_SaleExport
        End If


        ' Val reads the label's leading number, so "120 records" gives 120 and non-numeric text
        ' gives 0, which skips the upload. The label count must not exceed GridInvoice's row
        ' count, because rows are read by index up to it.
        mTotalCount = CInt(Val(lblTotalRec.Text))
        If mTotalCount = 0 Then
            Exit Sub
        Else
            ShowHideMessage(True, "Uploading data please wait !!!")
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = mTotalCount
        End If

        Try
            For K = 0 To mTotalCount - 1
                ProgressBar1.Value += 1

                ' There is no Tag filter here, so every row adds a number and no window is ever
                ' empty; that is why this loop lacks the empty-window step of the tagged variant.
                mVnos = mVnos & "'" & Replace(GridInvoice.Item("invoiceNo", K).Value.ToString, "'", "''") & "',"

                ' With gBatch = 25 and 60 rows, batches flush at K = 24, 49 and 59 and cover
                ' indexes 0–24, 25–49 and 50–59.
                If mVnos <> "" And (mBatch = K + 1 OrElse mTotalCount = K + 1) Then
                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR", 0)
                    Catch ex As Exception
                    End Try

                    mVnos = mVnos.Substring(0, Len(mVnos) - 1)
                    ' When any show-all box is checked, earlier status, id and message for this
                    ' batch are cleared in zzTmpUploadGSTR1 and copied into SP1GstSumm, so a
                    ' re-sent invoice does not keep a stale result.
                    If ChkShowAllSale.Checked = True Or chkShowAllCDN.Checked Or chkShowAllExp.Checked Then
                        gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set IDResult='', TransId=0,UploadMsg='' where GSTvno in(" & mVnos & ")", 0)

                        gda.InsertUpdateDeleteRecord("update s set s.IDResult = z.IDResult,s.TransId = z.TransId,s.uploadmsg = z.uploadmsg from SP1GstSumm S with (nolock)  inner join zzTmpUploadGSTR1 z  with (nolock) on (s.Vdt = z.Vdt and S.vtype = z.Vtyp  and S.Vno = z.vno)  where s.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and z.GSTvno in(" & mVnos & ")", 0)

                    End If

                    mRes = GSTRInvoiceDataPRISAVO(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), mVnos, lSaleType, mHSNno, lAmendment)

                    If mRes = True Then

                        ta = gda.GetDataTable("select   *  from zzTmpUploadGSTR")
                        mSTRJSONInv = JsonConvert.SerializeObject(ta)
                        If ta.Rows.Count > 0 Then
                            mSTRJSONComplete = "{""" & mSTRJSONCaption & """:" & mSTRJSONInv & "}"
                            Thread.Sleep(2000)

                            '----- API Call -----
                            mStrResponse = methodRequest(lUrl, mSTRJSONComplete, "POST", lSaleType)

                            ' ------- Test Write To DeBug --------------
                            Module1.CreateTextFile1("SaleDet_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & mSTRJSONComplete, "ErrLog")
                            If CheckStatusErr() = True Then
                                Module1.CreateTextFile("SaleInv_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
                                ProgressBar1.Value = 0
                                ProgressBar1.Visible = False
                                Exit Sub
                            End If
                            ' Same window as the tagged variant (mBatch - gBatch through K),
                            ' called without the fourth argument.
                            MarkSent(GridInvoice, mBatch - Module1.gBatch, K)
                            JO = JObject.Parse(mStrResponse)
                            Dim lTransId = CType(JO.GetValue("transid"), JValue)
                            If Not lTransId Is Nothing Then
                                ' The temp table is updated first, and the next statement copies
                                ' its IDResult and TransId into SP1GstSumm by Vdt, type and
                                ' number.
                                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set IDResult='P', TransId=" & CLng(lTransId).ToString & " where GSTvno in(" & mVnos & ")", 0)

                                gda.InsertUpdateDeleteRecord("update s set s.IDResult =z.IDResult, s.TransId=z.TransId from  SP1GstSumm S with (nolock)  inner join zzTmpUploadGSTR1 z  with (nolock) on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  where s.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and z. GSTvno in (" & mVnos & ")", 0)

                                Get_SaleInvoice(lTransId, lSaleType)
                            End If
                        End If


                        ' For credit/debit notes, every zzTmpUploadGSTR1 row without RefGstVno
                        ' gets status F and a message, not just rows of this batch. The copy into
                        ' SP1GstSumm is limited by the date range only. This runs whenever
                        ' GSTRInvoiceDataPRISAVO succeeds, even if nothing was posted.
                        If lSaleType = "CDN" Then
                            gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR1 set IDResult ='F', TransId=0,uploadmsg='Invoice Reff Mandatory' where (RefGstVno ='' or RefGstVno is null)", 0)
                            gda.InsertUpdateDeleteRecord("update s set s.IDResult =z.IDResult, s.TransId = z.TransId,s.uploadmsg=z.uploadmsg from SP1GstSumm S  inner join zzTmpUploadGSTR1 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  where s.vdt >= '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and s.vdt <= '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "'  and (z.RefGstVno ='' or z.RefGstVno is null)", 0)
                        End If
                    End If
                    mVnos = ""

                    ' The threshold advances by gBatch after every flushed batch.
                    mBatch = mBatch + Module1.gBatch
                End If

            Next
        Catch ex As SqlException
            Dim mLine As Integer = 0
            If Int32.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), mLine) Then
            Else
                Module1.CreateTextFile("GSTR1SaleInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
            End If
            Module1.CreateTextFile("GSTR1SaleInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
        Catch ex As System.IO.IOException
            Dim mLine As Integer = 0
            If Int32.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), mLine) Then
            Else
                mLine = 0
            End If
            Module1.CreateTextFile("GSTR1SaleInvIO_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
        Catch ex As Exception
            Dim mLine As Integer = 0
            If Int32.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), mLine) Then
            Else
                mLine = 0
            End If
            Module1.CreateTextFile("GSTR1SaleInv_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " ErrorLine " & mLine, "ErrLog")
        Finally
            ' ta always holds a DataTable here: either the one created at declaration or the last
            ' one read from zzTmpUploadGSTR.
            ta.Dispose()
            ta = Nothing
            JA = Nothing
            JO = Nothing
            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try
        DropTempTables()
    End Sub


#End Region

#Region "Controls"
    ''' <summary>
    ''' Grid read by UploadDataPRISAVO_Failed. It must have Tag and invoiceNo columns, and its full
    ''' RowCount sets the batch boundaries.
    ''' </summary>
    Friend WithEvents grid_SaleInvoice As System.Windows.Forms.DataGridView
#End Region


End Class
