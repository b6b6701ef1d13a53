' Uploads purchase invoice data from the form's invoice grid to remote web endpoints in batches,
' and records each invoice's outcome in local status tables. Invoice numbers are gathered from
' GridInvoice into a quoted SQL list, which a builder routine (GSTR2InvoiceData_Karvy or
' GSTR2InvoiceData) turns into temporary tables. Those rows are serialized to JSON and posted
' through methodRequest, and the reply is kept in mStrResponse and checked with CheckStatusErr
' before it is parsed. Status is written to zzTmpUploadGSTR2 and copied onto SP1GstSumm through a
' join on date, type and number. DropTempTables clears the temporary objects after a run, and the
' grid handlers keep the invalid-invoice summary in step with the selected row.
Imports System.Data.SqlClient
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Threading
Imports Newtonsoft.Json
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each batch's rows are sent as one list under a key chosen by lSaleType, and success is read
    ''' from a single "transid" value in the reply. lStatusvno and lAmendment are not read here.
    ''' </summary>
    Private Sub UploadDataKARVY(ByVal lSaleType As String, Optional ByVal lStatusvno As String = "", Optional ByVal lAmendment As Boolean = False)
        Dim lTotalRec As Integer
        Dim lRet As Boolean
        Dim lJsonArray As JArray
        Dim lJsonObj As JObject
        Dim lJson As String = ""
        Dim lCdi As String = ""
        Dim lAllDataJson As String = ""
        Dim InvNoStr As String = ""
        Dim dt As New DataTable
        Dim dtItems As New DataTable
        ' Holds the row count at which the next batch is flushed. It starts at gBatch and grows by
        ' gBatch after each flush.
        Dim lBatchCntr As Integer = gBatch
        Dim lListKey As String = ""
        Dim lUrl As String
        Application.DoEvents()
        Try
            ' The connectivity check only writes a log entry and the upload still goes ahead. Any
            ' exception thrown by the check is swallowed.
            If CheckForInternetConnection() = False Then
                CreateTextFile("GSTR2SaleInv.txt", "No Internet Connection", "ErrLog")
            End If
        Catch ex As Exception
        End Try

        ' B2BR and B2BUR share the invoice endpoint, and CDN has its own. Any other sale type goes
        ' to the export URL without setting a list key.
        If lSaleType = "B2BR" Or lSaleType = "B2BUR" Then
            lListKey = "purchaseinvoicelist"
            lUrl = mUrl_PurInvoice
        ElseIf lSaleType = "CDN" Then
            lListKey = "purchasecdnlist"
            lUrl = mUrl_PurCdn
        Else
            lUrl = mUrl_PurExport
        End If

        Dim lTransId As JValue

        ' The record count is read from the label text through Val, so an empty or non-numeric
        ' label gives 0 and nothing is uploaded.
        lTotalRec = Val(lblTotalRec.Text)
        If lTotalRec = 0 Then

        Else
            ShowHideMessage(True, "Uploading data please wait !!!")
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = lTotalRec
            Try
                For i As Integer = 0 To lTotalRec - 1
                    ProgressBar1.Value += 1
                    ' Single quotes are doubled so each number stays inside its SQL literal. For
                    ' example, AB'1 becomes 'AB''1',.
                    InvNoStr = InvNoStr & "'" & GridInvoice.Item("invoiceNo", i).Value.ToString.Replace("'", "''") & "',"
                    ' A batch is flushed when row i+1 reaches the batch counter or is the last
                    ' row. With gBatch = 50 and 120 rows, flushes happen at i = 49, 99 and 119.
                    If (InvNoStr <> "") And (lBatchCntr = i + 1 Or lTotalRec = i + 1) Then
                        Try
                            ' Removes the previous batch's result table. The error raised when it
                            ' does not exist is ignored.
                            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
                        Catch ex As Exception

                        End Try
                        ' Drops the trailing comma so the list is valid inside IN (...).
                        InvNoStr = InvNoStr.Substring(0, Len(InvNoStr) - 1)
                        ' With any show-all box ticked, invoices that were already uploaded get
                        ' their status cleared before resending. The second statement copies that
                        ' cleared status onto SP1GstSumm rows within the chosen date range, using
                        ' #-delimited date literals.
                        If ChkShowAllSale.Checked = True Or chkShowAllCDN.Checked = True Or chkShowAllExp.Checked = True Then
                            gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='', TransId=0 ,uploadmsg=''  where GSTVnoParty in (" & InvNoStr & ")")
                            gda.InsertUpdateDeleteRecord("update SP1GstSumm S inner join zzTmpUploadGSTR2 z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  set s.IDResult = z.IDResult,s.TransId = z.TransId,s.uploadmsg = z.uploadmsg   where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# and z.GSTVnoParty in (" & InvNoStr & ")")
                        End If
                        ' The builder fills zzTmpUploadGSTR for this batch. When it returns False,
                        ' nothing is posted, but the batch counter still advances below.
                        lRet = GSTR2InvoiceData_Karvy(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), InvNoStr, lSaleType, mHSNno, rdvdt.Checked)
                        If lRet = True Then
                            dt = gda.GetDataTable("select * from zzTmpUploadGSTR")
                            lJson = JsonConvert.SerializeObject(dt)

                            If dt.Rows.Count > 0 Then
                                ' The JSON array of rows is wrapped under the list key, for
                                ' example {"purchasecdnlist":[{...},{...}]}.
                                lAllDataJson = "{""" + lListKey + """:" + lJson & "}"
                                Thread.Sleep(2000)
                                mStrResponse = methodRequest(lUrl, lAllDataJson, "POST", lSaleType)
                                ' Every batch's response and request are logged. Colons in the
                                ' timestamp are replaced because they are not allowed in file
                                ' names.
                                CreateTextFile1("PurchaseDet_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & lAllDataJson, "ErrLog")
                                ' On an error status, the whole upload stops and later batches are
                                ' skipped. The Finally block still resets the UI, but
                                ' DropTempTables at the end is not reached.
                                If CheckStatusErr() = True Then
                                    CreateTextFile("PurInv_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
                                    ProgressBar1.Value = 0
                                    ProgressBar1.Visible = False
                                    Exit Sub
                                Else
                                    ' lBatchCntr - gBatch is the first row of the current batch.
                                    ' With gBatch = 50 the ranges marked are 0-49, 50-99 and
                                    ' 100-119.
                                    MarkSent(GridInvoice, lBatchCntr - gBatch, i)
                                    lJsonObj = JObject.Parse(mStrResponse)
                                    ' When the reply has no "transid", the statuses for this batch
                                    ' are left unchanged.
                                    lTransId = CType(lJsonObj.GetValue("transid"), JValue)
                                    If Not lTransId Is Nothing Then
                                        ' Marks the batch as 'P' with the returned transaction id.
                                        ' The join below then copies both values onto SP1GstSumm,
                                        ' and Get_SaleInvoice is called with that id.
                                        gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='P', TransId=" & lTransId.ToString & " where GSTVnoParty in (" & InvNoStr & ")")
                                        ' update GST file (tagged GST file)
                                        gda.InsertUpdateDeleteRecord("update  SP1GstSumm s inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  Set s.IDResult =z.IDResult, s.TransId = z.TransId   where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#  and z.GSTVnoParty in (" & InvNoStr & ")")
                                        Get_SaleInvoice(CType(lTransId, Integer), lSaleType)
                                    End If
                                End If

                            End If
                            ' For CDN, this runs whenever the builder succeeded, whatever the
                            ' reply. It marks every row in zzTmpUploadGSTR2 with no reference
                            ' number as failed, not only rows of this batch.
                            If lSaleType = "CDN" Then
                                gda.InsertUpdateDeleteRecord("update zzTmpUploadGSTR2 set IDResult ='F', TransId=0,uploadmsg='Invoice Reff Mandatory' where (RefGstVno ='' or RefGstVno is null)")
                                gda.InsertUpdateDeleteRecord("update  SP1GstSumm s inner join zzTmpUploadGSTR2 Z  on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno)  set s.IDResult =z.IDResult, s.TransId = z.TransId,s.uploadmsg=z.uploadmsg  where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#  and (z.RefGstVno ='' or z.RefGstVno is null)")
                            End If
                        End If
                        ' Resets the list and moves the flush point one batch further on.
                        InvNoStr = ""
                        lBatchCntr = lBatchCntr + gBatch
                    End If
                Next
            Catch ex As SqlClient.SqlException
                Dim lErrLine As Integer = 0
                ' The text after the last space of the stack trace is parsed as a number. When the
                ' trace ends in a frame with a line number, that number is logged; otherwise 0 is
                ' logged.
                If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) = False Then
                    lErrLine = 0
                End If
                CreateTextFile("GSTR2PurInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lErrLine, "ErrLog")
            Catch ex As IOException
                Dim lErrLine As Integer = 0

                If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) = False Then
                    lErrLine = 0
                End If
                CreateTextFile("GSTR2PurInvIO_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lErrLine, "ErrLog")
            Catch ex As Exception
                Dim lErrLine As Integer = 0
                If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) = False Then
                    lErrLine = 0
                End If
                CreateTextFile("GSTR2PurInv_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lErrLine, "ErrLog")
            Finally
                ' Runs on every exit path, including the early Exit Sub, so the progress UI is
                ' always hidden.
                dt = Nothing
                lJsonArray = Nothing
                lJsonObj = Nothing
                ShowHideMessage(False, "Generating Data Please wait...")
                ProgressBar1.Value = 0
                ProgressBar1.Visible = False
            End Try

            ' Cleans up the temporary procedure, type and tables once all batches are done.
            DropTempTables()
        End If
    End Sub
    ''' <summary>
    ''' Builds one nested JSON document per batch, with each invoice header carrying its own "items"
    ''' array, and reads a per-invoice result from the reply's "allData" array.
    ''' </summary>
    Private Sub UploadData(ByVal lSaleType As String, Optional ByVal lStatusvno As String = "")
        Dim lTotalRec As Integer
        Dim lRet As Boolean
        Dim lJsonArray, lResultArray As JArray
        Dim lJsonObj As JObject
        Dim lJson As String = ""
        Dim lItemsJson As String = ""
        Dim lAllDataJson As String = ""
        Dim lCdi As String
        Dim InvNoStr As String = ""
        Dim dt As New DataTable
        Dim dtItems As New DataTable
        Dim lBatchCntr As Integer = gBatch
        Dim strErr As String = ""
        Application.DoEvents()
        Try
            If CheckForInternetConnection() = False Then
                CreateTextFile("GSTR2SaleInv.txt", "No Internet Connection", "ErrLog")
            End If
        Catch ex As Exception

        End Try
        Dim message, customerDocumentNumber, success As JValue
        lTotalRec = Val(lblTotalRec.Text)
        ' An empty grid count leaves before any UI change or cleanup.
        If lTotalRec = 0 Then
            Exit Sub
        End If
        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = lTotalRec
        Try
            For i As Integer = 0 To lTotalRec - 1
                ProgressBar1.Value += 1
                InvNoStr = InvNoStr & "'" & GridInvoice.Item("invoiceNo", i).Value.ToString.Replace("'", "''") & "',"
                If (InvNoStr <> "") And (lBatchCntr = i + 1 Or lTotalRec = i + 1) Then
                    Try
                        ' Both upload tables from the previous batch are dropped before the
                        ' builder recreates them. A missing table is ignored.
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR2")
                    Catch ex As Exception

                    End Try
                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR2")
                    Catch ex As Exception

                    End Try
                    InvNoStr = InvNoStr.Substring(0, Len(InvNoStr) - 1)
                    ' Fills zzTmpUploadGSTR2 with header rows and zzTmpUploadItemsGSTR2 with item
                    ' rows for the invoices in this batch.
                    lRet = GSTR2InvoiceData(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), InvNoStr, lSaleType, mHSNno, rdvdt.Checked)
                    If lRet = True Then
                        dt = gda.GetDataTable("select * from zzTmpUploadGSTR2")
                        lJson = JsonConvert.SerializeObject(dt)
                        ' The rows are parsed into a JArray so each header can be serialized and
                        ' spliced on its own.
                        lJsonArray = JArray.Parse(lJson)
                        dt.Dispose()
                        For j As Integer = 0 To lJsonArray.Count - 1
                            ' The header's "cdi" value is the key that links it to its rows in the
                            ' items table.
                            lCdi = lJsonArray(j)("cdi").ToString
                            dtItems = gda.GetDataTable("select * from zzTmpUploadItemsGSTR2 where invoiceNo in ('" & lCdi.Replace("'", "''") & "')")
                            ' The link column is removed so it does not appear inside each item.
                            dtItems.Columns.Remove("invoiceNo")
                            lJson = JsonConvert.SerializeObject(lJsonArray(j))
                            lItemsJson = CreateJson(dtItems)
                            dtItems.Dispose()
                            ' A header with no cdi or no items is left out of the document.
                            If (lCdi <> "") And (lItemsJson <> "") Then
                                lAllDataJson = lAllDataJson & lJson
                                ' Cuts the header's closing brace so "items" can be added inside
                                ' it. For example, {"cdi":"A1"} becomes
                                ' {"cdi":"A1","items":[...]},.
                                lAllDataJson = Microsoft.VisualBasic.Left(lAllDataJson, Len(lAllDataJson) - 1)
                                lAllDataJson = lAllDataJson & ",""items"":" & lItemsJson & "},"
                                lJson = ""
                                lItemsJson = ""
                            End If
                            lCdi = ""
                        Next
                        If lAllDataJson <> "" Then
                            ' Removes the final "}," and adds it back as "}]}". For example,
                            ' {a},{b}, becomes {"gstin":...,"invoices":[{a},{b}]}.
                            lAllDataJson = lAllDataJson.Substring(0, lAllDataJson.Length - 2)
                            lAllDataJson = "{""gstin"":""" & gGSTNo & """,""invoices"":[" & lAllDataJson & "}]}"
                            ' Each batch waits 30 seconds before it is posted.
                            Thread.Sleep(30000)
                            ' The invoice endpoint is used whatever the sale type. lSaleType is
                            ' used only in the stored failure messages.
                            mStrResponse = methodRequest(mUrl_PurInvoice, lAllDataJson, "POST", "")
                            CreateTextFile1("PurDet_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & vbNewLine & lAllDataJson, "ErrLog")

                            ' On an error status, the batch is logged and the loop moves on to the
                            ' next batch, unlike UploadDataKARVY.
                            If CheckStatusErr() = True Then
                                CreateTextFile("GSTR2SaleInv_Errlog_" & mStatusCode.ToString & "_" & Replace(Date.Now, ":", ".") & ".txt", mStrResponse & vbNewLine & lAllDataJson, "ErrLog")
                            Else
                                MarkSent(GridInvoice, lBatchCntr - gBatch, i)
                                lJsonObj = JObject.Parse(mStrResponse)
                                mStrResponse = ""
                                ' Each "allData" entry reports success, the customer document
                                ' number and a message for one invoice.
                                lResultArray = lJsonObj.GetValue("allData")
                                If Not lResultArray Is Nothing Then
                                    For j As Integer = 0 To lResultArray.Count - 1
                                        success = lResultArray(j).SelectToken("success")
                                        customerDocumentNumber = lResultArray(j).SelectToken("customerDocumentNumber")
                                        message = lResultArray(j).SelectToken("message")
                                        ' A JSON boolean false prints as "False". A failure stores
                                        ' a message prefixed with the sale type, such as
                                        ' B2BR-text, matched through Salepurchase1.GSTvnoParty.
                                        If success.ToString = "False" Then
                                            gda.InsertUpdateDeleteRecord("update (SP1GstSumm SG inner join Salepurchase1 s1 on (SG.vtype = s1.vtyp and SG.vdt = s1.vdt and SG.vno=s1.vno)) set Sg.IDResult='F',Sg.UploadMsg='" & lSaleType & "-" & message.ToString.Replace("'", "''") & "'  where s1.GSTvnoParty in ('" & customerDocumentNumber.ToString.Replace("'", "''") & "')")
                                        Else
                                            gda.InsertUpdateDeleteRecord("update (SP1GstSumm SG inner join Salepurchase1 s1 on (SG.vtype = s1.vtyp and SG.vdt = s1.vdt and SG.vno=s1.vno)) set Sg.IDResult='P',Sg.UploadMsg='' where s1.GSTvnoParty in ('" & customerDocumentNumber.ToString.Replace("'", "''") & "')")
                                        End If
                                    Next
                                End If
                            End If
                            ' Clears the document so the next batch starts empty.
                            lAllDataJson = ""
                        End If
                    End If
                    InvNoStr = ""
                    lBatchCntr = lBatchCntr + gBatch
                End If
            Next
        Catch ex As SqlClient.SqlException
            Dim lErrLine As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) = False Then
                lErrLine = 0
            End If
            CreateTextFile("GSTR2SaleInvSQL_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lErrLine, "ErrLog")
        Catch ex As IOException
            Dim lErrLine As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) = False Then
                lErrLine = 0
            End If
            CreateTextFile("GSTR2SaleInvIO_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lErrLine, "ErrLog")
        Catch ex As Exception
            Dim lErrLine As Integer = 0
            If Integer.TryParse(ex.StackTrace.Substring(ex.StackTrace.LastIndexOf(" "c)), lErrLine) = False Then
                lErrLine = 0
            End If
            CreateTextFile("GSTR2SaleInv_Errlog_" & Replace(Date.Now, ":", ".") & ".txt", ex.Message & vbNewLine & " ErrorLine " & lErrLine, "ErrLog")
        Finally
            ' dt was already disposed after serialization. Disposing it again here covers the
            ' paths that never reached that line.
            dt.Dispose()
            dt = Nothing
            lJsonArray = Nothing
            lJsonObj = Nothing
            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try

        DropTempTables()
    End Sub

    ''' <summary>
    ''' Each drop sits in its own Try, so an object that is missing does not stop the others from
    ''' being dropped.
    ''' </summary>
    Private Sub DropTempTables()
        Try
            gda.InsertUpdateDeleteRecord("drop procedure [ResultGSTR2]")
        Catch ex As Exception
        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop type [GSTR2Type]")
        Catch ex As Exception

        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpGSTR2Result")
        Catch ex As Exception

        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
        Catch ex As Exception

        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR2")
        Catch ex As Exception

        End Try
    End Sub

#Region " Windows Form Designer generated code "


#End Region

    ''' <summary>
    ''' Any of the seven option buttons clears the selected voucher and add-invoice flag and then
    ''' reloads through btnOk_Click. CheckedChanged fires for the button losing its check as well as
    ''' the one gaining it.
    ''' </summary>
    Private Sub rdB2BR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdB2BR.CheckedChanged, rdIMPGStatus.CheckedChanged, rdCdnStatus.CheckedChanged, rdIMPGView.CheckedChanged, rdPurchaseStatus.CheckedChanged, rdCdnView.CheckedChanged, rdB2BUR.CheckedChanged
        mGSTvno = ""
        mAddInvoice = False
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub chkTagAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTagAll.CheckedChanged
        If chkTagAll.Checked = True Then
            For Each r As DataGridViewRow In grid_SaleInvoice.Rows
                ' Tagging stops at the first row whose invoice number is DBNull, so the rows after
                ' it stay untagged.
                If IsDBNull(grid_SaleInvoice.Item("invoiceNo", r.Index).Value) = True Then Exit For
                CType(r.Cells("Tag"), System.Windows.Forms.DataGridViewCheckBoxCell).Value = True
            Next
        Else
            For Each r As DataGridViewRow In grid_SaleInvoice.Rows
                ' Unticking clears the tag on every row, with no stop condition.
                CType(r.Cells("Tag"), System.Windows.Forms.DataGridViewCheckBoxCell).Value = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Any click on cell content refreshes the invalid-invoice summary for the current row.
    ''' </summary>
    Private Sub grid_SaleInvoice_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_SaleInvoice.CellContentClick
        FillInvalidPurInvSummary()
    End Sub

    Private Sub grid_SaleInvoice_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid_SaleInvoice.KeyDown
        If e.KeyCode = Keys.Down Then
            ' The grid's own arrow handling is suppressed, so the selection moves exactly one row
            ' and lands on column 0.
            e.SuppressKeyPress = True

            If grid_SaleInvoice.CurrentRow IsNot Nothing AndAlso grid_SaleInvoice.CurrentRow.Index < grid_SaleInvoice.RowCount - 1 Then
                grid_SaleInvoice.CurrentCell = grid_SaleInvoice(0, grid_SaleInvoice.CurrentRow.Index + 1)
            End If
            ' The summary is refreshed even when already on the last row and the selection did not
            ' move.
            Call grid_SaleInvoice_CellContentClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Up Then
            e.SuppressKeyPress = True

            If grid_SaleInvoice.CurrentRow IsNot Nothing AndAlso grid_SaleInvoice.CurrentRow.Index > 0 Then
                grid_SaleInvoice.CurrentCell = grid_SaleInvoice(0, grid_SaleInvoice.CurrentRow.Index - 1)
            End If
            ' Same as the Down case: the summary is refreshed even at the first row.
            Call grid_SaleInvoice_CellContentClick(Nothing, Nothing)
        End If
    End Sub

End Class
