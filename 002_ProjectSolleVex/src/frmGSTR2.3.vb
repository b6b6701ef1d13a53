Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Script.Serialization
Imports System.Net
Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Private Sub FillDNCN()
        Dim lAddinvQry As String = ""
        Dim lAddCondition As String = ""
        '---------Delete Table as Date-wise-----------BEGIN---
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR2", 0)
        Catch ex As Exception
        End Try

        '---------Delete Table as Date-wise-----------END---
        '----------For Add Invoice------------------------BEGIN----
        Try
            If (chkShowAllCDN.Checked = False) And (mAddInvoice = False) Then
                lAddCondition = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
            End If
            If (mAddInvoice = True) Then
                lAddCondition = " and (s.GSTvnoParty in (" & mGSTvno & ") or a.altercode in (" & mGSTvno & ") or a.GSTNo in (" & mGSTvno & "))"
            End If
            lAddinvQry = " Select s.vdt,s.vtyp,s.vno,a.altercode as Altercode,iif(a.code=-1,s.Narr1,a.name) as " & _
                        " PartyName, " & _
                        " a.statecode,a.GSTNO,s.GSTvno as GstVno,S.amt,s.amt01,s.taxamt,Sp1.IdResult," & _
                        "  '" & gGSTNo & "' " & _
                        " as processgstin,'" & gBranch & "' as branchcode  ," & _
                        "left(sg.hsncode," & cmbHSN.Text & ") as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston," & _
                        "sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,3 as Vno1,s.mRefVdt,s.mRefvtype," & _
                        "  s.mRefvno,iif(s.GstVnoParty is null or s.GstVnoParty ='',s.pbillno,s.GstVnoParty) as GSTVnoParty," & _
                        "  s.GSTVnoPartyDT,Sp1.TransId,sp1.UploadMsg ,s.Localcent,s.Pbillno,ae.appdt,s11.gstvnoparty as RefGstVno,s11.vdt as RefGstvdt,iif(isnull(S.Pbilldt),s.vdt,S.Pbilldt) as Pbilldt " & _
                        "  into zzTmpUploadGSTR2 " & _
                        " from (((((Salepurchase1 s inner join Sp1Gst sg " & _
                        " on s.vdt=sg.vdt " & _
                        " and s.vtyp=sg.vtype and s.vno=sg.vno)  " & _
                        "left join Salepurchase1 s11 " & _
                        " on s.mrefvdt=s11.vdt " & _
                        " and s.mrefvtype=s11.vtyp and s.mrefvno=s11.vno) " & _
                        " inner join Sp1GstSumm Sp1 " & _
                        " on s.vdt=sp1.vdt " & _
                        " and s.vtyp=sp1.vtype and s.vno=sp1.vno) " & _
                        "  inner join acm a on s.acno=a.code and s.slcd=a.slcd) " & _
                        " left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd) " & _
                        " where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & _
                        " and  (s.status is null or s.status <> 'C') and ((S.vtyp in ('CN','DN') and s.slcd1='PU')" & _
                        " or (S.vtyp in ('PR') and s.rncn='*'))" & _
                        " and s.vno > 0 " & lAddCondition
            '-------------------For D N--Purchase Return Data--------------------BEGIN----
            gda.InsertUpdateDeleteRecord(lAddinvQry, 0)
            '-------------------For D N--Purchase Return Data--------------------END----
        Catch ex As Exception
            CreateTextFile("FillDNCN_Errlog.txt", ex.Message, "ErrLog")
            Exit Sub
        End Try
        '----------For Add Invoice------------------------END----
    End Sub
    Private Sub FillIMPG()
        Dim lAddinvQry As String = ""
        Dim lAddCondition As String = ""
        '---------Delete Table as Date-wise-----------BEGIN---
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR2", 0)
        Catch ex As Exception
        End Try

        '---------Delete Table as Date-wise-----------END---
        '----------For Add Invoice------------------------BEGIN----
        Try
            If (ChkShowAllSale.Checked = False) And (mAddInvoice = False) Then
                lAddCondition = " and SP1.IdResult = '' "
            End If
            If (mAddInvoice = True) Then
                lAddCondition = " and (s.GSTvno in (" & mGSTvno & ") or a.altercode in (" & mGSTvno & ") or a.GSTNo in (" & mGSTvno & "))"
            End If
            lAddinvQry = " Select s.vdt,s.vtyp,s.vno,iif(isnull(a.altercode),'',a.altercode) as Altercode,iif(s.acno = -1,s.Narr1,a.Name) as PartyName, " & _
                        " a.statecode,a.GSTNO,iif(isnull(s.GSTvno),'',s.GSTvno) as GstVno,S.amt,s.amt01,s.taxamt,Sp1.IdResult," & _
                        "  '" & gGSTNo & "' " & _
                        " as processgstin,'" & gBranch & "' as branchcode, " & _
                        " left(sg.hsncode," & cmbHSN.Text & ") as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston," & _
                        "sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,4 as Vno1,s.mRefVdt,s.mRefvtype," & _
                        "s.mRefvno,iif(s.GSTVnoParty='' or s.GSTVnoParty is null,iif(s.pbillno ='' or s.pbillno is null,s.gstvno,s.pbillno),s.GSTVnoParty) as GSTVnoParty," & _
                        "s.GSTVnoPartyDT,Sp1.TransId,sp1.UploadMsg ,s.Localcent,s.Pbillno,ae.appdt " & _
                        " into zzTmpUploadGSTR2 " & _
                        " from ((((Salepurchase1 s inner join Sp1Gst sg" & _
                        " on s.vdt=sg.vdt " & _
                        " and s.vtyp=sg.vtype and s.vno=sg.vno) " & _
                        " inner join Sp1GstSumm Sp1" & _
                        " on s.vdt=sp1.vdt " & _
                        " and s.vtyp=sp1.vtype and s.vno=sp1.vno ) " & _
                        " inner join Acm a on s.acno = a.code and s.slcd = a.slcd ) left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd) " & _
                        " where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & _
                        " and  (s.status is null or s.status <> 'C') and s.vtyp ='PB' and sp1.Rcm = 'N' and sp1.lorc = 'I' and S.GSTvno <> ''" & _
                        " and s.vno > 0 " & lAddCondition
            gda.InsertUpdateDeleteRecord(lAddinvQry, 0)
        Catch ex As Exception
            CreateTextFile("FillIMPG_Errlog.txt", ex.Message, "ErrLog")
            Exit Sub
        End Try
        '----------For Add Invoice------------------------END----
    End Sub
    Private Sub FillDetails()
        Dim dtDetails As DataTable
        Dim mLocalVno As Integer
        Dim mLocalVnoType As String = ""
        Dim mVnoDt As String = "01-Jan-2000"
        Try
            If IsDBNull(GridInvoice("vno", GridInvoice.CurrentRow.Index).Value) = False Then
                mLocalVno = GridInvoice("vno", GridInvoice.CurrentRow.Index).Value
                mLocalVnoType = GridInvoice("Vtype", GridInvoice.CurrentRow.Index).Value
                mVnoDt = Format(CDate(GridInvoice("invoiceDate", GridInvoice.CurrentRow.Index).Value), "dd-MMM-yyyy")
            End If
            mStrsql = "select G.HSNCode as hsnsac,G.GSTOn as taxablevalue,G.IGSTPer as igstRate,G.IGSTAmt as igstAmount,G.CGSTPer as cgstRate," & _
                    "G.CGSTAmt as cgstAmount, G.SGSTPer as sgstRate,G.SGSTAmt as sgstAmount,G.TotQty as quantity,G.GSTCessPer as cessRate,G.GSTCessAmt as cessAmount" & _
                    " from zzTmpUploadGSTR2 G " & _
                    " where G.vno=" & mLocalVno & " and G.vtyp='" & mLocalVnoType & "' and G.vdt=#" & mVnoDt & "#"
            dtDetails = gda.GetDataTable(mStrsql)
            If dtDetails.Rows.Count < 5 Then
                For Cnt As Integer = dtDetails.Rows.Count To 5
                    dtDetails.Rows.Add(dtDetails.NewRow)
                Next
            End If
            GridInvoiceDet.DataSource = dtDetails
            GridInvoiceDet.CurrentCell = GridInvoiceDet.Item(0, 0)
            Call GetSaleInvTotal()
            InitGridInvoiceDet(GridInvoiceDet)
        Catch ex As Exception
            CreateTextFile("GSTR2Filldetails_Errlog.txt", ex.Message, "ErrLog")
            Exit Sub
        Finally
            dtDetails = Nothing
        End Try
    End Sub

    Private Sub InitGridInvoice()
        With GridInvoice
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)

            .Columns("Altercode").Width = 80
            .Columns("CustomerName").Width = 340
            .Columns("statecode").Width = 90
            .Columns("CustomerGSTIN").Width = 120
            .Columns("invoiceNo").Width = 113
            .Columns("invoiceDate").Width = 85
            .Columns("invoiceValue").Width = 90
            .Columns("Status").Width = 60
            .Columns("vno").Visible = False
            .Columns("Vtype").Visible = False
            .Columns("invoiceValue").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns("Altercode").HeaderText = "Altercode"
            .Columns("CustomerName").HeaderText = "Customer Name"
            .Columns("statecode").HeaderText = "State Code"
            .Columns("CustomerGSTIN").HeaderText = "GSTIN"
            .Columns("invoiceNo").HeaderText = "Invoice"
            .Columns("invoiceDate").HeaderText = "Date"
            .Columns("invoiceValue").HeaderText = "Amount"

            .Columns("Altercode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("CustomerName").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("statecode").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("CustomerGSTIN").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceNo").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceDate").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("invoiceValue").SortMode = DataGridViewColumnSortMode.NotSortable


        End With
    End Sub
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
    Private Sub GetSaleInvTotal()
        Dim lTaxable As Decimal
        Dim lIgstAmt As Decimal
        Dim lCgstAmt As Decimal
        Dim lSgstAmt As Decimal
        Dim lCessAmt As Decimal
        Dim lTotRows As Integer
        Dim lrow As Integer
        If GridInvoiceDet.RowCount > 1 Then
            lTaxable = 0
            lIgstAmt = 0
            lCgstAmt = 0
            lSgstAmt = 0
            lCessAmt = 0

            lTotRows = GridInvoiceDet.RowCount - 1

            For lrow = 0 To lTotRows
                If IsDBNull(GridInvoiceDet.Rows(lrow).Cells("hsnsac").Value) Then
                    Exit For
                End If
                lTaxable += GridInvoiceDet.Rows(lrow).Cells("taxablevalue").Value
                lIgstAmt += GridInvoiceDet.Rows(lrow).Cells("igstAmount").Value
                lCgstAmt += GridInvoiceDet.Rows(lrow).Cells("cgstAmount").Value
                lSgstAmt += GridInvoiceDet.Rows(lrow).Cells("sgstAmount").Value
                lCessAmt += GridInvoiceDet.Rows(lrow).Cells("cessAmount").Value
            Next

            lblTaxableAmt.Text = Format(lTaxable, "0.00")
            lblIgstAmt.Text = Format(lIgstAmt, "0.00")
            lblCgstAmt.Text = Format(lCgstAmt, "0.00")
            lblSgstAmt.Text = Format(lSgstAmt, "0.00")
            lblCessAmt.Text = Format(lCessAmt, "0.00")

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
    Public Function methodRequest(url As String, reqString As String, Optional lReqMethod As String = "POST", Optional lSaleType As String = "") As String

        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        request.Method = lReqMethod
        request.ContentType = "application/json"
        request.Headers.Add("clientid", "YOUR_CLIENT_ID")
        request.Headers.Add("clientsecret", "YOUR_CLIENT_SECRET")
        request.Headers.Add("emailid", gUserID)
        request.Headers.Add("password", gPassword)
        request.Headers.Add("type", "Magic")

        request.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/43.0.2357.134 Safari/537.36"

        request.KeepAlive = True
        request.Timeout = 500000
        Dim buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(reqString)
        request.ContentLength = buffer.Length

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Using requestStream As IO.Stream = request.GetRequestStream
            requestStream.Write(buffer, 0, buffer.Length)
        End Using

        If IsDBNull(request) Then
            Throw New ArgumentNullException("request")
        End If

        Try
            Using webResponse As WebResponse = request.GetResponse
                mStatusCode = DirectCast(webResponse, HttpWebResponse).StatusCode
                Using sr As New StreamReader(webResponse.GetResponseStream)
                    Try
                        mStrResponse = sr.ReadToEnd()
                    Catch ex As Exception
                        Throw
                    Finally
                        sr.Close()
                    End Try
                End Using
            End Using
        Catch exception As WebException
            If exception.Response Is Nothing Then Throw
            mStatusCode = DirectCast(exception.Response, HttpWebResponse).StatusCode
            Using sr As New StreamReader(exception.Response.GetResponseStream)
                Try
                    mStrResponse = sr.ReadToEnd()
                Catch ex As Exception
                    Throw
                Finally
                    sr.Close()
                End Try
            End Using
        End Try
        Return mStrResponse
    End Function
    Public Function GetRequest(ByVal URI As String) As String
        Dim strx As String = ""
        Dim contents As String = ""

        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(URI), HttpWebRequest)
            request.Method = "GET"
            request.ContentType = "application/json"
            request.Headers.Add("clientid", "YOUR_CLIENT_ID")
            request.Headers.Add("clientsecret", "YOUR_CLIENT_SECRET")
            request.Headers.Add("emailid", gUserID)
            request.Headers.Add("password", gPassword)
            request.Headers.Add("type", "Magic")

            Using response As WebResponse = request.GetResponse
                Dim reader As New StreamReader(response.GetResponseStream)
                contents = reader.ReadToEnd().Trim()
                reader.Close()
            End Using

            Return contents.Trim

        Catch wex As WebException
            If wex.Response Is Nothing Then Throw
            Dim httpResponse As HttpWebResponse = TryCast(wex.Response, HttpWebResponse)
            Dim btReader As IO.StreamReader
            btReader = New IO.StreamReader(wex.Response.GetResponseStream)
            contents = btReader.ReadToEnd
            btReader.Close()
            Return contents
        Catch ex As Exception
            Return strx & Convert.ToString(" Message :") & ex.Message
        End Try
    End Function
    Private Function CreateJson(ByVal dt As DataTable) As String
        Dim serializer As New JavaScriptSerializer()
        Dim dtrow As Dictionary(Of String, Object)
        Dim dcol As DataColumn
        Dim rows As New List(Of Dictionary(Of String, Object))
        serializer.MaxJsonLength = ("2147483647")

        For Each dr As DataRow In dt.Rows
            dtrow = New Dictionary(Of String, Object)()
            For Each dcol In dt.Columns
                dtrow.Add(dcol.ColumnName, dr(dcol))
            Next
            rows.Add(dtrow)
        Next
        Return serializer.Serialize(rows)
    End Function
    Public Function CheckStatusErr() As Boolean
        Select Case mStatusCode
            Case 400 'Bad Request
                Return True
            Case 401 'UnAuthorized 
                Return True
            Case 403 '403 Forbidden
                Return True
            Case 404 'Not Found
                Return True
            Case 405 'Method Not Allowed
                Return True
            Case 412 'Precondition Failed
                Return True
            Case Is > 400
                Return True
        End Select
    End Function
    Private Sub GridInvoice_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridInvoice.CellClick
        FillDetails()
    End Sub

    Private Sub GridInvoice_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles GridInvoice.KeyDown

        If e.KeyCode = Keys.Down Then
            e.SuppressKeyPress = True
            If GridInvoice.CurrentRow.Index < GridInvoice.RowCount - 1 Then GridInvoice.CurrentCell = GridInvoice(0, GridInvoice.CurrentRow.Index + 1)
            GridInvoice_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Up Then
            e.SuppressKeyPress = True
            If GridInvoice.CurrentRow.Index > 0 Then GridInvoice.CurrentCell = GridInvoice(0, GridInvoice.CurrentRow.Index - 1)
            GridInvoice_CellClick(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F1 Then
            gbFind.Width = 683 : gbFind.Height = 74 : gbFind.Location = New Point(164, 210)
            gbFind.Visible = True
            txtFind.Focus()
            Me.mFindNext = False
        ElseIf e.KeyCode = Keys.F3 Then
            If IsDBNull(GridInvoice("invoiceNo", GridInvoice.CurrentRow.Index).Value) Then Exit Sub
            gBMonthInput.Enabled = False
            GBInvoiceDetails.Enabled = False
            Me.CancelButton = Button2
            FraInvoice.Width = 403 : FraInvoice.Height = 44 : FraInvoice.Location = New Point(320, 303)
            FraInvoice.Visible = True
            TxtInvoice.Text = GridInvoice("invoiceNo", GridInvoice.CurrentRow.Index).Value
            TxtInvoice.Text = Microsoft.VisualBasic.Left(TxtInvoice.Text, 16)
            TxtInvoice.Focus()
        End If
    End Sub

    Private Sub dtpFrom_GotFocus(sender As Object, e As System.EventArgs) Handles dtpFrom.GotFocus
        iFocus = 1
    End Sub

    Private Sub dtpFrom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpFrom.KeyDown, dtpTo.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{tab}")
        End If
    End Sub


    Private Sub dtpFrom_LostFocus(sender As Object, e As System.EventArgs) Handles dtpFrom.LostFocus
        iFocus = 0
    End Sub

End Class
