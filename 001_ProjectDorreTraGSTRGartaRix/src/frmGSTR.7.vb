' Shows GSTR-1 upload status and exchanges data with the filing service over HTTP.
' GetSale_Invoices_Status reads zzTmpUploadGSTR1 rows marked 'P' or 'F' into grid_SaleInvoice,
' adds a Tag check box column and styles the grid. It then loads the current invoice's HSN lines
' from SP1Gst into a second grid, and clicks on the first grid reload that grid. Get_SaleInvoice
' fetches an upload's rejected invoices through GetRequest and writes 'F' with the error into
' zzTmpUploadGSTR1 and then SP1GstSumm, so they appear under Invalid. methodRequest records the
' HTTP status in the shared mStatusCode, which CheckStatusErr reads afterwards.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the invoices of the kind (INVOICE, CDN, EXPORT) that the service failed (Invalid, with
    ''' the reason) or took (Valid), from a work table filled afresh for the month.
    ''' </summary>
    Private Sub GetSale_Invoices_Status(ByVal lFlag As String)
        Dim lTAB As New DataTable
        ' lGstin is spliced into the select as an SQL expression, not a value. It is plain GSTNo
        ' for invoices and exports. The CDN branch swaps in a CASE that blanks the GSTIN when
        ' appdt falls after vdt, the same rule the Excel and upload queries use.
        Dim lGstin As String = "GSTNo"
        Try
            ' Each flag calls its own fill before the query reads zzTmpUploadGSTR1. Any other flag
            ' calls none, and the grid then lists whatever the table already holds.
            If lFlag = "INVOICE" Then
                FillB2bSale()
            ElseIf lFlag = "CDN" Then
                FillDNCN()
                lGstin = "case when appdt > vdt then '' else GSTNo end"
            ElseIf lFlag = "EXPORT" Then
                FillExport()
            End If
            ' zzTmpUploadGSTR1 holds a row per HSN line, so grouping on every listed column folds
            ' an invoice's lines into one grid row. GSTNo and appdt are in the GROUP BY because
            ' lGstin may refer to either. Style 103 turns vdt into dd/mm/yyyy text, while ORDER BY
            ' still sorts on vdt itself.
            mStrsql = "select isnull(altercode,'') as altercode,PartyName as customerName,statecode," & lGstin & " as customerGSTIN," & _
                "GSTvno as invoiceNo,convert(varchar(10),vdt,103) as invoiceDate,Amt as invoiceValue,UploadMsg as Reason,Vno as Vno,Vtyp as Vtype,transid as transid " & _
                "from zzTmpUploadGSTR1 where IdResult = @p0 " & _
                "group by altercode,PartyName,statecode,GSTNo,appdt,GSTvno,vdt,Amt,UploadMsg,Vno,Vtyp,transid order by vdt,Vtyp,vno"
            ' The Valid option lists rows marked 'P'. Otherwise the grid lists rows marked 'F',
            ' the mark Get_SaleInvoice writes for rejections.
            lTAB = RunSql(mStrsql, IIf(RdValid.Checked, "P", "F"))
            ' Pads the grid to at least 16 rows: with 3 rows read, i runs from 3 to 15 and adds
            ' 13. The padding also gives CurrentCell(0,0) a row to land on when nothing matched.
            If lTAB.Rows.Count < 15 Then
                For i As Integer = lTAB.Rows.Count To 15
                    lTAB.Rows.Add(lTAB.NewRow())
                Next
            End If
            ' The Tag column goes in among the columns the binding makes, and FillInvalidSaleInvSummary
            ' reads the current row.
            grid_SaleInvoice.DataSource = lTAB
            AddDataGridColumns()
            ' Selecting the first cell sets CurrentRow, which FillInvalidSaleInvSummary reads
            ' next. A padded row there has a null Vno, so the summary falls back to its default
            ' key.
            grid_SaleInvoice.CurrentCell = grid_SaleInvoice(0, 0)
            FillInvalidSaleInvSummary()
            ' Styling comes after binding because it looks columns up by the aliases of the select
            ' above. If an alias is renamed, that lookup fails and the error goes to the log
            ' below.
            InitGridGetSaleInv()
            grid_SaleInvoice.Focus()
        Catch ex As Exception
            ' The log file name ends with the last HTTP status held in mStatusCode. Nothing is
            ' shown to the user.
            CreateTextFile("GSTR1InvalidSaleInvoice_Errlog" & mStatusCode.ToString & ".txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' The Contains test keeps a second status load from adding a second Tag column on top of the
    ''' one already in the grid.
    ''' </summary>
    Private Sub AddDataGridColumns()
        If Not grid_SaleInvoice.Columns.Contains("Tag") Then
            Dim tagColumn As New DataGridViewCheckBoxColumn
            tagColumn.HeaderText = ""
            tagColumn.Width = 30
            tagColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            tagColumn.Name = "Tag"
            ' Indexes 0 to 8 hold altercode through Vno from the select, so the box goes in at 9.
            ' With Vno hidden, it appears right after Reason on screen.
            grid_SaleInvoice.Columns.Insert(9, tagColumn)
        End If
    End Sub

    ''' <summary>
    ''' Shows the HSN lines of the status grid's current invoice.
    ''' </summary>
    Private Sub FillInvalidSaleInvSummary()
        ' These values are used when the current row is a padded one, so the query still receives
        ' all three parameters.
        Dim lVno As Int32 = 0
        Dim lVType As String = ""
        Dim lDate As Date = #1/1/2000#
        Dim lTAB As DataTable
        Try
            ' Only Vno is tested. The padded rows are null in every column, so this one test
            ' covers them.
            If Not IsDBNull(grid_SaleInvoice.Item("Vno", grid_SaleInvoice.CurrentRow.Index).Value) Then
                lVno = grid_SaleInvoice.Item("Vno", grid_SaleInvoice.CurrentRow.Index).Value
                lVType = grid_SaleInvoice.Item("Vtype", grid_SaleInvoice.CurrentRow.Index).Value
                ' invoiceDate reaches the grid as dd/mm/yyyy text, so CDate turns it back into a
                ' Date to match vdt.
                lDate = CDate(grid_SaleInvoice.Item("invoiceDate", grid_SaleInvoice.CurrentRow.Index).Value)
            End If
            ' Matches the invoice on number, type and date together, the same key the SP1GstSumm
            ' update in Get_SaleInvoice joins on. It lists each HSN line with its tax split.
            lTAB = RunSql("select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate,G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate,G.CGSTAmt as cgstAmount," & _
                "G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity,G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount " & _
                "from SP1Gst G where G.vno=@p0 and G.vtype=@p1 and G.vdt=@p2", lVno, lVType, lDate)
            ' Pads to at least six rows: with 2 lines, i runs from 2 to 5 and adds 4. The padding
            ' also gives CurrentCell(0,0) a row.
            If lTAB.Rows.Count < 5 Then
                For i As Integer = lTAB.Rows.Count To 5
                    lTAB.Rows.Add(lTAB.NewRow())
                Next
            End If
            grid_InvalidSaleInvSummary.DataSource = lTAB
            grid_InvalidSaleInvSummary.CurrentCell = grid_InvalidSaleInvSummary(0, 0)
            InitGridInvoiceDet(grid_InvalidSaleInvSummary)
        Catch ex As Exception
            CreateTextFile("GSTR1InvalidSaleInvSummary_Errlog" & mStatusCode.ToString & ".txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' Vno and Vtype stay in the grid but hidden, because FillInvalidSaleInvSummary reads them from
    ''' the current row. transid and Reason keep their own names as captions.
    ''' </summary>
    Private Sub InitGridGetSaleInv()
        With grid_SaleInvoice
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

            ' With sorting off on these columns, clicking their headers leaves the query's date
            ' order and the blank padding rows at the bottom in place.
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
    ''' This event fires only for clicks on a cell's content. It reloads the HSN lines of whichever
    ''' row is current at that moment.
    ''' </summary>
    Private Sub grid_SaleInvoice_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_SaleInvoice.CellContentClick
        FillInvalidSaleInvSummary()
    End Sub

    Private Sub btnExitgbSaleInvoice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExitgbSaleInvoice.Click
        ' Re-enables the month input and invoice list together with hiding the panel, so both are
        ' usable again once it closes.
        gbGetSaleInvoice.Visible = False
        gBMonthInput.Enabled = True
        GridInvoice.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the status panel over the list, on the Invalid view with its Upload button.
    ''' </summary>
    Private Sub SetgbGetSaleInvoice()
        gbGetSaleInvoice.Visible = True
        ' Size and position are set afresh on every call: 1002 by 515 at (3, 15).
        gbGetSaleInvoice.Height = 515
        gbGetSaleInvoice.Width = 1002
        gbGetSaleInvoice.Location = New System.Drawing.Point(3, 15)
        RdInvalid.Checked = True
        btnInvoiceUpload.Visible = True
        btnInvoiceDel.Visible = False
    End Sub

    ''' <summary>
    ''' Fetches the invoices the service rejected in transaction lTrnId and marks each 'F' with its
    ''' validation error, in zzTmpUploadGSTR1 and in SP1GstSumm.
    ''' </summary>
    Private Sub Get_SaleInvoice(ByVal lTrnId As Integer, ByVal lFlag As String)
        Dim mJArray As JArray
        Dim mjson As JObject
        Dim mReviseGSTvno As String
        Dim mErrMsg As String
        Dim lURI As String = ""

        ' B2B and B2C share the invoice address, and each type appends the transaction id and asks
        ' only for Invalid rows. Any other flag leaves lURI empty, and the failed request or parse
        ' ends in the error log.
        If lFlag = "B2B" Or lFlag = "B2C" Then
            lURI = mUrl_GetSaleInvoice & lTrnId.ToString & "&=&type=Invalid"
        ElseIf lFlag = "CDN" Then
            lURI = mUrl_GetSaleCdn & lTrnId.ToString & "&=&type=Invalid"
        ElseIf lFlag = "EXPORT" Then
            lURI = mUrl_GetSaleExport & lTrnId.ToString & "&=&type=Invalid"
        End If

        Try
            ' GetRequest returns the body even for an error status, so the service's error text
            ' reaches JObject.Parse. A body that is not JSON throws and is logged below.
            mStrResponse = GetRequest(lURI)
            mjson = JObject.Parse(mStrResponse)
            ' A reply without a "table" key yields Nothing, and the method ends with no change.
            mJArray = mjson.GetValue("table")
            If Not mJArray Is Nothing Then
                ' The DataTable's columns come from the JSON property names, so reading a field
                ' that the reply lacks throws and ends in the log.
                mdt = JsonConvert.DeserializeObject(Of DataTable)(mJArray.ToString)
                If mdt.Rows.Count > 0 Then
                    If lFlag = "B2B" Or lFlag = "B2C" Then
                        ' The raw rejected array is kept in a file named by kind and transaction,
                        ' for example Failed_CDN_57.txt for CDN transaction 57.
                        CreateTextFile("Failed_Invoices_" & lTrnId.ToString & ".txt", mJArray.ToString, lFlag)
                    ElseIf lFlag = "CDN" Then
                        CreateTextFile("Failed_CDN_" & lTrnId.ToString & ".txt", mJArray.ToString, lFlag)
                    ElseIf lFlag = "EXPORT" Then
                        CreateTextFile("Failed_Export_" & lTrnId.ToString & ".txt", mJArray.ToString, lFlag)
                    End If
                    For lCtr As Integer = 0 To mdt.Rows.Count - 1
                        ' Notes come back by their note number, invoices by their invoice number.
                        If lFlag = "CDN" Then
                            ' A note's own number is what zzTmpUploadGSTR1 stores in GSTvno, so
                            ' that number drives both updates.
                            mReviseGSTvno = mdt.Rows(lCtr).Item("reviseddcnoteno")
                        Else
                            mReviseGSTvno = mdt.Rows(lCtr).Item("invoiceno")
                        End If
                        mErrMsg = mdt.Rows(lCtr).Item("validationerror")
                        ' Matched on GSTvno alone, so every HSN line of the invoice gets the 'F'
                        ' mark and the message.
                        RunSql("update zzTmpUploadGSTR1 set IDResult='F',UploadMsg=@p0 where GSTvno=@p1", mErrMsg, mReviseGSTvno)
                        ' This must run after the update above, because it copies IDResult and
                        ' UploadMsg from the work rows just marked into SP1GstSumm, joined on
                        ' date, type and number. Swapping the two updates would copy the old
                        ' status.
                        RunSql("update s set s.IDResult=z.IDResult,s.UploadMsg=z.UploadMsg from SP1GstSumm S " & _
                            "inner join zzTmpUploadGSTR1 z on (s.Vdt = z.Vdt and S.vtype = z.Vtyp and S.Vno = z.vno) where z.GSTvno=@p0", mReviseGSTvno)
                    Next
                End If
            End If
        Catch ex As Exception
            CreateTextFile("Get" & lFlag & "_Errlog" & mStatusCode.ToString & ".txt", ex.Message, "ErrLog")
        End Try
    End Sub

    ''' <summary>
    ''' Sends a GET with the same identity headers as methodRequest and returns the trimmed body. It
    ''' never sets mStatusCode, so CheckStatusErr after it still reflects the last methodRequest.
    ''' </summary>
    Public Function GetRequest(ByVal URI As String) As String
        Dim lresult As String = ""
        Try
            Dim oRequest As HttpWebRequest = WebRequest.Create(URI)
            oRequest.Method = "GET"
            oRequest.ContentType = "application/json"
            oRequest.Headers.Add("clientid", "YOUR_CLIENT_ID")
            oRequest.Headers.Add("clientsecret", "YOUR_CLIENT_SECRET")
            oRequest.Headers.Add("emailid", gUserID)
            oRequest.Headers.Add("password", gPassword)
            oRequest.Headers.Add("type", "Magic")
            Using oResponse As WebResponse = oRequest.GetResponse()
                Dim reader As New StreamReader(oResponse.GetResponseStream)
                lresult = reader.ReadToEnd().Trim()
                reader.Close()
            End Using
            Return lresult
        Catch webex As WebException
            ' A failure with no response, such as no connection, goes to the caller. A Throw
            ' inside this Catch is not taken by the Catch below.
            If webex.Response Is Nothing Then Throw
            ' An error status still carries the service's answer, which the caller parses.
            Dim reader As New StreamReader(webex.Response.GetResponseStream())
            lresult = reader.ReadToEnd()
            reader.Close()
            Return lresult
        Catch ex As Exception
            ' Other failures come back as text, not an exception: lresult (empty unless the body
            ' was already read) plus the message. JObject.Parse in a caller then rejects that
            ' text.
            Return lresult & " Message :" & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Sends reqString to url and returns the answer; the status code is kept for CheckStatusErr.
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
        ' Timeout is in milliseconds, so 500000 allows 500 seconds.
        request.Timeout = 500000

        ' ContentLength has to be the byte count of the UTF-8 body, not the string length. The two
        ' differ once reqString holds non-ASCII text.
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(reqString)
        request.ContentLength = bytes.Length
        ' This setting is process-wide and also applies to later requests. It takes effect here
        ' because GetRequestStream opens the connection after it.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' Writing the body sits outside the Try, so a connection failure here reaches the caller
        ' as an exception.
        Using requestStream = request.GetRequestStream
            requestStream.Write(bytes, 0, bytes.Length)
        End Using

        Try
            Using response = DirectCast(request.GetResponse(), HttpWebResponse)
                ' mStatusCode and mStrResponse are form fields left for CheckStatusErr and other
                ' callers. An error status sets both in the Catch below as well.
                mStatusCode = response.StatusCode
                Using reader As New StreamReader(response.GetResponseStream)
                    mStrResponse = reader.ReadToEnd
                End Using
            End Using
        Catch ex As WebException
            ' Without a response there is no status to record. The exception goes to the caller
            ' and mStatusCode keeps its previous value.
            If ex.Response Is Nothing Then Throw
            mStatusCode = DirectCast(ex.Response, HttpWebResponse).StatusCode
            Using reader As New StreamReader(ex.Response.GetResponseStream)
                mStrResponse = reader.ReadToEnd
            End Using
        End Try
        Return mStrResponse
    End Function

    ''' <summary>
    ''' True for a status code from 400 up.
    ''' </summary>
    Public Function CheckStatusErr() As Boolean
        ' Reads the status left by the last methodRequest. The listed codes are all 400 or above,
        ' and the final test catches any other code above 400: 500 gives True, 200 gives False.
        Select Case mStatusCode
            Case HttpStatusCode.BadRequest, HttpStatusCode.Unauthorized, HttpStatusCode.Forbidden,
                 HttpStatusCode.NotFound, HttpStatusCode.MethodNotAllowed, HttpStatusCode.PreconditionFailed
                Return True
        End Select
        Return mStatusCode > 400
    End Function

End Class
