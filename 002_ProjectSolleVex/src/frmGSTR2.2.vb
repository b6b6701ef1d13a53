Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    Public Shared Function ValidateRemoteCertificate(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    Public Shared Function ServerCertificateValidationCallback(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        If iFocus = 0 Then
            If gbGetSaleInvoice.Visible = True Then
                gbGetSaleInvoice.Visible = False
                rdB2BUR.Checked = True
                GridInvoice.Focus()
            ElseIf gbFind.Visible = True Then
                gbFind.Visible = False
                GridInvoice.Focus()
            Else
                ProgressBar1.Value = 0
                ShowHideMessage(False, "Generating Data Please wait...")
                If db.State = ConnectionState.Open Then db.Close()
                dtpFrom.Focus() : iFocus = 1
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub frmGSTR2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        UpdateDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)
        If db.State = ConnectionState.Open Then db.Close()
    End Sub

    Private Sub frmGSTR2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

        If db.State = ConnectionState.Closed Then
            If Connect() = False Then
                CreateTextFile("Errlog_Connection.txt", "No Database Connectivity !!! Try later !", "ErrLog")
            End If
        End If

        Try
            Dim mdr As OleDb.OleDbDataReader
            mdr = gda.GetRecords("select gstno from control")
            If mdr.HasRows Then
                mdr.Read() : gGSTNo = mdr("gstno")
            End If
            mdr.Close()
        Catch ex As Exception
            CreateTextFile("GSTR1Errlog_Connection.txt", "No Database Connectivity !!! Try later !", "ErrLog")
        End Try

        cmbHSN.SelectedItem = "8"
        PickDefaults(Me, cmbHSN, cmbHSN.SelectedIndex)

        PickMonth()
        PickDate()

        mUrl_PurInvoice = "https://api.karvygst.com/Save/GSTR2PurchaseInvoice"
        mUrl_GetPurInvoice = "https://api.karvygst.com/GetData/PurchaseInvoice?transid="
        mUrl_PurDelete = "http://api2.karvygst.com/Delete/GSTR2DeletePurchaseInvoice"
        mUrl_PurInvoiceAmended = "http://api2.karvygst.com/Save/GSTR2PurchaseInvoiceAmended"
        mUrl_PurCdn = "https://api.karvygst.com/Save/GSTR2PurchaseCDN"
        mUrl_GetPurCdn = "https://api.karvygst.com/GetData/PurchaseCDN?transid="
        mUrl_PurCdnDelete = "http://api2.karvygst.com/Delete/GSTR1DeleteSalesCDN"
        mUrl_PurCdnAmended = "http://api2.karvygst.com/Delete/GSTR2DeletePurchaseCDN"

        GridInvoice.Focus()
    End Sub

    Private Sub FillPUR_INVOICE(ByVal lFlag As String, Optional ByVal lSaleType As String = "", Optional ByVal lShowAll As Boolean = False)
        Dim lDT As DataTable
        Dim lDTSUM As DataTable
        Dim lSql1 As String = ""
        Dim lSql2 As String = ""
        Dim lSql3 As String = ""
        Try
            If lFlag = "INVOICE" Then
                FillB2BR()

                If rdB2BR.Checked = True Then
                    mStrsql = " select Altercode,PartyName as CustomerName," &
                            "statecode,GSTNo as CustomerGSTIN,GSTVNOParty as invoiceNo, format(vdt,'dd-mmm-yyyy')  as invoiceDate," &
                            "Amt as invoiceValue,Vno,Vtyp as Vtype," &
                            "iif(IdResult = 'F','Failed','') as Status " &
                            "from zzTmpUploadGSTR2 where vno1=1  group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,GSTVNOParty,PBILLNO " &
                            " order by PartyName,vdt,Vtyp,vno"
                    lSql2 = "select sum(GSTOn) as taxable,sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt " &
                            " from zzTmpUploadGSTR2 where vno1=1"
                Else
                    mStrsql = " select Altercode,PartyName as CustomerName," &
                            "statecode,GSTNo  as CustomerGSTIN,GSTVNOParty as invoiceNo, " &
                            " format(vdt,'dd-mmm-yyyy')  as invoiceDate,Amt as invoiceValue,Vno,Vtyp as Vtype," &
                            "iif(IdResult = 'F','Failed','') as Status " &
                            "from zzTmpUploadGSTR2 where vno1=2  group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,GSTVNOParty,PBILLNO  " &
                            " order by PartyName,vdt,Vtyp,vno"
                    lSql2 = "select sum(GSTOn) as taxable,sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt " &
                            " from zzTmpUploadGSTR2 where vno1=2"
                End If

            ElseIf lFlag = "CDN" Then
                FillDNCN()
                mStrsql = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN,GSTVNOParty as invoiceNo,  format(vdt,'dd-mmm-yyyy')  as invoiceDate," &
                    "  Amt as invoiceValue,Vno,Vtyp as Vtype," &
                    "iif(IdResult = 'F','Failed','') as Status from zzTmpUploadGSTR2 where vno1=3  group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,GSTVNOParty,PBILLNO" &
                    " order by PartyName,vdt,Vtyp,vno"
                lSql2 = "select sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt" &
                    " from zzTmpUploadGSTR2 where vno1=3  "

            ElseIf lFlag = "IMPG" Then
                FillIMPG()
                mStrsql = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN,GSTVNOParty as invoiceNo,format(vdt,'dd/mm/yyyy')  as invoiceDate," &
                    "Amt as invoiceValue,Vno,Vtyp as Vtype," &
                    "iif(IdResult = 'F','Failed','') as Status from zzTmpUploadGSTR2 where vno1=4  group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,gstvnoparty,pbillno" &
                    " order by PartyName,vdt,Vtyp,vno"
                lSql2 = " select sum(GSTOn) as taxable,sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt  " &
                    " from zzTmpUploadGSTR2 where vno1=4  "
            End If

            lDT = gda.GetDataTable(mStrsql)

            lDTSUM = gda.GetDataTable(lSql2)
            lblTotalRec.Text = lDT.Rows.Count
            If lDT.Rows.Count > 0 Then
                lblTotInvAmt.Text = Format(Convert.ToDouble(lDT.Compute("SUM(invoiceValue)", "")), "0.00")
                lblTotTaxable.Text = Format(Math.Abs(Convert.ToDouble(lDTSUM.Compute("SUM(Cgstamt)", ""))), "0.00")
                lblTotTaxAmt.Text = Format(Math.Abs(Convert.ToDouble(lDTSUM.Compute("SUM(Sgstamt)", ""))), "0.00")
                lblTotIgstTax.Text = Format(Math.Abs(Convert.ToDouble(lDTSUM.Compute("SUM(Igstamt)", ""))), "0.00")
            Else
                lblTotInvAmt.Text = "0.00"
                lblTotTaxable.Text = "0.00"
                lblTotTaxAmt.Text = "0.00"
                lblTotIgstTax.Text = "0.00"
            End If
            If lDT.Rows.Count < 15 Then
                For MRowIndex As Integer = lDT.Rows.Count To 15
                    lDT.Rows.Add(lDT.NewRow)
                Next
            End If

            GridInvoice.DataSource = lDT
            GridInvoice.CurrentCell = GridInvoice.Item(0, 0)
            InitGridInvoice()
            FillDetails()
            GridInvoice.Focus()

        Catch ex As Exception
            CreateTextFile("GSTR2Fill" & lFlag & "_Errlog.txt", ex.Message, "ErrLog")
        Finally
            lDT = Nothing
        End Try

    End Sub

    Private Sub FillB2BR()
        Dim lSqlstr As String = ""
        Dim lSql2 As String = ""
        ' In the status view the B2BR / B2BUR choice is made with rdStatusB2BR / rdStatusB2BUR.
        Dim lB2BR As Boolean = rdB2BR.Checked Or (rdPurchaseStatus.Checked And rdStatusB2BR.Checked)
        Dim lB2BUR As Boolean = rdB2BUR.Checked Or (rdPurchaseStatus.Checked And rdStatusB2BUR.Checked)

        Try
            gda.InsertUpdateDeleteRecord("drop table zzTmpUploadGSTR2", 0)
        Catch ex As Exception
        End Try
        Try

            If ChkShowAllSale.Checked = False And mAddInvoice = False Then
                lSql2 = " and (sp1.IdResult = '' or sp1.IdResult = 'F')"
            End If

            If mAddInvoice = True Then
                lSql2 = " and (s.GSTvnoParty in (" & mGSTvno & ") or a.altercode in (" & mGSTvno & ") or a.GSTNo in (" & mGSTvno & "))"
            End If

            lSqlstr = " Select s.vdt,s.vtyp,s.vno,a.altercode as Altercode,iif(a.code=-1,s.Narr1,a.name) as PartyName,  a.statecode,a.GSTNo," &
                "s.GSTvno as GstVno,S.amt,s.amt01,S.taxamt,Sp1.IdResult,  '" & Replace(gGSTNo, "'", "''") & "'  as processgstin,'" & Replace(gBranch, "'", "''") &
                "' as branchcode,  left(sg.hsncode," & CInt(Val(cmbHSN.Text)) &
                ") as HsnCode,sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.gstcessper,sg.gstcessamt,sg.TotQty,0 as Vno1, " &
                " s.mRefVdt,s.mRefvtype,s.mRefvno," &
                "iif(isnull(s.GstVnoParty) or s.GstVnoParty ='',iif(isnull(s.pbillno),'',s.pbillno),s.GstVnoParty) as GSTVnoParty, " &
                " s.GSTVnoPartyDT,Sp1.TransId,sp1.UploadMsg,s.Localcent,s.Pbillno,a.email,s.pbilldt " &
                " into zzTmpUploadGSTR2 " &
                " from (((salepurchase1 s left join sp1gst sg on  sg.Vdt=s.Vdt  and Sg.Vtype =s.vtyp and sg.vno=s.vno) " &
                " inner join acm a on s.acno=a.code and s.slcd=a.slcd) inner join Sp1GstSumm Sp1  on s.vdt=sp1.vdt  and s.vtyp=sp1.vtype and s.vno=sp1.vno) " &
                " where s.vdt >= #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and s.vdt <= #" & Format(dtpTo.Value, "dd-MMM-yyyy") &
                "#  and s.vno > 0 " &
                "and ((S.trntype = 'PB' and S.vtyp <> 'PX' ) or (S.trntype='BR' and Sp1.Lorc = 'C' )) " & lSql2
            If lB2BR = True Then
                lSqlstr = lSqlstr & " and a.GSTno <> ''"
            ElseIf lB2BUR = True Then
                lSqlstr = lSqlstr & " and (a.GSTno = '' or a.GSTno is null) "
            End If

            gda.InsertUpdateDeleteRecord(lSqlstr, 0)


            If lB2BR = True Then
                gda.InsertUpdateDeleteRecord("insert into zzTmpUploadGSTR2(vdt,vtyp,vno,Altercode,PartyName,statecode,GSTNo,GstVno,amt,IdResult,processgstin,branchcode,hsncode,cgstper,sgstper,igstper,gston,cgstamt,sgstamt,igstamt,taxamt,gstcessper,gstcessamt,TotQty,VNO1,TransId,UploadMsg,gstvnoparty,pbilldt)  select s.vdt,s.vtype,s.vno,'',s.suppname,  s.statecode,s.GSTNo,sp1.GSTvno,S.dramt,Sp1.IdResult,  '" & Replace(gGSTNo, "'", "''") & "'  as processgstin,'" & Replace(gBranch, "'", "''") & "' as branchcode, left(sg.hsncode," & CInt(Val(cmbHSN.Text)) & "),sg.cgstper,sg.sgstper,sg.igstper,sg.gston,sg.cgstamt,sg.sgstamt,sg.igstamt,sg.cgstamt+sg.sgstamt+sg.igstamt,0,0,SG.TotQty,1,Sp1.TransId,sp1.UploadMsg,s.pbillno,s.pbilldt from ((SP1GstSumm sp1  inner join trndet s   on s.Vdt = sp1.Vdt and S.vtype = sp1.Vtype and S.Vno = sp1.vno)  inner join Sp1gst sg  on (s.Vdt = sg.Vdt and S.vtype = sg.Vtype and S.Vno = sg.vno))   where s.GSTno <> '' and  S.vtype = 'VP' and s.vdt between #" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "# and #" & Format(dtpTo.Value, "dd-MMM-yyyy") & "# " & Replace(Replace(lSql2, "s.GSTvnoParty", "sp1.GSTvnoParty"), "a.altercode in (" & mGSTvno & ") or a.", "s."), 0)
                gda.InsertUpdateDeleteRecord("Update zzTmpUploadGSTR2 set vno1=1", 0)
            ElseIf lB2BUR = True Then
                gda.InsertUpdateDeleteRecord("Update zzTmpUploadGSTR2 set vno1=2", 0)
            End If

        Catch ex As Exception
            CreateTextFile("FillB2BR_Errlog.txt", ex.Message, "ErrLog")
        End Try
    End Sub


End Class
