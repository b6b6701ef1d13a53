' Exports GST sale data for the invoices listed in GridInvoice to one Excel worksheet per call,
' split by the sale type passed in: B2B, B2C, CDN or EXPORT. For each grid invoice number, a
' header query fetches party and document fields. The first header row is then inlined as string
' literals into a line query, so every tax line row carries its invoice's header values. Line rows
' are packed into a fixed 52-column array in the order of GSTRHeaderArray, written to a new
' late-bound Excel workbook in one block, and saved as <type>_SaleInv.xlsx in the application
' folder. Any other sale type builds no rows but still saves an empty workbook.
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' lSaleType picks both the SQL branch and the output file name. Only the exact strings "B2B",
    ''' "B2C", "CDN" and "EXPORT" query anything, because the comparisons are case-sensitive.
    ''' </summary>
    Private Sub Excel(ByVal lSaleType As String)
        ' Bounds are inclusive in VB, so this holds 200001 rows by 53 columns. Only columns 0 to
        ' 51 are filled and written. A run with more line rows than that goes out of range and
        ' lands in the Catch.
        Dim PostingArr(200000, 52) As Object
        Dim lFileStr As String
        Dim xlApp As Object
        Dim oFSO As Object
        Dim xlBook As Object
        Dim oSheet As Object
        ' Holds the last sheet column letter. AZ is column 26 + 26 = 52, which matches the 52
        ' headers and the 52 columns written from PostingArr.
        Dim lLastCol As Object
        Dim lB2BHeaderCols As String = ""
        Dim lCstr1 As String = ""
        Dim lGstinFilter As String = ""
        Dim lSaleInfo As String = ""
        ' Used for both the saved workbook name and the error log name, for example "CDN_SaleInv".
        Dim lSaleType_SaleInv As String = lSaleType + "_SaleInv"
        Dim dtLines As New DataTable
        Dim dtHeader As New DataTable
        ' Next free row in PostingArr. After the loop it equals the number of line rows collected
        ' across all invoices.
        Dim llasrno As Long

        ' Entry i is the sheet heading for PostingArr column i, so this order must match the index
        ' used for each field in the packing loop below.
        Dim GSTRHeaderArray() As String = {
            "TaxPayer's GSTIN",
            "Invoice SubType",
            "Purchaser GSTIN",
            "Purchaser Name",
            "Purchaser Email",
            "TaxPayer's Document Number",
            "Invoice Number",
            "Invoice Date",
            "Invoice/Document Value",
            "Place of Supply",
            "Reverse Charge Applicable Outward Supplies",
            "Is Cancelled Invoice",
            "Ecom Operator's GSTIN",
            "HSN SAC",
            "Description",
            "Taxable Value",
            "Tax Rate",
            "Advance Amount",
            "IGST Amount",
            "CGST Amount",
            "SGST Amount",
            "CESS Amount",
            "Unit of Measurement",
            "Quantity",
            "Is Nil Rated",
            "Is Exempted",
            "Is Non-GST",
            "Is Composite Taxation Person",
            "CDN Type",
            "CDN Number",
            "CDN Date",
            "CDNUR Invoice Type",
            "Reason for CDN",
            "Is PreGST",
            "Shipping Bill / Bill of Export Number",
            "Shipping Bill / Bill of Export Date",
            "Export Port Code",
            "Export Type",
            "Advance Document Number",
            "Advance Document Date",
            "Original Invoice Number",
            "Original Invoice Date",
            "Original Shipping Bill / Bill of Export Number",
            "Original Advance Document Date",
            "Original CDN Number",
            "Original CDN Date",
            "Original Advance Document Number",
            "Original Shipping Bill / Bill of Export Date",
            "Division",
            "Account Code/Head",
            "Account Group Code",
            "Product Code"
        }

        Try
            If lSaleType = "B2B" Then
                ' Only B2B adds the fixed 'R' invoice type and the party GSTIN to the header
                ' select. B2C leaves this empty, so B2C headers and lines have no inv_typ or ctin
                ' column.
                lB2BHeaderCols = " 'R' as inv_typ,a.Gstno as ctin,"
                ' A party with a GSTIN counts as B2B when the voucher date is on or after its
                ' acmextra appdt, or when appdt is null. Null includes the case where the party
                ' has no acmextra row at all.
                lGstinFilter = "a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null) and "
            ElseIf lSaleType = "B2C" Then
                ' The complement of the B2B filter, with one exception. A party with a GSTIN whose
                ' voucher predates appdt is treated as B2C, but a GSTIN party with no acmextra row
                ' matches neither filter, because comparing with a null appdt is not true.
                lGstinFilter = "(a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) and "
            End If
            ' The file object is used only to delete an older output file before saving.
            oFSO = CreateObject("Scripting.FileSystemObject")
            xlApp = CreateObject("Excel.Application")
            xlBook = xlApp.Workbooks.Add
            ' The first sheet of the freshly added workbook receives all output.
            oSheet = xlApp.Sheets(1)

            lLastCol = "AZ"
            llasrno = 0
            ' Each grid row is processed on its own, and its lines are appended after those of
            ' earlier rows.
            For lCounter As Integer = 0 To GridInvoice.RowCount - 1
                ' Builds a one-item IN list. Embedded quotes are doubled, so an invoice number
                ' AB'1 becomes 'AB''1'. Appending "" makes an empty cell read as an empty string.
                lCstr1 = "'" & Replace(GridInvoice.Item("invoiceNo", lCounter).Value & "", "'", "''") & "'"
                If lSaleType = "B2C" OrElse lSaleType = "B2B" Then

                    ' The party account is matched on TrfAc when it is filled, otherwise on acno
                    ' as text, together with slcd. When acno is -1, the name comes from Narr1
                    ' instead of Acm. The idt value uses date style 103 with the slashes removed,
                    ' giving ddmmyyyy. The pos value is the first two characters of the gstno in
                    ' control. The date range is inclusive at both ends.
                    dtHeader = gda.GetDataTable("select " + lB2BHeaderCols + " case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail,s1.GSTvno as cdi,s1.GSTvno as inum,replace(Convert(nvarchar,GS.vdt,103),'/','') as idt,GS.BillAmt as val, (select substring(gstno,1,2) from control) as pos,'N' as rchrg,'' as self_inum,'N' as is_isd_self_inv,'' as entry_dt, '' as etin,case when ae.gsttype = 'C' then 'Y' else 'N' end as comptxp from SP1GstSumm GS " & _
                " inner join Salepurchase1 s1 " & _
                " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                " inner join Acm a " & _
                " on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                " a.slcd = s1.slcd " & _
                " left join acmextra ae " & _
                " on (a.code=ae.code and a.slcd = ae.slcd)" & _
                " where " + lGstinFilter + " GS.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and s1.GSTvno in(" & lCstr1 & ")")
                    ' With no header row, no line query runs for this invoice. The B2B/B2C GSTIN
                    ' filter sits only on the header query, so it also decides whether lines are
                    ' fetched.
                    If dtHeader.Rows.Count > 0 Then

                        ' Only the first header row is used. Each value is turned into a quoted
                        ' literal with its quotes doubled, so the line query returns it as a text
                        ' column. For example, val arrives as a string, not a number.
                        lSaleInfo = If(lSaleType = "B2B", "'" & dtHeader.Rows(0)("inv_typ").ToString.Replace("'", "''") & "' as inv_typ,'" & dtHeader.Rows(0)("ctin").ToString.Replace("'", "''") & "' as ctin,", "") & _
                        " '" & dtHeader.Rows(0)("cname").ToString.Replace("'", "''") & "' as cname,'" & dtHeader.Rows(0)("cemail").ToString.Replace("'", "''") & "' as cemail,'" & dtHeader.Rows(0)("cdi").ToString.Replace("'", "''") & "' as cdi,'" & _
                        dtHeader.Rows(0)("inum").ToString.Replace("'", "''") & "' as inum,'" & dtHeader.Rows(0)("idt").ToString.Replace("'", "''") & "' as idt,'" & dtHeader.Rows(0)("val").ToString.Replace("'", "''") & "' as val,'" & _
                        dtHeader.Rows(0)("pos").ToString.Replace("'", "''") & "' as pos,'" & dtHeader.Rows(0)("rchrg").ToString.Replace("'", "''") & "' as rchrg ,'" & dtHeader.Rows(0)("self_inum").ToString.Replace("'", "''") & "' as self_inum,'" & _
                        dtHeader.Rows(0)("is_isd_self_inv").ToString.Replace("'", "''") & "' as is_isd_self_inv,'" & dtHeader.Rows(0)("entry_dt").ToString.Replace("'", "''") & "' as entry_dt,'" & _
                        dtHeader.Rows(0)("etin").ToString.Replace("'", "''") & "' as etin,'" & dtHeader.Rows(0)("comptxp").ToString.Replace("'", "''") & "' as comptxp ,"

                        ' The rate rt adds the CGST, SGST and IGST percentages and converts the
                        ' sum to a decimal with no fractional digits, so 9 + 9 + 0 gives 18. The
                        ' description comes from the master rows with slcd 'HC' that match the HSN
                        ' code and the CGST/SGST rates, and falls back to a fixed text when the
                        ' name is missing or empty. uqc, nil_rtd, exmpt and nngst are constants.
                        dtLines = gda.GetDataTable("select " + lSaleInfo + " G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt,G.CGSTAmt as camt, " & _
                                " G.SGSTAmt as samt,G.GSTCessAmt as csamt,G.HSNCode as hsn_sac, case when m.name is null or m.name = '' then 'DRUGS AND MEDICINES' else m.name end as [desc],'' as product_code," & _
                                " G.TotQty as qty,'PAC' as uqc,'N' as nil_rtd,'N' as exmpt, 'N' as nngst from SP1Gst G " & _
                                " inner join SP1GstSumm GS " & _
                                " on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                                " inner join Salepurchase1 s1 " & _
                                " on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                                " inner join Acm a " & _
                                " on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                                " a.slcd = s1.slcd " & _
                                " left join acmextra ae " & _
                                " on (a.code=ae.code and a.slcd = ae.slcd)" & _
                                " left join master m " & _
                                " on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and m.slcd = 'HC')" & _
            " where G.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and s1.GSTvno in(" & lCstr1 & ")")
                    End If

                ElseIf lSaleType = "CDN" Then
                    ' The inner join to s2 on mRefVdt and mRefVno keeps only notes whose
                    ' referenced voucher exists. ntty maps vtype DN to D, CN to C and anything
                    ' else to R, and rsn follows the same three-way split. oi_idt uses mRefVdt
                    ' when present, otherwise GSTVnoPartyDT. p_gst compares that same date with a
                    ' fixed cutoff.
                    dtHeader = gda.GetDataTable("select " +
                    "a.Gstno as ctin, case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail,s1.GSTvno as cdi,case when s2.gstvno = '' then isnull(s1.GSTVNOParty,'') else isnull(s2.gstvno,'') end as oi_inum, case when s1.mRefVdt is null then replace(Convert(nvarchar,s1.GSTVnoPartyDT,103),'/','') else replace(Convert(nvarchar,s1.mRefVdt,103),'/','') end as oi_idt,GS.BillAmt as val, (select substring(gstno,1,2) from control) as pos,'N' as rchrg,'' as entry_dt, '' as etin,case when GS.vtype = 'DN' then 'D' else " +
                    "case when GS.vtype = 'CN' then 'C' else " +
                    "'R' end " +
                    "end  as ntty,s1.GSTvno as nt_num,replace(Convert(nvarchar,GS.vdt,103),'/','') as nt_dt, case when a.gstno = '' and GS.Lorc = 'C' and GS.BillAmt >= 2500000 then 'B2CL' else case when a.gstno = '' and GS.Lorc = 'L' and GS.BillAmt < 2500000 then 'B2CS' else '' end end as cdnur_ty," +
                    "case when GS.vtype = 'DN' then '04-Correction in Invoice' else case when GS.vtype = 'CN' then '05-Change in POS' else '01-Sales Return' end end  as rsn, case when (case when s1.mRefVdt is null then s1.GSTVnoPartyDT else s1.mRefVdt end) < '01-Jul-2017' then 'Y' else 'N' end as p_gst, '' as oi_sbnum,'' as oi_sbdt,case when ae.gsttype = 'C' then 'Y' else 'N' end as comptxp from SP1GstSumm GS " & _
                " inner join Salepurchase1 s1 " & _
                " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                " inner join Salepurchase1 s2 " & _
                " on (s1.mRefVdt = s2.Vdt and s1.mRefVno = s2.vno)" & _
                " inner join Acm a " & _
                " on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                " a.slcd = s1.slcd " & _
                " left join acmextra ae " & _
                " on (a.code=ae.code and a.slcd = ae.slcd)" & _
                " where  GS.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and s1.GSTvno in(" & lCstr1 & ")")
                    ' As for B2B/B2C, the lines are fetched only when the note's header row
                    ' exists.
                    If dtHeader.Rows.Count > 0 Then
                        ' CDN carries its own header set, including note type, number, date,
                        ' reason and original invoice fields. The packing loop places these in
                        ' columns 28 to 33 and 40 to 47.
                        lSaleInfo = "'" & dtHeader.Rows(0)("ctin").ToString.Replace("'", "''") & "' as ctin,'" & dtHeader.Rows(0)("cname").ToString.Replace("'", "''") & "' as cname,'" & dtHeader.Rows(0)("cemail").ToString.Replace("'", "''") & "' as cemail,'" & _
                        dtHeader.Rows(0)("cdi").ToString.Replace("'", "''") & "' as cdi,'" & dtHeader.Rows(0)("oi_inum").ToString.Replace("'", "''") & "' as oi_inum,'" & dtHeader.Rows(0)("oi_idt").ToString.Replace("'", "''") & "' as oi_idt,'" & _
                        dtHeader.Rows(0)("val").ToString.Replace("'", "''") & "' as val,'" & dtHeader.Rows(0)("pos").ToString.Replace("'", "''") & "' as pos,'" & dtHeader.Rows(0)("rchrg").ToString.Replace("'", "''") & "' as rchrg ,'" & dtHeader.Rows(0)("entry_dt").ToString.Replace("'", "''") & "' as entry_dt,'" & _
                        dtHeader.Rows(0)("etin").ToString.Replace("'", "''") & "' as etin,'" & dtHeader.Rows(0)("ntty").ToString.Replace("'", "''") & "' as ntty,'" & dtHeader.Rows(0)("nt_num").ToString.Replace("'", "''") & "' as nt_num,'" & _
                        dtHeader.Rows(0)("nt_dt").ToString.Replace("'", "''") & "' as nt_dt ,'" & dtHeader.Rows(0)("cdnur_ty").ToString.Replace("'", "''") & "' as cdnur_ty,'" & dtHeader.Rows(0)("rsn").ToString.Replace("'", "''") & "' as rsn,'" & dtHeader.Rows(0)("p_gst").ToString.Replace("'", "''") & "' as p_gst,'" & _
                        dtHeader.Rows(0)("oi_sbnum").ToString.Replace("'", "''") & "' as oi_sbnum,'" & dtHeader.Rows(0)("oi_sbdt").ToString.Replace("'", "''") & "' as oi_sbdt,'" & dtHeader.Rows(0)("comptxp").ToString.Replace("'", "''") & "' as comptxp, "

                        ' The line query repeats the B2B/B2C line shape and does not join s2. The
                        ' header query's reference requirement only limits which invoices reach
                        ' this step.
                        dtLines = gda.GetDataTable("select " + lSaleInfo + " G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt,G.CGSTAmt as camt, " & _
                                "G.SGSTAmt as samt,G.GSTCessAmt as csamt,G.HSNCode as hsn_sac, case when m.name is null or m.name = '' then 'DRUGS AND MEDICINES' else m.name end as [desc],'' as product_code," & _
                                " G.TotQty as qty,'PAC' as uqc,'N' as nil_rtd,'N' as exmpt, 'N' as nngst from SP1Gst G " & _
                                " inner join SP1GstSumm GS " & _
                                " on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                                " inner join Salepurchase1 s1 " & _
                                " on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                                " inner join Acm a " & _
                                " on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                                " a.slcd = s1.slcd " & _
                                " left join acmextra ae " & _
                                " on (a.code=ae.code and a.slcd = ae.slcd)" & _
                                " left join master m " & _
                                " on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and m.slcd = 'HC')" & _
            " where G.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and s1.GSTvno in(" & lCstr1 & ")")
                    End If
                ElseIf lSaleType = "EXPORT" Then

                    ' Export headers reuse GSTvno as the shipping bill number and the voucher
                    ' date, as ddmmyyyy, as its date. The port code is empty and the export type
                    ' is the constant 'WOPAY'. There is no pos or ctin column, so those sheet
                    ' columns stay blank.
                    dtHeader = gda.GetDataTable("select case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail,s1.GSTvno as cdi,s1.GSTvno as sbnum, replace(Convert(nvarchar,GS.vdt,103),'/','') as sbdt,GS.BillAmt as val,'' as entry_dt,'' as sbpcode,'WOPAY' as ex_tp,case when ae.gsttype = 'C' then 'Y' else 'N' end as comptxp from SP1GstSumm GS " & _
                " inner join Salepurchase1 s1 " & _
                " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                " inner join Acm a " & _
                " on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                " a.slcd = s1.slcd " & _
                " left join acmextra ae " & _
                " on (a.code=ae.code and a.slcd = ae.slcd)" & _
            " where  GS.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and s1.GSTvno in(" & lCstr1 & ");")

                    If dtHeader.Rows.Count > 0 Then
                        ' Inlines the export header fields the same way as the other branches.
                        ' These feed columns 34 to 37 of the output.
                        lSaleInfo = "'" & dtHeader.Rows(0)("cname").ToString.Replace("'", "''") & "' as cname,'" & dtHeader.Rows(0)("cemail").ToString.Replace("'", "''") & "' as cemail,'" & _
                        dtHeader.Rows(0)("cdi").ToString.Replace("'", "''") & "' as cdi,'" & dtHeader.Rows(0)("sbnum").ToString.Replace("'", "''") & "' as sbnum,'" & dtHeader.Rows(0)("sbdt").ToString.Replace("'", "''") & "' as sbdt,'" & _
                        dtHeader.Rows(0)("val").ToString.Replace("'", "''") & "' as val,'" & dtHeader.Rows(0)("entry_dt").ToString.Replace("'", "''") & "' as entry_dt,'" & _
                        dtHeader.Rows(0)("sbpcode").ToString.Replace("'", "''") & "' as sbpcode ,'" & dtHeader.Rows(0)("ex_tp").ToString.Replace("'", "''") & "' as ex_tp,'" & dtHeader.Rows(0)("comptxp").ToString.Replace("'", "''") & "' as comptxp, "

                        ' Export lines select only IGST among the tax amounts. The CGST, SGST and
                        ' CESS columns are therefore blank for this sale type.
                        dtLines = gda.GetDataTable("select " + lSaleInfo + " G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt, " & _
                                " G.HSNCode as hsn_sac, case when m.name is null or m.name = '' then 'DRUGS AND MEDICINES' else m.name end as [desc],'' as product_code," & _
                                " G.TotQty as qty,'PAC' as uqc,'N' as nil_rtd,'N' as exmpt, 'N' as nngst from SP1Gst G " & _
                                " inner join SP1GstSumm GS " & _
                                " on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                                " inner join Salepurchase1 s1 " & _
                                " on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                                " inner join Acm a " & _
                                " on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                                " a.slcd = s1.slcd " & _
                                " left join acmextra ae " & _
                                " on (a.code=ae.code and a.slcd = ae.slcd)" & _
                                " left join master m " & _
                                " on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and m.slcd = 'HC')" & _
            " where G.vdt between '" & Format(dtpFrom.Value, "dd-MMM-yyyy") & "' and '" & Format(dtpTo.Value, "dd-MMM-yyyy") & "' and s1.GSTvno in(" & lCstr1 & ")")

                    End If

                End If
                ' dtLines is reassigned only inside the branches above, so the rows counted here
                ' are those of the last line query that ran.
                If dtLines.Rows.Count > 0 Then
                    ' Every sale type goes through this one mapping. A column the current query
                    ' did not return yields an empty string, so each field lands in a fixed sheet
                    ' column whatever the branch.
                    With dtLines.Columns
                        For Each dr As DataRow In dtLines.Rows
                            ' The leading apostrophe makes Excel keep the value as text. That
                            ' preserves leading zeros in GSTINs, codes and ddmmyyyy dates, and
                            ' stops numbers such as invoice values from being reformatted.
                            PostingArr(llasrno, 0) = If(.Contains("gstin") = True, "'" & dr("gstin"), "")
                            PostingArr(llasrno, 1) = If(.Contains("inv_typ") = True, "'" & dr("inv_typ"), "")
                            PostingArr(llasrno, 2) = If(.Contains("ctin") = True, "'" & dr("ctin"), "")
                            PostingArr(llasrno, 3) = If(.Contains("cname") = True, "'" & dr("cname"), "")
                            PostingArr(llasrno, 4) = If(.Contains("cemail") = True, "'" & dr("cemail"), "")
                            PostingArr(llasrno, 5) = If(.Contains("cdi") = True, "'" & dr("cdi"), "")
                            PostingArr(llasrno, 6) = If(.Contains("inum") = True, "'" & dr("inum"), "")
                            PostingArr(llasrno, 7) = If(.Contains("idt") = True, "'" & dr("idt"), "")
                            PostingArr(llasrno, 8) = If(.Contains("val") = True, "'" & dr("val"), "")
                            PostingArr(llasrno, 9) = If(.Contains("pos") = True, "'" & dr("pos"), "")
                            PostingArr(llasrno, 10) = If(.Contains("rchrg") = True, "'" & dr("rchrg"), "")
                            ' None of the queries here return cancelled, adv_val, the advance
                            ' number and date fields, oi_nt_num, oi_nt_dt, div, acc_code or
                            ' acg_code. Their columns are always written empty, as is gstin in
                            ' column 0.
                            PostingArr(llasrno, 11) = If(.Contains("cancelled") = True, "'" & dr("cancelled"), "")
                            PostingArr(llasrno, 12) = If(.Contains("etin") = True, "'" & dr("etin"), "")
                            PostingArr(llasrno, 13) = If(.Contains("hsn_sac") = True, "'" & dr("hsn_sac"), "")
                            PostingArr(llasrno, 14) = If(.Contains("desc") = True, "'" & dr("desc"), "")
                            PostingArr(llasrno, 15) = If(.Contains("txval") = True, "'" & dr("txval"), "")
                            PostingArr(llasrno, 16) = If(.Contains("rt") = True, "'" & dr("rt"), "")
                            PostingArr(llasrno, 17) = If(.Contains("adv_val") = True, "'" & dr("adv_val"), "")
                            PostingArr(llasrno, 18) = If(.Contains("iamt") = True, "'" & dr("iamt"), "")
                            PostingArr(llasrno, 19) = If(.Contains("camt") = True, "'" & dr("camt"), "")
                            PostingArr(llasrno, 20) = If(.Contains("samt") = True, "'" & dr("samt"), "")
                            PostingArr(llasrno, 21) = If(.Contains("csamt") = True, "'" & dr("csamt"), "")
                            PostingArr(llasrno, 22) = If(.Contains("uqc") = True, "'" & dr("uqc"), "")
                            PostingArr(llasrno, 23) = If(.Contains("qty") = True, "'" & dr("qty"), "")
                            PostingArr(llasrno, 24) = If(.Contains("nil_rtd") = True, "'" & dr("nil_rtd"), "")
                            PostingArr(llasrno, 25) = If(.Contains("exmpt") = True, "'" & dr("exmpt"), "")
                            PostingArr(llasrno, 26) = If(.Contains("nngst") = True, "'" & dr("nngst"), "")
                            PostingArr(llasrno, 27) = If(.Contains("comptxp") = True, "'" & dr("comptxp"), "")
                            'CDN Starts Here
                            PostingArr(llasrno, 28) = If(.Contains("ntty") = True, "'" & dr("ntty"), "")
                            PostingArr(llasrno, 29) = If(.Contains("nt_num") = True, "'" & dr("nt_num"), "")
                            PostingArr(llasrno, 30) = If(.Contains("nt_dt") = True, "'" & dr("nt_dt"), "")
                            PostingArr(llasrno, 31) = If(.Contains("cdnur_ty") = True, "'" & dr("cdnur_ty"), "")
                            PostingArr(llasrno, 32) = If(.Contains("rsn") = True, "'" & dr("rsn"), "")
                            PostingArr(llasrno, 33) = If(.Contains("p_gst") = True, "'" & dr("p_gst"), "")
                            'CDN Ends Here
                            'EXPORT Starts Here
                            PostingArr(llasrno, 34) = If(.Contains("sbdt") = True, "'" & dr("sbdt"), "")
                            ' The shipping bill date comes before the number in PostingArr, in
                            ' columns 34 and 35. This matches the header order, where the number
                            ' heading is at 34 and the date heading at 35.
                            PostingArr(llasrno, 35) = If(.Contains("sbnum") = True, "'" & dr("sbnum"), "")
                            PostingArr(llasrno, 36) = If(.Contains("sbpcode") = True, "'" & dr("sbpcode"), "")
                            PostingArr(llasrno, 37) = If(.Contains("ex_tp") = True, "'" & dr("ex_tp"), "")
                            'EXPORT Ends Here
                            PostingArr(llasrno, 38) = If(.Contains("adv_num") = True, "'" & dr("adv_num"), "")
                            PostingArr(llasrno, 39) = If(.Contains("adv_dt") = True, "'" & dr("adv_dt"), "")
                            PostingArr(llasrno, 40) = If(.Contains("oi_inum") = True, "'" & dr("oi_inum"), "")
                            PostingArr(llasrno, 41) = If(.Contains("oi_idt") = True, "'" & dr("oi_idt"), "")
                            PostingArr(llasrno, 42) = If(.Contains("oi_sbnum") = True, "'" & dr("oi_sbnum"), "")
                            PostingArr(llasrno, 43) = If(.Contains("oi_adv_dt") = True, "'" & dr("oi_adv_dt"), "")
                            PostingArr(llasrno, 44) = If(.Contains("oi_nt_num") = True, "'" & dr("oi_nt_num"), "")
                            PostingArr(llasrno, 45) = If(.Contains("oi_nt_dt") = True, "'" & dr("oi_nt_dt"), "")
                            PostingArr(llasrno, 46) = If(.Contains("oi_adv_num") = True, "'" & dr("oi_adv_num"), "")
                            PostingArr(llasrno, 47) = If(.Contains("oi_sbdt") = True, "'" & dr("oi_sbdt"), "")
                            PostingArr(llasrno, 48) = If(.Contains("div") = True, "'" & dr("div"), "")
                            PostingArr(llasrno, 49) = If(.Contains("acc_code") = True, "'" & dr("acc_code"), "")
                            PostingArr(llasrno, 50) = If(.Contains("acg_code") = True, "'" & dr("acg_code"), "")
                            ' product_code is selected as an empty literal by every line query, so
                            ' this column is present but blank.
                            PostingArr(llasrno, 51) = If(.Contains("product_code") = True, "'" & dr("product_code"), "")
                            ' Advances once per line row, not per invoice. An invoice with three
                            ' tax lines adds three sheet rows.
                            llasrno += 1
                        Next
                    End With
                End If

            Next

            ' When no rows were collected, the sheet is left completely empty, with no headings,
            ' but the workbook is still saved below.
            If llasrno > 0 Then
                With oSheet
                    ' Assigning the 52-element string array to the single row A1:AZ1 spreads it
                    ' across the columns in order.
                    .range("A1:" & lLastCol & "1").Value = GSTRHeaderArray
                    ' Writes the top-left block of PostingArr starting at A2 in one COM call. It
                    ' takes llasrno + 1 array rows by 52 columns, so array column 52 is never
                    ' written. The last array row in the block was never filled and is written
                    ' blank.
                    .range("A2").Resize(llasrno + 1, 52).Value = PostingArr
                    ' The font applies to the heading row plus the filled rows, A1 through row
                    ' llasrno + 1.
                    .range("A1:" & lLastCol & (llasrno + 1)).Font.Name = "Rockwell"
                    .Range("A1:" & lLastCol & "1").Interior.Colorindex = 34
                    .Range("A1:" & lLastCol & "1").Font.Color = 1
                    .Range("A1:" & lLastCol & "1").Font.Bold = True
                    .Range("A1:" & lLastCol & "1").Font.Size = 11
                    ' Autofit runs after the data is written, so the widths reflect the actual
                    ' contents.
                    .Range("A:" & lLastCol).entirecolumn.autofit()
                End With
            End If

            ' The output path is the application's own folder plus the sale type, for example
            ' B2C_SaleInv.xlsx.
            lFileStr = My.Application.Info.DirectoryPath + "\" + lSaleType_SaleInv + ".xlsx"
            ' Any existing file of that name is removed first, so SaveAs never meets an existing
            ' file at that path.
            If oFSO.FileExists(lFileStr) = True Then
                oFSO.DeleteFile(lFileStr)
            End If
            ' The save happens whether or not any rows were written.
            xlBook.SaveAs(lFileStr)
            xlBook.Close(lFileStr)

            ' Only the references are cleared on this path. The Excel instance is passed to
            ' QuitExcel only in the Catch.
            oFSO = Nothing
            xlBook = Nothing
            xlApp = Nothing
            dtLines.Dispose()
            dtLines = Nothing
        Catch ex As Exception
            ' The message goes to CreateTextFile under a log name built from the sale type, for
            ' example EXPORT_SaleInv_Errlog.txt. Excel is then handed to QuitExcel, and the user
            ' sees the same message. Nothing is saved for the failed run.
            CreateTextFile(lSaleType_SaleInv + "_Errlog.txt", ex.Message, "ErrLog")
            QuitExcel(xlApp)
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
