' Uploads GST sale invoices to a remote service in batches and records the per-invoice result
' against the local sales tables. Each routine walks a grid row by row and collects a quoted list
' of invoice numbers. At each batch boundary it drops two scratch tables and has GSTRInvoiceData
' refill them. It then builds one JSON body from the header rows and their item rows and POSTs it
' through methodRequest. When CheckStatusErr reports no error, the batch's grid rows are marked
' through MarkSent and each returned document's success flag is written to SP1GstSumm. The
' module-level mStrResponse carries the service reply from the request to the parsing step, and
' the scratch tables are dropped again after the last batch.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.WebException
Imports System.Math

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sends the invoices listed in GridInvoice in batches of 500. The row count is taken from the
    ''' lblTotalRec caption, not from the grid, so the caption must not exceed the grid's row count.
    ''' After each POST the reply and payload are logged and the thread pauses for ten seconds.
    ''' </summary>
    Private Sub UploadData(ByVal lSaleType As String, Optional ByVal lStatusvno As String = "")
        Dim lResult As Boolean
        Dim k As Integer
        Dim strFinal As String = ""
        Dim lCdi As String = ""
        Dim JsonString As String = ""
        Dim lInvoiceNo As String = ""
        Dim lDs As New DataSet

        Dim lBatchEndRow As Integer
        Dim lBatchSize As Integer

        Dim Dt As New DataTable
        Dim dtItems As New DataTable

        Dim lJsonString As String
        Dim jObject As JObject
        Dim jArraAllRecord As JArray
        Dim jArray As JArray
        Dim j As Integer
        Dim llblTotalRecCount As Integer

        ' lBatchEndRow is the 1-based row number at which the current batch closes, so it starts
        ' equal to the batch size.
        lBatchEndRow = 500
        lBatchSize = 500

        Application.DoEvents()

        Try
            ' When the check reports no connection, the routine logs and returns before touching
            ' the UI. An exception thrown by the check itself is swallowed and the upload
            ' proceeds.
            If CheckForInternetConnection() = False Then
                CreateTextFile("GSTR1SaleInv.txt", "No Internet Connection", "ErrLog")
                Exit Sub
            End If
        Catch ex As Exception
            'No internet connection
        End Try

        ' Val returns 0 for an empty or non-numeric caption, so nothing is uploaded in that case.
        llblTotalRecCount = Val(lblTotalRec.Text)

        If llblTotalRecCount = 0 Then Exit Sub

        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = llblTotalRecCount

        Try
            For k = 0 To llblTotalRecCount - 1

                ProgressBar1.Value = ProgressBar1.Value + 1

                ' Builds an SQL IN list with single quotes doubled, so an invoice O'1 is appended
                ' as 'O''1',. The trailing comma is cut off just before the list is used.
                lInvoiceNo = lInvoiceNo & "'" & Replace(GridInvoice.Item("invoiceNo", k).Value.ToString, "'", "''") & "',"

                ' A batch closes every 500 rows or at the last row. With 1200 rows it closes at
                ' rows 500, 1000 and 1200, giving batches of 500, 500 and 200. lBatchEndRow only
                ' advances when a batch is sent.
                If lInvoiceNo <> "" And (lBatchEndRow = k + 1 Or llblTotalRecCount = k + 1) Then
                    ' Both scratch tables are dropped before GSTRInvoiceData fills them for this
                    ' batch, so rows from the previous batch cannot leak into the JSON. Drop
                    ' errors are ignored because the tables may not exist yet.
                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
                    Catch ex As Exception
                        'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
                    End Try
                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR")
                    Catch ex As Exception
                        'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
                    End Try
                    lInvoiceNo = lInvoiceNo.Substring(0, Len(lInvoiceNo) - 1)
                    ' The dates are passed as text in dd-MMM-yyyy form. The scratch tables are
                    ' only read when the call returns True.
                    lResult = GSTRInvoiceData(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), lInvoiceNo, lSaleType)
                    If lResult = True Then
                        Dt = gda.GetDataTable("select * from zzTmpUploadGSTR ")

                        ' Json.NET serializes a DataTable as an array with one object per row,
                        ' keyed by column name. That is why each element can be read as one
                        ' invoice header.
                        lJsonString = JsonConvert.SerializeObject(Dt)

                        'gstrData table has only main data of json so that add loop for each inner json 
                        jArraAllRecord = JArray.Parse(lJsonString)
                        lDs.Dispose()
                        Dt.Dispose()

                        'Now add other inner data by looping for loop
                        For j = 0 To jArraAllRecord.Count - 1
                            ' The header's cdi value is the key that links it to the invoiceNo
                            ' column of the items table.
                            lCdi = jArraAllRecord.Item(j)("cdi").ToString
                            dtItems = gda.GetDataTable("select * from zzTmpUploadItemsGSTR where invoiceNo in ('" & Replace(lCdi, "'", "''") & "')")
                            ' The link column is removed so that it does not appear inside every
                            ' item object.
                            dtItems.Columns.Remove("invoiceNo")
                            JsonString = JsonConvert.SerializeObject(jArraAllRecord.Item(j))
                            lJsonString = CreateJson(dtItems)
                            dtItems.Dispose()

                            If lCdi <> "" And lJsonString <> "" Then
                                ' Splices the items into the header object. For example,
                                ' {"cdi":"A1"} loses its closing brace and becomes
                                ' {"cdi":"A1","items":[...]},. A header with an empty cdi or empty
                                ' item JSON is left out of the batch.
                                strFinal = strFinal & JsonString
                                strFinal = Strings.Left(strFinal, Len(strFinal) - 1)
                                strFinal = strFinal & ",""items"":" & lJsonString & "},"
                                JsonString = ""
                                lJsonString = ""
                            End If
                            lCdi = ""
                        Next

                        'use this finak json and call api
                        If strFinal <> "" Then
                            ' Strips the final "}," and the wrapper puts back "}" before "]}". The
                            ' body becomes {"gstin":"...","invoices":[{...},{...}]}.
                            strFinal = strFinal.Substring(0, strFinal.Length - 2)
                            strFinal = "{""gstin"":""" & gGSTNo & """,""invoices"":[" & strFinal & "}]}"

                            ' The reply is logged with the payload under a timestamped name.
                            ' Colons in the time are replaced with dots so the name is usable as a
                            ' file name.
                            mStrResponse = methodRequest(mUrl_SaleInvoice, strFinal, "POST", "")
                            CreateTextFile1("SaleDet_" & Replace(System.DateTime.Now, ":", ".") & ".txt", mStrResponse & vbCrLf & strFinal, "ErrLog")
                            ' This blocks the UI thread for ten seconds after every batch, whether
                            ' or not the batch succeeded.
                            Threading.Thread.Sleep(10000)

                            ' On an error status the batch is only logged, with mStatusCode in the
                            ' file name. No grid rows or database flags change, and the loop goes
                            ' on to the next batch.
                            If CheckStatusErr() Then
                                CreateTextFile("GSTR1SaleInv_Errlog_" & mStatusCode.ToString & "_" & Replace(System.DateTime.Now, ":", ".") & ".txt", mStrResponse & vbCrLf & strFinal, "ErrLog")
                            Else
                                ' Passes the batch's first row index and the current row. For the
                                ' last of 1200 rows this is 1000 and 1199.
                                MarkSent(GridInvoice, lBatchEndRow - lBatchSize, k)
                                jObject = JObject.Parse(mStrResponse)

                                mStrResponse = ""

                                ' allData holds one entry per submitted document. When it is
                                ' absent, nothing is written back.
                                jArray = jObject.GetValue("allData")
                                If jArray Is Nothing = False Then
                                    Dim success As JValue
                                    Dim customerDocumentNumber As JValue
                                    Dim message As JValue
                                    For i As Integer = 0 To jArray.Count - 1
                                        success = jArray.Item(i).SelectToken("success")
                                        customerDocumentNumber = jArray.Item(i).SelectToken("customerDocumentNumber")
                                        message = jArray.Item(i).SelectToken("message")

                                        ' A boolean false from JSON renders as "False" through
                                        ' ToString. A failed document gets IDResult 'F' and a
                                        ' message prefixed with the sale type. Any other value
                                        ' gets 'P' and an empty message.
                                        If success.ToString = "False" Then
                                            ' The summary row is found through Salepurchase1 by
                                            ' voucher type, date and number, matched on the
                                            ' document number the service echoes back in
                                            ' customerDocumentNumber.
                                            gda.InsertUpdateDeleteRecord("update (SP1GstSumm SG inner join Salepurchase1 s1 on (SG.vtype = s1.vtyp and SG.vdt = s1.vdt and SG.vno=s1.vno)) set Sg.IDResult='F',Sg.UploadMsg='" & Replace(lSaleType, "'", "''") & "-" & Replace(message.ToString, "'", "''") & "'  where s1.GSTvno in ('" & Replace(customerDocumentNumber.ToString, "'", "''") & "')")
                                        Else
                                            gda.InsertUpdateDeleteRecord("update (SP1GstSumm SG inner join Salepurchase1 s1 on (SG.vtype = s1.vtyp and SG.vdt = s1.vdt and SG.vno=s1.vno)) set Sg.IDResult='P',Sg.UploadMsg='' where s1.GSTvno in ('" & Replace(customerDocumentNumber.ToString, "'", "''") & "')")
                                        End If

                                    Next
                                End If
                            End If
                            strFinal = ""
                        End If
                    End If
                    ' The list is cleared and the boundary moved on after every closed batch,
                    ' whether or not the upload succeeded or GSTRInvoiceData returned True.
                    lInvoiceNo = ""
                    lBatchEndRow = lBatchEndRow + lBatchSize
                End If
            Next
        Catch ex As Exception
            ' Any exception ends all remaining batches. Only the message and the line number of
            ' the top stack frame are logged.
            Dim st As New System.Diagnostics.StackTrace(ex, True)
            CreateTextFile("GSTR1SaleInv_Errlog_" & Replace(System.DateTime.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " STACK " & st.GetFrame(0).GetFileLineNumber().ToString(), "ErrLog")
        Finally
            ' Resets the wait message and progress bar even when the loop was aborted.
            Dt.Dispose()
            Dt = Nothing
            jArraAllRecord = Nothing
            jObject = Nothing

            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try

        ' The scratch tables are dropped once more so none are left behind after the run.
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
        Catch ex As Exception
            'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR")
        Catch ex As Exception
            'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
        End Try

    End Sub

    ''' <summary>
    ''' Re-sends only the rows ticked in the Tag column of grid_SaleInvoice, in windows of 2000 grid
    ''' rows. Unlike UploadData, it writes no reply log after a successful POST and does not pause
    ''' between batches.
    ''' </summary>
    Private Sub UploadFailed(ByVal lSaleType As String)

        Dim lResult As Boolean
        Dim k As Integer
        Dim strFinal As String = ""
        Dim lCdi As String = ""
        Dim JsonString As String = ""
        Dim lInvoiceNo As String = ""


        Dim lBatchEndRow As Integer
        Dim lBatchSize As Integer

        Dim Dt As New DataTable
        Dim dtItems As New DataTable

        Dim lJsonString As String
        Dim jObject As JObject
        Dim jArraAllRecord As JArray
        Dim jArray As JArray
        Dim j As Integer
        Dim llblTotalRecCount As Integer

        lBatchEndRow = 2000
        lBatchSize = 2000

        Application.DoEvents()

        Try
            If CheckForInternetConnection() = False Then
                CreateTextFile("GSTR1FailedSaleInv.txt", "No Internet Connection", "ErrLog")
                Exit Sub
            End If
        Catch ex As Exception
            'No internet connection
        End Try

        ' The loop bound and the progress maximum both come from the grid's own row count.
        llblTotalRecCount = grid_SaleInvoice.RowCount

        If llblTotalRecCount = 0 Then Exit Sub

        ShowHideMessage(True, "Uploading data please wait !!!")
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = llblTotalRecCount

        Try
            For k = 0 To grid_SaleInvoice.RowCount - 1

                ProgressBar1.Value = ProgressBar1.Value + 1

                ' Only ticked rows enter the IN list. Unticked rows still advance k and the batch
                ' window.
                If grid_SaleInvoice.Item("Tag", k).Value = True Then
                    lInvoiceNo = lInvoiceNo & "'" & Replace(grid_SaleInvoice.Item("invoiceNo", k).Value.ToString, "'", "''") & "',"
                End If

                ' A batch closes every 2000 grid rows or at the last row. Unticked rows still
                ' count toward the 2000, and a window with no ticked invoices is skipped.
                If lInvoiceNo = "" And lBatchEndRow = k + 1 Then lBatchEndRow = lBatchEndRow + lBatchSize
                ' With 5000 rows and ticks only at rows 2500 and 4999: at row 2000 the list is
                ' empty, so the boundary moves to 4000. At row 4000 the batch holding row 2500 is
                ' sent and the boundary becomes 6000. Row 4999 is then sent when the last row,
                ' 5000, is reached.
                If lInvoiceNo <> "" And (lBatchEndRow = k + 1 Or llblTotalRecCount = k + 1) Then

                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
                    Catch ex As Exception
                        'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
                    End Try
                    Try
                        gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR")
                    Catch ex As Exception
                        'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
                    End Try
                    ' Removes the trailing comma left by the last appended invoice number.
                    lInvoiceNo = lInvoiceNo.Substring(0, Len(lInvoiceNo) - 1)

                    lResult = GSTRInvoiceData(Format(dtpFrom.Value, "dd-MMM-yyyy"), Format(dtpTo.Value, "dd-MMM-yyyy"), lInvoiceNo, lSaleType)
                    If lResult = True Then
                        Dt = gda.GetDataTable("select * from zzTmpUploadGSTR ")

                        lJsonString = JsonConvert.SerializeObject(Dt)

                        'gstrData table has only main data of json so that add loop for each inner json 
                        jArraAllRecord = JArray.Parse(lJsonString)
                        Dt.Dispose()

                        'Now add other inner data by looping for loop
                        For j = 0 To jArraAllRecord.Count - 1
                            ' The previous item table is disposed at the top of each pass, before
                            ' the next one is fetched into the same variable.
                            dtItems.Dispose()
                            lCdi = jArraAllRecord.Item(j)("cdi").ToString
                            dtItems = gda.GetDataTable("select * from zzTmpUploadItemsGSTR where invoiceNo in ('" & Replace(lCdi, "'", "''") & "')")
                            ' The link column is removed so the items serialize without the
                            ' invoice number.
                            dtItems.Columns.Remove("invoiceNo")
                            JsonString = JsonConvert.SerializeObject(jArraAllRecord.Item(j))
                            lJsonString = CreateJson(dtItems)

                            If lCdi <> "" And lJsonString <> "" Then
                                ' Same splice as in UploadData: the header's closing brace is
                                ' replaced by an "items" array and the object is closed with "},".
                                strFinal = strFinal & JsonString
                                strFinal = Strings.Left(strFinal, Len(strFinal) - 1)
                                strFinal = strFinal & ",""items"":" & lJsonString & "},"
                                JsonString = ""
                                lJsonString = ""

                            End If
                            lCdi = ""
                        Next

                        'use this finak json and call api
                        If strFinal <> "" Then
                            ' Strips the last "}," before wrapping the invoices in the gstin
                            ' envelope.
                            strFinal = strFinal.Substring(0, strFinal.Length - 2)
                            strFinal = "{""gstin"":""" & gGSTNo & """,""invoices"":[" & strFinal & "}]}"

                            mStrResponse = methodRequest(mUrl_SaleInvoice, strFinal, "POST", "")

                            ' A failed status is logged with the payload, and the batch's rows
                            ' keep their colour and database flags.
                            If CheckStatusErr() Then
                                CreateTextFile("GSTR1SaleFailedInv_Errlog_" & mStatusCode.ToString & "_" & Replace(System.DateTime.Now, ":", ".") & ".txt", mStrResponse & vbCrLf & strFinal, "ErrLog")
                            Else
                                ' Ticked rows turn green once the service has answered for their batch.
                                MarkSent(grid_SaleInvoice, lBatchEndRow - lBatchSize, k, True)
                                jObject = JObject.Parse(mStrResponse)

                                mStrResponse = ""

                                jArray = jObject.GetValue("allData")
                                If jArray Is Nothing = False Then
                                    Dim success As JValue
                                    Dim customerDocumentNumber As JValue
                                    Dim message As JValue
                                    For i As Integer = 0 To jArray.Count - 1
                                        success = jArray.Item(i).SelectToken("success")
                                        customerDocumentNumber = jArray.Item(i).SelectToken("customerDocumentNumber")
                                        message = jArray.Item(i).SelectToken("message")

                                        ' The success value is compared as text, so a boolean
                                        ' false is matched through its "False" rendering. Failures
                                        ' keep the sale type and the service message in UploadMsg.
                                        If success.ToString = "False" Then
                                            gda.InsertUpdateDeleteRecord("update (SP1GstSumm SG inner join Salepurchase1 s1 on (SG.vtype = s1.vtyp and SG.vdt = s1.vdt and SG.vno=s1.vno)) set Sg.IDResult='F',Sg.UploadMsg='" & Replace(lSaleType, "'", "''") & "-" & Replace(message.ToString, "'", "''") & "'  where s1.GSTvno in ('" & Replace(customerDocumentNumber.ToString, "'", "''") & "')")
                                        Else
                                            gda.InsertUpdateDeleteRecord("update (SP1GstSumm SG inner join Salepurchase1 s1 on (SG.vtype = s1.vtyp and SG.vdt = s1.vdt and SG.vno=s1.vno)) set Sg.IDResult='P',Sg.UploadMsg='' where s1.GSTvno in ('" & Replace(customerDocumentNumber.ToString, "'", "''") & "')")
                                        End If

                                    Next
                                End If

                            End If
                            strFinal = ""
                        End If
                    End If
                    ' The boundary advances by a full window after each closed batch, so the next
                    ' batch starts from the following row.
                    lInvoiceNo = ""
                    lBatchEndRow = lBatchEndRow + lBatchSize
                End If
            Next
        Catch ex As Exception
            ' An exception stops the remaining windows and is logged with the top frame's line
            ' number.
            Dim st As New System.Diagnostics.StackTrace(ex, True)
            CreateTextFile("GSTR1SaleFailedInv_Errlog_" & Replace(System.DateTime.Now, ":", ".") & ".txt", ex.Message & vbCrLf & " STACK " & st.GetFrame(0).GetFileLineNumber().ToString(), "ErrLog")
        Finally
            ' Resets the wait message and progress bar whether or not the loop completed.
            Dt.Dispose()
            Dt = Nothing

            ShowHideMessage(False, "Generating Data Please wait...")
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
        End Try

        ' The scratch tables are dropped after the run so none are left behind.
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR")
        Catch ex As Exception
            'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadItemsGSTR")
        Catch ex As Exception
            'Do not throw any message , this exceptions somtimes raise when first time run because gstrData table not avalable
        End Try

    End Sub


End Class
