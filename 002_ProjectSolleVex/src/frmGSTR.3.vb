Imports System.Math
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography

Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

#Region "RegularSale"

    Private Sub FillDNCN()
        Dim lstrsql As String = ""
        Dim lSCheck As String = ""
        Dim lSCheck1 As String = ""
        Dim lSCheck2 As String = ""

        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR1")
        Catch ex As Exception

        End Try

        Try

            If ChkAddExpiry.Checked = True Then
                lSCheck = ",'BE'"
            End If


            If ChkShowSaleAmend.Checked = True Then
                lSCheck1 = " and sp1.IdResult = 'A' "
            Else
                If cmdShowAllCDN.Checked = False Then
                    lSCheck1 = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
                End If

            End If

            If mAddInvoice = True Then
                lSCheck1 = lSCheck1 & " and (s.GSTvno in (" & mGSTvno & ") or A.altercode in (" & mGSTvno & ") or A.GSTNo in (" & mGSTvno & "))"
            End If

            lstrsql = " Select s.vdt,s.vtyp,s.vno,iif(isnull(a.altercode),'',a.altercode) as Altercode," & _
                      "iif(s.acno = -1,s.Narr1,a.Name) as PartyName,  a.statecode,iif(a.gstno is null,''," & _
                      "a.GSTNo) as GSTNO,  iif(isnull(s.GSTvno),'',s.GSTvno) as GstVno ,S.amt,s.amt01," & _
                      "s.taxamt,Sp1.IdResult, '" & gGSTNo & "'  as processgstin,'" & gBranch & "' as branchcode,  " & _
                      "iif(isnull(s.rem2),'',s.rem2) as Rem2,iif(isnull(s.rem1),'',s.rem1) as Rem1,s.Rem1dt,left(sg.hsncode," & CInt(cmbHSN.Text) & ") as HsnCode,sg.cgstper," & _
                      "sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,  sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,3 as Vno1,ae.appdt," & _
                      "s.mRefVdt,s.mRefvtype,s.mRefvno,s.GSTVnoParty,s.GSTVnoPartyDT,Sp1.TransId,sp1.UploadMsg ,s.Localcent,s11.gstvno as RefGstVno,s11.vdt  as RefGstVdt  into zzTmpUploadGSTR1" & _
                      " from (((((Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt and s.vtyp=sg.vtype and s.vno=sg.vno)  left join Salepurchase1 s11 on s.mrefvdt=s11.vdt " & _
                      " and s.mrefvtype=s11.vtyp and s.mrefvno=s11.vno)  inner join Sp1GstSumm Sp1 on s.vdt=sp1.vdt  and s.vtyp=sp1.vtype and s.vno=sp1.vno) " & _
                      " inner join Acm a on s.acno=a.code and s.slcd = a.slcd) left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd) " & _
                      " where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "#" & _
                      " and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & _
                      " and  (s.status is null or s.status <> 'C') and s.trntype in ('SR','DN','CN'" & lSCheck & ")" & _
                      " and s.vtyp not in ('SC','RC') and (s.slcd1='SA' or (s.vtyp <>'CN' and s.vtyp <>'DN'))" & _
                      " and sp1.rcm = 'N' and s.vno > 0 " & lSCheck1

            gda.InsertUpdateDeleteRecord(lstrsql)

        Catch ex As Exception
            CreateTextFile("FillB@BSale_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub
    Private Sub FillB2bSale()
        Dim lstrsql As String = ""
        Dim lSCheck1 As String = ""
        Dim lSCheck As String = ""


        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR1")
        Catch ex As Exception

        End Try

        Try
            If ChkEsAdd.Checked = True Then
                lSCheck1 = " or vtyp='ES'"
            End If

            If ChkShowSaleAmend.Checked = True Then
                lSCheck = " and sp1.IdResult = 'A' "
            Else
                If ChkShowAllSale.Checked = False And mAddInvoice = False And rdB2B.Checked = True Then
                    lSCheck = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
                Else
                    If ChkShowAllSale.Checked = False And mAddInvoice = False And rdB2C.Checked = True Then
                        lSCheck = " and sp1.IdResult = ''"
                    End If
                End If
            End If

            If ChkShowAllSale.Checked = True And ChkShowSaleAmend.Checked = True Then
                lSCheck = " and sp1.IdResult = '#'"
            End If

            If mAddInvoice = True Then
                lSCheck = lSCheck & " and (s.GSTvno in (" & mGSTvno & ") or A.altercode in (" & mGSTvno & ") or A.GSTNo in (" & mGSTvno & "))"
            End If


            lstrsql = " Select s.vdt,s.vtyp,s.vno,iif(isnull(a.altercode),'',a.altercode) as Altercode," & _
                      "iif(s.acno = -1,s.Narr1,a.Name) as PartyName,  a.statecode,"
            If rdB2B.Checked = True Then
                lstrsql = lstrsql & " a.gstno, "
            ElseIf rdB2C.Checked = True Then
                lstrsql = lstrsql & " iif(a.gstno <> '', '' , a.GSTNo ) as GSTNo , "
            ElseIf rdSaleStatus.Checked = True Then
                lstrsql = lstrsql & " iif(S.vdt < ae.appdt, '' , a.GSTNo ) as GSTNo , "
            End If


            lstrsql = lstrsql & "  iif(isnull(s.GSTvno),'',s.GSTvno) as GstVno,S.amt,s.amt01," & _
                      "S.taxamt,Sp1.IdResult,  '" & gGSTNo & "'  as processgstin,'" & gBranch & "' as branchcode," & _
                      "iif(isnull(s.rem2),'',s.rem2) as Rem2,iif(isnull(s.rem1),'',s.rem1) as Rem1,s.Rem1dt,  left(sg.hsncode," & CInt(cmbHSN.Text) & ") as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston," & _
                      "sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,0 as Vno1,ae.appdt,s.mRefVdt,s.mRefvtype,s.mRefvno,s.GSTVnoParty,s.GSTVnoPartyDT,Sp1.TransId,sp1.UploadMsg,s.Localcent" & _
                      "  into zzTmpUploadGSTR1" & _
                      "  from ((((Salepurchase1 s inner join Sp1Gst sg on s.vdt=sg.vdt and s.vtyp=sg.vtype and s.vno=sg.vno) " & _
                      " inner join Sp1GstSumm Sp1 on s.vdt=sp1.vdt  and s.vtyp=sp1.vtype and s.vno=sp1.vno)  " & _
                      " inner join Acm a on s.acno = a.code and s.slcd = a.slcd) left join acmextra ae on a.code=ae.code and a.slcd=ae.slcd)" & _
                      " where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "#" & _
                      " and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "#" & _
                      " and  (s.Vtyp like 'S[0-9B]' or s.vtyp like 'Z[1-9]'  " & lSCheck1 & _
                      "  or (s.vtyp like 'BT' and s.Localcent = 'C')) " & _
                      " and (s.Status <> 'C' or s.Status is null) and  s.vno > 0 " & lSCheck

            If rdB2B.Checked = True Then
                lstrsql = lstrsql & " and (a.GSTno <> '' and (S.vdt >= ae.appdt or appdt is null))"
            ElseIf rdB2C.Checked = True Then
                lstrsql = lstrsql & " and (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and S.vdt < ae.appdt))  "
            End If

            gda.InsertUpdateDeleteRecord(lstrsql)
            If rdB2B.Checked = True Then
                lstrsql = "insert into zzTmpUploadGSTR1(vdt,vtyp,vno,Altercode,PartyName,statecode,GSTNo,GstVno,amt,IdResult,processgstin,branchcode,hsncode,cgstper,sgstper,igstper,gston,cgstamt,sgstamt,igstamt,taxamt,gstcessper,gstcessamt,TotQty,VNO1,TransId,UploadMsg,GSTvnoParty) " & _
                          " select s.vdt,s.vtype,s.vno,'',s.suppname, " & _
                          " s.statecode,s.GSTNo,sp1.GSTvno,S.dramt,iif(Sp1.IdResult = 'F','Failed','') as IdResult, " & _
                          " '" & gGSTNo & "'  as processgstin,'" & gBranch & "' as branchcode, " & _
                          "left(sg.hsncode," & CInt(cmbHSN.Text) & "),sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.cgstamt+sg.sgstamt+sg.igstamt,0,0,SG.TotQty,1,Sp1.TransId,sp1.UploadMsg,s.pbillno " & _
                          " from ((SP1GstSumm sp1 inner join trndet s on s.Vdt = sp1.Vdt and S.vtype = sp1.Vtype" & _
                          " and S.Vno = sp1.vno)  inner join Sp1gst sg on s.Vdt = sg.Vdt and S.vtype = sg.Vtype" & _
                          " and S.Vno = sg.vno)   where s.GSTno <> '' and " & _
                          " S.vtype = 'VS' and S.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and" & _
                          " #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# " & Replace(Replace(lSCheck, "s.GSTvno", "sp1.GSTvno"), "A.altercode in (" & mGSTvno & ") or A.", "s.")

                gda.InsertUpdateDeleteRecord(lstrsql)
                gda.InsertUpdateDeleteRecord("Update zzTmpUploadGSTR1 set vno1=1")

            ElseIf rdB2C.Checked = True Then
                gda.InsertUpdateDeleteRecord("Update zzTmpUploadGSTR1 set vno1=2")
            End If


        Catch ex As Exception
            CreateTextFile("FillB@BSale_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub

    Private Sub FillSALE_INVOICE(ByVal lFlag As String, Optional ByVal lSaleType As String = "", Optional ByVal lShowAll As Boolean = False)
        Dim lDtTmp As DataTable
        Dim lDtTmp1 As DataTable
        Dim lField As String = ""
        Dim lField1 As String = ""
        Dim lField2 As String = ""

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
                If rdB2B.Checked = True Then
                    mStrsql = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN," & _
                          "GSTvno as invoiceNo,vdt  as invoiceDate,Amt as invoiceValue,iif(IdResult = 'F','Failed','') as Status,Vno,Vtyp as Vtype,Amt as invoiceValue1 " & _
                          " from zzTmpUploadGSTR1 where vno1=1 " & _
                          " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp " & _
                          " order by PartyName,vdt,Vtyp,vno"
                    lField = "select iif(isnull(sum(GSTOn)),0,sum(GSTOn)) as taxable,iif(isnull(sum(CGSTAmt)),0,sum(CGSTAmt)) as Cgstamt," & _
                           "iif(isnull(Sum(SGSTAmt)),0,Sum(SGSTAmt)) as Sgstamt,iif(isnull(Sum(IGSTAmt)),0,Sum(IGSTAmt)) as Igstamt, " & _
                           " iif(isnull(sum(CGSTAmt)),0,sum(CGSTAmt)) as Cgstamt1,iif(isnull(Sum(SGSTAmt)),0,Sum(SGSTAmt)) as Sgstamt1,iif(isnull(Sum(IGSTAmt)),0,Sum(IGSTAmt)) as Igstamt1 " & _
                           " from zzTmpUploadGSTR1 where vno1=1 "
                Else
                    mStrsql = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN," & _
                         "GSTvno as invoiceNo,format(vdt,'dd/mm/yyyy')  as invoiceDate,Amt as invoiceValue,iif(IdResult = 'F','Failed','') as Status,Vno,Vtyp as Vtype,Amt as invoiceValue1" & _
                         " from zzTmpUploadGSTR1 where vno1=2 " & _
                         " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp " & _
                         " order by PartyName,vdt,Vtyp,vno"

                    lField = "select iif(isnull(sum(GSTOn)),0,sum(GSTOn)) as taxable,iif(isnull(sum(CGSTAmt)),0,sum(CGSTAmt)) as Cgstamt," & _
                           "iif(isnull(Sum(SGSTAmt)),0,Sum(SGSTAmt)) as Sgstamt,iif(isnull(Sum(IGSTAmt)),0,Sum(IGSTAmt)) as Igstamt, " & _
                           " iif(isnull(sum(CGSTAmt)),0,sum(CGSTAmt)) as Cgstamt1,iif(isnull(Sum(SGSTAmt)),0,Sum(SGSTAmt)) as Sgstamt1,iif(isnull(Sum(IGSTAmt)),0,Sum(IGSTAmt)) as Igstamt1" & _
                           " from zzTmpUploadGSTR1 where vno1=2   "
                End If

            ElseIf lFlag = "CDN" Then
                FillDNCN()

                mStrsql = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN," & _
                     "GSTvno as invoiceNo,vdt  as invoiceDate," & _
                     "  (Amt  * iif(vtyp in ('DN') or Vtyp Like 'R[0-9]',-1, 1)) as invoiceValue,iif(IdResult = 'F','Failed','') as Status,Vno,Vtyp as Vtype,Amt as invoiceValue1" & _
                     "  from zzTmpUploadGSTR1 where vno1=3 " & _
                     " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp " & _
                     " order by PartyName,vdt,Vtyp,vno"

                lField = "select sum(GSTOn * iif(vtyp in ('DN') or Vtyp Like 'R[0-9]',-1, 1)) as taxable, " & _
                       "sum(CGSTAmt * iif(vtyp in ('DN') or Vtyp Like 'R[0-9]',-1, 1)) as Cgstamt, " & _
                       " Sum(SGSTAmt * iif(vtyp in ('DN') or Vtyp Like 'R[0-9]',-1, 1)) as Sgstamt, Sum(IGSTAmt * iif(vtyp in ('DN') or Vtyp Like 'R[0-9]',-1, 1)) as Igstamt, " & _
                       " iif(isnull(sum(CGSTAmt)),0,sum(CGSTAmt)) as Cgstamt1,iif(isnull(Sum(SGSTAmt)),0,Sum(SGSTAmt)) as Sgstamt1,iif(isnull(Sum(IGSTAmt)),0,Sum(IGSTAmt)) as Igstamt1" & _
                       " from zzTmpUploadGSTR1 where vno1=3  "

            ElseIf lFlag = "EXPORT" Then
                FillExport()
                mStrsql = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN," & _
                      "GSTvno as invoiceNo,vdt as invoiceDate,(Amt  * iif(vtyp in ('BE','SR','CN') or Vtyp Like 'R[0-9]',-1, 1)) " & _
                      "as invoiceValue,iif(IdResult = 'F','Failed','') as Status,Vno,Vtyp as Vtype,Amt as invoiceValue1 " & _
                      " from zzTmpUploadGSTR1 where vno1=4 " & _
                      " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp " & _
                      " order by PartyName,vdt,Vtyp,vno"

                lField = "select iif(isnull(sum(GSTOn)),0,sum(GSTOn)) as taxable,iif(isnull(sum(CGSTAmt)),0,sum(CGSTAmt)) as Cgstamt," & _
                        "iif(isnull(Sum(SGSTAmt)),0,Sum(SGSTAmt)) as Sgstamt,iif(isnull(Sum(IGSTAmt)),0,Sum(IGSTAmt)) as Igstamt, " & _
                        " iif(isnull(sum(CGSTAmt)),0,sum(CGSTAmt)) as Cgstamt1,iif(isnull(Sum(SGSTAmt)),0,Sum(SGSTAmt)) as Sgstamt1,iif(isnull(Sum(IGSTAmt)),0,Sum(IGSTAmt)) as Igstamt1" & _
                        " from zzTmpUploadGSTR1 where vno1=4  "
            End If

            lDtTmp = gda.GetDataTable(mStrsql)

            lDtTmp1 = gda.GetDataTable(lField)
            lblTotalRec.Text = lDtTmp.Rows.Count

            If lDtTmp.Rows.Count > 0 Then
                lblTotInvAmt.Text = Format(Convert.ToDouble(lDtTmp.Compute("SUM(invoiceValue)", "")), "0.00")
                lblTotTaxable.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Cgstamt)", ""))), "0.00")
                lblTotTaxAmt.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Sgstamt)", ""))), "0.00")
                lblTotIgstAmt.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Igstamt)", ""))), "0.00")

                lblInvTot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp.Compute("SUM(invoiceValue1)", ""))), "0.00")
                lblCgstTot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Cgstamt1)", ""))), "0.00")
                lblSgstTot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Sgstamt1)", ""))), "0.00")
                lbligsttot.Text = Format(Math.Abs(Convert.ToDouble(lDtTmp1.Compute("SUM(Igstamt1)", ""))), "0.00")
            End If

            If lDtTmp.Rows.Count < 15 Then
                For i As Integer = lDtTmp.Rows.Count To 15
                    lDtTmp.Rows.Add(lDtTmp.NewRow())
                Next
            End If

            GridInvoice.DataSource = lDtTmp
            GridInvoice.CurrentCell = GridInvoice.Item(0, 0)
            InitGridInvoice()
            FillDetails()
            GridInvoice.Focus()


        Catch ex As Exception
            CreateTextFile("GSTR1Fill" & lFlag & "_Errlog.txt", ex.Message, "ErrLog")
        Finally
            lDtTmp = Nothing
        End Try
    End Sub
    Private Sub InitGridInvoice()
        With GridInvoice
            .ColumnHeadersDefaultCellStyle.Font = New Font("Palatino Linotype", 11, FontStyle.Bold)
            .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 9)
            .Columns("Altercode").Width = 90
            .Columns("CustomerName").Width = 330
            .Columns("statecode").Width = 90
            .Columns("CustomerGSTIN").Width = 130
            .Columns("invoiceNo").Width = 103
            .Columns("invoiceDate").Width = 80
            .Columns("invoiceValue").Width = 85

            .Columns("Status").Width = 70
            .Columns("vno").Width = 5
            .Columns("Vtype").Width = 5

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
#End Region


End Class
