' Lets the user replace the invoice number of the invoice selected in GridInvoice, then reloads
' that grid and its totals for the GSTR2 category picked by the radio buttons. The voucher date,
' voucher type and voucher number from the current grid row form the key. The same new number is
' written to that key in several tables through gda. After the reload, btnUpdateInv_Click calls
' InitGridInvoice, FillDetails and then Button2_Click, which hides the invoice panel and
' re-enables the other group boxes. The TxtInvoice key handlers limit typing to uppercase letters,
' digits, slash and hyphen, and send Enter to the update button.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports System.Text.RegularExpressions


Partial Public Class frmGSTR2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal; for example
    ''' O'Neil becomes O''Neil. It is applied only to string values, because numbers and dates are
    ''' placed into the SQL without quotes.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub btnUpdateInv_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateInv.Click
        Dim dt As DataTable

        Dim dt1 As DataTable

        Dim SqlStr As String = ""

        Dim InvDate As DateTime
        Dim VNo As Long
        Dim vType As String

        Dim statQuery As String = ""

        ' These three values from the current row are the key that each UPDATE below matches on.
        VNo = GridInvoice.Item("vno", GridInvoice.CurrentRow.Index).Value
        vType = GridInvoice.Item("Vtype", GridInvoice.CurrentRow.Index).Value
        ' Format turns the date into a "dd-MMM-yyyy" string, which is converted back to DateTime,
        ' so any time part is lost; 05-Mar-2023 14:30 becomes 05-Mar-2023 00:00.
        InvDate = Format(CDate(GridInvoice.Item("invoiceDate", GridInvoice.CurrentRow.Index).Value), "dd-MMM-yyyy")

        ' The #...# date literal is Access/Jet SQL syntax, which matches the format() calls in the
        ' queries further down. The trimmed text goes into three columns of the temp upload table
        ' so the reloaded grid shows it as invoiceNo.
        Dim strnew As String = "Update zzTmpUploadGSTR2 set pbillno='" & SqlText(TxtInvoice.Text.Trim) & "',gstvno='" & SqlText(TxtInvoice.Text.Trim) & "',gstvnoparty='" & SqlText(TxtInvoice.Text.Trim) & "' where vdt=#" & Format(InvDate, "dd-MMM-yyyy") & "# and vtyp ='" & SqlText(vType) & "' and vno=" & VNo & ""
        gda.InsertUpdateDeleteRecord(strnew, 0)
        Dim strnew2 As String = "Update salepurchase1 set pbillno='" & SqlText(TxtInvoice.Text.Trim) & "',gstvno='" & SqlText(TxtInvoice.Text.Trim) & "',gstvnoparty='" & SqlText(TxtInvoice.Text.Trim) & "' where vdt=#" & Format(InvDate, "dd-MMM-yyyy") & "# and vtyp ='" & SqlText(vType) & "' and vno=" & VNo & ""
        gda.InsertUpdateDeleteRecord(strnew2, 0)

        ' Unlike the two tables above, this table and the ones below it name the type column vtype
        ' rather than vtyp.
        Dim Str5 As String = "Update sp1gstsumm set gstvno='" & SqlText(TxtInvoice.Text.Trim) & "', gstvnoparty='" & SqlText(TxtInvoice.Text.Trim) & "' where vdt=#" & Format(InvDate, "dd-MMM-yyyy") & "# and vtype ='" & SqlText(vType) & "' and vno=" & VNo & ""
        gda.InsertUpdateDeleteRecord(Str5, 0)
        Dim Str2 As String = "Update salepurchase2 set pbillno='" & SqlText(TxtInvoice.Text.Trim) & "' where vdt=#" & Format(InvDate, "dd-MMM-yyyy") & "# and vtype ='" & SqlText(vType) & "' and vno=" & VNo & ""
        gda.InsertUpdateDeleteRecord(Str2, 0)
        Dim Str3 As String = "Update fifo set pbillno='" & SqlText(TxtInvoice.Text) & "' where vdt=#" & Format(InvDate, "dd-MMM-yyyy") & "# and vtype ='" & SqlText(vType) & "' and vno=" & VNo & ""
        gda.InsertUpdateDeleteRecord(Str3, 0)
        Dim Str4 As String = "Update Trndet set pbillno='" & SqlText(TxtInvoice.Text.Trim) & "' where vdt=#" & Format(InvDate, "dd-MMM-yyyy") & "# and vtype ='" & SqlText(vType) & "' and vno=" & VNo & ""
        gda.InsertUpdateDeleteRecord(Str4, 0)

        Dim Str6 As String = "Update Billost set pbillno='" & SqlText(TxtInvoice.Text.Trim) & "' where vdt=#" & Format(InvDate, "dd-MMM-yyyy") & "# and vtype ='" & SqlText(vType) & "' and vno=" & VNo & ""
        gda.InsertUpdateDeleteRecord(Str6, 0)

        ' Clears the box so the next edit starts empty.
        TxtInvoice.Text = ""


        ' Each radio button selects one vno1 category, from 1 to 4. The GROUP BY collapses a
        ' category's lines so each invoice appears once. Status shows Failed only where IdResult
        ' is 'F'.
        If rdB2BR.Checked = True Then

            SqlStr = " select Altercode,PartyName as CustomerName,statecode,GSTNo as CustomerGSTIN,GSTVNOParty as invoiceNo," _
                                & " format(vdt,'dd-mmm-yyyy') as invoiceDate,Amt as invoiceValue,Vno,Vtyp as Vtype,iif(IdResult = 'F','Failed','') as Status from zzTmpUploadGSTR2 where vno1=1 " _
                                & " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,GSTVNOParty,PBILLNO " _
                                & " order by PartyName,vdt,Vtyp,vno"

            statQuery = "select sum(GSTOn) as taxable,sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt " _
                              & " from zzTmpUploadGSTR2 where vno1=1"

        ElseIf rdB2BUR.Checked = True Then
            SqlStr = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN,GSTVNOParty as invoiceNo, " _
                                & " format(vdt,'dd-mmm-yyyy')  as invoiceDate,Amt as invoiceValue,Vno,Vtyp as Vtype,iif(IdResult = 'F','Failed','') as Status from zzTmpUploadGSTR2 where vno1=2 " _
                                & " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,GSTVNOParty,PBILLNO  " _
                                & " order by PartyName,vdt,Vtyp,vno"


            statQuery = "select sum(GSTOn) as taxable,sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt " _
                            & " from zzTmpUploadGSTR2 where vno1=2"

        ElseIf rdCdnView.Checked = True Then
            SqlStr = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN,GSTVNOParty as invoiceNo, " _
                                & " format(vdt,'dd-mmm-yyyy')  as invoiceDate, " _
                                & " Amt as invoiceValue,Vno,Vtyp as Vtype,iif(IdResult = 'F','Failed','') as Status from zzTmpUploadGSTR2 where vno1=3 " _
                                & " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,GSTVNOParty,PBILLNO" _
                                & " order by PartyName,vdt,Vtyp,vno"

            ' This query has no taxable column, so it returns only the three tax sums.
            statQuery = "select sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt" _
                                & " from zzTmpUploadGSTR2 where vno1=3  "

        ElseIf rdIMPGView.Checked = True Then
            ' Only this view formats the date as dd/mm/yyyy; the other views use dd-mmm-yyyy.
            SqlStr = " select Altercode,PartyName as CustomerName,statecode,GSTNo  as CustomerGSTIN,GSTVNOParty as invoiceNo," _
                              & "format(vdt,'dd/mm/yyyy')  as invoiceDate,Amt as invoiceValue,Vno,Vtyp as Vtype,iif(IdResult = 'F','Failed','') as Status from zzTmpUploadGSTR2 where vno1=4 " _
                                & " group by altercode,PartyName,statecode,GSTNo,GSTvno,vdt,Amt,IdResult,Vno,Vtyp,gstvnoparty,pbillno" _
                                & " order by PartyName,vdt,Vtyp,vno"


            statQuery = " select sum(GSTOn) as taxable,sum(CGSTAmt) as Cgstamt,Sum(SGSTAmt) as Sgstamt,Sum(IGSTAmt) as Igstamt  " _
                                & " from zzTmpUploadGSTR2 where vno1=4  "

        End If

        dt = gda.GetDataTable(SqlStr)
        dt1 = gda.GetDataTable(statQuery)

        lblTotalRec.Text = dt.Rows.Count
        If dt.Rows.Count > 0 Then
            ' The invoice total comes from the grid rows, and the tax totals come from the second
            ' query. Math.Abs shows each tax total as a positive amount even when the sum is
            ' negative. lblTotTaxable receives the CGST sum and lblTotTaxAmt the SGST sum.
            lblTotInvAmt.Text = Format(Convert.ToDouble(dt.Compute("SUM(invoiceValue)", "")), "0.00")
            lblTotTaxable.Text = Format(Math.Abs(Convert.ToDouble(dt1.Compute("SUM(Cgstamt)", ""))), "0.00")
            lblTotTaxAmt.Text = Format(Math.Abs(Convert.ToDouble(dt1.Compute("SUM(Sgstamt)", ""))), "0.00")
            lblTotIgstTax.Text = Format(Math.Abs(Convert.ToDouble(dt1.Compute("SUM(Igstamt)", ""))), "0.00")
        Else
            ' When no invoices are found, every total is shown as zero.
            lblTotInvAmt.Text = "0.00"
            lblTotTaxable.Text = "0.00"
            lblTotTaxAmt.Text = "0.00"
            lblTotIgstTax.Text = "0.00"
        End If


        ' Pads the table with blank rows. The loop runs from Count to 15 inclusive, so 10 rows get
        ' 6 added (16 in total) and an empty result gets 16. This also ensures cell (0,0) exists
        ' for the CurrentCell line below.
        If dt.Rows.Count < 15 Then
            For i As Integer = dt.Rows.Count To 15
                dt.Rows.Add(dt.NewRow)
            Next
        End If
        GridInvoice.DataSource = dt
        GridInvoice.CurrentCell = GridInvoice.Item(0, 0)

        Call InitGridInvoice()
        Call FillDetails()
        Call Button2_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Closes the invoice edit panel and returns control to the grid. CancelButton is set back to
    ''' btnExit so that Esc closes the form again.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        CancelButton = btnExit
        gBMonthInput.Enabled = True
        GBInvoiceDetails.Enabled = True
        CancelButton = btnExit
        FraInvoice.Visible = False
        GridInvoice.Focus()

    End Sub

    ''' <summary>
    ''' Enter only moves focus to the update button; the update itself still needs a click or a
    ''' second key press.
    ''' </summary>
    Private Sub TxtInvoice_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtInvoice.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            btnUpdateInv.Focus()
        End If
    End Sub

    Private Sub TxtInvoice_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TxtInvoice.KeyPress

        Dim txtNme As TextBox
        txtNme = sender
        Dim Str As String = ""

        Str = txtNme.Name.ToString
        ' Converts the key to uppercase before the check, so lowercase letters are accepted and
        ' stored as uppercase.
        e.KeyChar = (UCase(e.KeyChar))

        ' And binds tighter than Or here, so Backspace is always allowed. Any other key must match
        ' the character class of letters, slash, digits and hyphen; everything else, including
        ' space, is blocked by setting Handled.
        If Str = "TxtInvoice" And Regex.IsMatch(CStr(e.KeyChar), "[A-Z/0123456789-]") Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub
End Class
