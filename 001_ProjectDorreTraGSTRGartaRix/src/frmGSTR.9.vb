' Builds the upload table zzTmpUploadGSTR from the work table zzTmpUploadGSTR1 in a single SELECT
' INTO. The query is picked by type and, for EXPORT and CDN, by whether it is an amendment. Each
' query renames columns to the service's field names, turns amounts into varchar text and dates
' into dd/mm/yyyy text, and fills constants or blanks for fields the work table lacks. It returns
' True when the statement ran, and False, after a message box, when it threw.
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds zzTmpUploadGSTR, one row per HSN line of the listed invoices (gstvno is a quoted,
    ''' comma-separated list) in zzTmpUploadGSTR1, with the field names the service takes for the
    ''' type B2B, B2C, CDN or EXPORT. The HSN digits were applied when zzTmpUploadGSTR1 was filled.
    ''' </summary>
    Private Function GSTRInvoiceDataPRISAVO(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String, ByVal type As String,
                                            ByVal lHsn As String, Optional ByVal lAmendment As Boolean = False) As Boolean
        Dim retData As Boolean = False
        ' Stays empty for a type outside the four, and that empty text is what goes to gda below.
        Dim strSQLinv As String = String.Empty
        Try
            ' SELECT INTO creates zzTmpUploadGSTR, so the table must not exist yet. If it does,
            ' SQL Server rejects the statement and the function returns False.
            If type = "EXPORT" Then
                ' The amendment repeats GSTvno and vdt as the original invoice number and date, so
                ' original and amended values are the same. Otherwise it carries the plain
                ' export's fields.
                If lAmendment = True Then
                    strSQLinv = "select GSTvno as originalinvoiceno,convert(varchar(10),vdt,103) as originalinvoicedate," & _
                        "processgstin,branchcode,PartyName as customername,GSTvno as invoiceNo," & _
                        "convert(varchar(10),vdt,103) as invoiceDate,convert(varchar(20),Amt) as invoiceValue,'' as ecommercegstin," & _
                        "isnull(rem2,'') as shippingbillcode,rem1 as shippingbillno,convert(varchar(10),Rem1dt,103) as shippingbilldate,'' as advancedocumentno," & _
                        "'' as advancedocumentdate,'' as advancedocumentamount,'' as advancedocumenttax," & _
                        "'' as Advancedocumentcess,'' as paymentofgst,case when cgstper+sgstper+IGSTPer = 0 then 'Exempt' else 'Taxable' end as isexempted," & _
                        "HSNCode as hsnsac,'' as description,'' as productid,'PAC' as uqc,convert(varchar(20),TotQty) as quantity," & _
                        "convert(varchar(20),GSTOn) as taxablevalue,convert(varchar(20),IGSTPer) as igstRate,convert(varchar(20),IGSTAmt) as igstAmount,'No' as cancelled " & _
                        "into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in (" & gstvno & ")"
                Else
                    ' Exports carry only the IGST rate and amount. The shipping bill code, number
                    ' and date come from rem2, rem1 and Rem1dt, with a null code turned into ''.
                    strSQLinv = "select processgstin,branchcode,Partyname as customername,GSTvno as invoiceno," & _
                        "convert(varchar(10),vdt,103) as invoicedate,convert(varchar(20),Amt) as invoicevalue," & _
                        "'' as ecommercegstin,isnull(rem2,'') as shippingbillcode,rem1 as shippingbillno," & _
                        "convert(varchar(10),Rem1dt,103) as shippingbilldate,'' as advancedocumentno," & _
                        "'' as advancedocumentdate,'' as advancedocumentamount,'' as advancedocumenttax," & _
                        "'' as Advancedocumentcess,'' as paymentofgst,case when cgstper+sgstper+IGSTPer = 0 then 'Exempt' else 'Taxable' end as isexempted," & _
                        "HSNCode as hsnsac,'' as description,'' as productid,'PAC' as uqc,convert(varchar(20),TotQty) as quantity," & _
                        "convert(varchar(20),GSTOn) as taxablevalue,convert(varchar(20),IGSTPer) as igstrate,convert(varchar(20),IGSTAmt) as igstamount,'NO' as cancelled " & _
                        "into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in (" & gstvno & ")"
                End If
            ElseIf type = "CDN" Then
                ' The original and revised note number and date both come from GstVno and vdt. The
                ' original invoice number falls back to GSTVNOParty when GSTvno is empty, and its
                ' date is the first non-null of mRefVdt, GSTVnoPartyDT and vdt. Every amended row
                ' goes out as Taxable with invoice type B2B, whatever its rates or GSTIN.
                If lAmendment = True Then
                    strSQLinv = "select processgstin,branchcode,case when appdt > vdt then '' else GSTNo end as gstin,PartyName as customername," & _
                        "case when vtyp = 'DN' then 'Debit' else 'Credit' end as typeofnote,GstVno as originaldcnoteno," & _
                        "convert(varchar(10),vdt,103) as originaldcnotedate,Gstvno as reviseddcnoteno," & _
                        "convert(varchar(10),vdt,103) as reviseddcnotedate,convert(varchar(20),amt01+taxamt) as totaldiffvalue," & _
                        "case when vtyp = 'DN' then 'Correction in Invoice' when vtyp = 'CN' then 'Change in POS' else 'Sales Return' end as reasonfornote," & _
                        "case when vtyp = 'DN' then 'Correction in Invoice' when vtyp = 'CN' then 'Change in POS' else 'Sales Return' end as reasonfornotetxt," & _
                        "case when isnull(gstvno,'') = '' then isnull(GSTVNOParty,'') else gstvno end as originalinvno," & _
                        "convert(varchar(10),coalesce(mRefVdt,GSTVnoPartyDT,vdt),103) as originalinvdate," & _
                        "Left(statecode,2) as pos,convert(varchar(20),Amt) as InvoiceValue," & _
                        "'Taxable' as isExmpted,HSNCode as hsnsac,'' as description,'' as productid,'PAC' as uqc,convert(varchar(20),TotQty) as quantity," & _
                        "convert(varchar(20),GSTOn) as diffvalue,convert(varchar(20),IGSTPer) as igstrate,convert(varchar(20),IGSTAmt) as igstamount,convert(varchar(20),CGSTPer) as cgstrate,convert(varchar(20),CGSTAmt) as cgstamount," & _
                        "convert(varchar(20),SGSTPer) as sgstrate,convert(varchar(20),SGSTAmt) as sgstamount,convert(varchar(20),GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled,'B2B' as TypeofInvoice " & _
                        "into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in (" & gstvno & ")"
                Else
                    ' Here the original invoice is RefGstVno and RefGstVdt. The invoice type is
                    ' B2CS when GSTNo is empty or appdt is after vdt, in step with the blanked
                    ' gstin, and B2B otherwise. totaldiffvalue adds amt01 and taxamt: 1000 and 180
                    ' give 1180.
                    strSQLinv = "select processgstin,branchcode,case when appdt > vdt then '' else GSTNo end as gstin,Partyname as customername," & _
                        "case when vtyp = 'DN' then 'Debit' else 'Credit' end as typeofnote," & _
                        "GstVno as reviseddcnoteno," & _
                        "convert(varchar(10),vdt,103) as reviseddcnotedate,convert(varchar(20),amt01+taxamt) as totaldiffvalue," & _
                        "case when vtyp = 'DN' then 'Correction in Invoice' when vtyp = 'CN' then 'Change in POS' else 'Sales Return' end as reasonfornote," & _
                        "case when vtyp = 'DN' then 'Correction in Invoice' when vtyp = 'CN' then 'Change in POS' else 'Sales Return' end as reasonfornotetxt," & _
                        "RefGstVno as originalinvno," & _
                        "convert(varchar(10),RefGstVdt,103) as originalinvdate," & _
                        "Left(statecode,2) as pos,convert(varchar(20),Amt) as invoiceValue,case when cgstper+sgstper+IGSTPer = 0 then 'Exempt' else 'Taxable' end as isexempted,HSNCode as hsnsac,'' as description," & _
                        "'' as productID,'PAC' as uqc,convert(varchar(20),TotQty) as quantity," & _
                        "convert(varchar(20),GSTOn) as diffvalue,convert(varchar(20),IGSTPer) as igstrate,convert(varchar(20),IGSTAmt) as igstamount,convert(varchar(20),CGSTPer) as cgstrate,convert(varchar(20),CGSTAmt) as cgstamount," & _
                        "convert(varchar(20),SGSTPer) as sgstrate,convert(varchar(20),SGSTAmt) as sgstamount,convert(varchar(20),GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled," & _
                        "case when GSTNo = '' or appdt > vdt then 'B2CS' else 'B2B' end as TypeofInvoice " & _
                        "into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in (" & gstvno & ")"
                End If
            ElseIf type = "B2B" Then
                ' The amended and the original upload of an invoice carry the same fields.
                strSQLinv = "select processgstin,branchcode,statecode,Partyname as customername,Gstno as customergstin,GSTvno as invoiceno," & _
                    "convert(varchar(10),vdt,103) as invoicedate,convert(varchar(20),Amt) as invoicevalue," & _
                    "Left(statecode,2) as pos,case when GSTNo = '' then '' else 'R' end as invtype,'0' as reversecharge,'' as ecommercegstin,'' as advancedocumentno,'' as advancedocumentdate," & _
                    "'' as advancedocumentamount,'' as advancedocumenttax,'' as Advancedocumentcess,case when Cgstper+Sgstper+IGSTPer = 0 then 'Exempt' else 'Taxable' end as isexempted," & _
                    "HSNCode as hsnsac,'' as description,'' as productid,'PAC' as uqc,convert(varchar(20),TotQty) as quantity,convert(varchar(20),GSTOn) as taxablevalue," & _
                    "convert(varchar(20),IGSTPer) as igstrate,convert(varchar(20),IGSTAmt) as igstamount,convert(varchar(20),CGSTPer) as cgstrate,convert(varchar(20),CGSTAmt) as cgstamount," & _
                    "convert(varchar(20),SGSTPer) as sgstrate,convert(varchar(20),SGSTAmt) as sgstamount,convert(varchar(20),GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled " & _
                    "into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in (" & gstvno & ")"
            ElseIf type = "B2C" Then
                ' B2C sends an empty customergstin and invtype and repeats the invoice number and
                ' date as the original ones. It cuts statecode to its first two characters, the
                ' same as pos.
                strSQLinv = "select processgstin,branchcode,Left(statecode,2) as statecode,PartyName as customername,'' as customergstin,GSTvno as originalinvoiceno,convert(varchar(10),vdt,103) as originalinvoicedate,'' as originalgstin," & _
                    "GSTvno as invoiceNo,convert(varchar(10),vdt,103) as invoiceDate,convert(varchar(20),Amt) as invoicevalue," & _
                    "Left(statecode,2) as pos,'' as invtype,'0' as reversecharge,'' as ecommercegstin,'' as advancedocumentno,'' as advancedocumentdate," & _
                    "'' as advancedocumentamount,'' as advancedocumenttax,'' as Advancedocumentcess,case when cgstper+sgstper+IGSTPer = 0 then 'Exempt' else 'Taxable' end as isexempted," & _
                    "HSNCode as hsnsac,'' as description,'' as productid,'PAC' as uqc,convert(varchar(20),TotQty) as quantity,convert(varchar(20),GSTOn) as taxablevalue," & _
                    "convert(varchar(20),IGSTPer) as igstrate,convert(varchar(20),IGSTAmt) as igstamount,convert(varchar(20),CGSTPer) as cgstrate,convert(varchar(20),CGSTAmt) as cgstamount," & _
                    "convert(varchar(20),SGSTPer) as sgstrate,convert(varchar(20),SGSTAmt) as sgstamount,convert(varchar(20),GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled " & _
                    "into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in (" & gstvno & ")"
            End If
            ' gstvno goes straight into IN (...), so it must already be a quoted, comma-separated
            ' list such as 'A1','A2'. An empty list leaves IN () and the statement fails.
            gda.InsertUpdateDeleteRecord(strSQLinv, 0)
            retData = True
        Catch ex As Exception
            retData = False
            ' Any failure, such as a malformed gstvno list or an existing zzTmpUploadGSTR, is
            ' shown in a message box and reported as False.
            MsgBox(ex.Message)
        End Try
        Return retData
    End Function

End Class
