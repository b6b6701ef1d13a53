' Exports the work table zzTmpUploadGSTR1 to a new, visible Excel workbook, one sheet row per
' table row, through late-bound COM. ExcelB2BorB2C and ExcelCNDN read the table with the same
' query and map fields into a fixed-size object array in their own column layout. Each passes that
' array with a header array to WriteSheet, which writes both in whole-range assignments. On an
' error each method logs the message, closes the reader, hands the Excel instance to QuitExcel and
' shows the message.
Partial Public Class frmGSTR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' F-1 for B2B and B2C: every line of zzTmpUploadGSTR1 to a new workbook in the return's
    ''' invoice layout.
    ''' </summary>
    Private Sub ExcelB2BorB2C()
        Dim rsExcel As SqlClient.SqlDataReader
        Dim xlapp As Object
        ' Holds up to 200001 rows of 40 cells. A table with more rows throws
        ' IndexOutOfRangeException in the loop and ends in the Catch.
        Dim dims(200000, 39) As Object
        Dim wb, wssheet As Object
        Dim cCol As Object
        Dim nId As Long
        Try
            Dim headers() As String = {"GSTIN/ UIN of the customer", "Name of the customer", "Invoice no", "Invoice date", "Invoice type",
                "Invoice value", "Recipient state code", "POS", "Percentage of reverse charge if applicable", "GSTIN of e-commerce operator",
                "Receipt Voucher (Advance document) number", "Receipt Voucher (Advance document) date", "Amount of advance to be adjusted",
                "Amount of advance tax to be adjusted", "Amount of advance cess to be adjusted", "Indicate whether the supply is taxable/exempt/Non-GST",
                "HSN/ SAC", "Description of product", "ERP item code (Product code)", "Quantity", "UQC", "Taxable value", "IGST rate", "IGST amount",
                "CGST rate", "CGST amount", "SGST rate", "SGST amount", "UTGST rate", "UTGST amount", "Cess amount", "Indicate if the invoice is cancelled",
                "Company GSTIN", "Branch Code", "Difference Percentage", "Transaction No", "Transaction Date", "Bussiness Name"}

            ' CreateObject starts Excel through COM, so Excel must be installed on the machine.
            xlapp = CreateObject("Excel.Application")
            wb = xlapp.Workbooks.Add
            wssheet = xlapp.Sheets(1)

            ' AL is the 38th column letter, one per header.
            cCol = "AL"
            nId = 0
            ' gstin is blank when appdt falls after vdt, and pos is the first two characters of
            ' statecode. The * brings every other column, which the loop reads by name.
            rsExcel = gda.GetRecords("select convert(varchar(10),vdt,103) as reviseddcnotedate," & _
                "case when appdt > vdt then '' else GSTNo end as gstin," & _
                "Left(statecode,2) as pos,* from zzTmpUploadGSTR1")
            Do While rsExcel.Read
                ' A leading apostrophe makes Excel keep the value as text, so GSTINs, invoice
                ' numbers and dates are not reinterpreted as numbers or dates.
                dims(nId, 0) = "'" & rsExcel("gstin")
                dims(nId, 1) = rsExcel("Partyname")
                dims(nId, 2) = "'" & rsExcel("Gstvno")
                dims(nId, 3) = "'" & rsExcel("vdt")
                ' This tests the raw GSTNo, not the blanked gstin, so a row with a GSTIN gets 'R'
                ' even when appdt is after vdt.
                dims(nId, 4) = IIf(rsExcel("GSTNo") = "", "", "R")
                dims(nId, 5) = rsExcel("Amt")
                ' Recipient state code and POS receive the same two-character pos.
                dims(nId, 6) = "'" & rsExcel("pos")
                dims(nId, 7) = "'" & rsExcel("pos")
                dims(nId, 8) = "0"
                For k As Integer = 9 To 15
                    dims(nId, k) = ""
                Next
                dims(nId, 16) = rsExcel("HSNCode")
                dims(nId, 17) = ""
                ' The ERP item code column gets a running 1-based line number: the third row read
                ' gets 3.
                dims(nId, 18) = nId + 1
                dims(nId, 19) = rsExcel("TotQty")
                dims(nId, 20) = "PAC"
                dims(nId, 21) = rsExcel("GSTOn")
                dims(nId, 22) = rsExcel("Igstper")
                dims(nId, 23) = rsExcel("IGSTAmt")
                dims(nId, 24) = rsExcel("cgstper")
                dims(nId, 25) = rsExcel("CGSTAmt")
                dims(nId, 26) = rsExcel("Sgstper")
                dims(nId, 27) = rsExcel("SGSTAmt")
                dims(nId, 28) = "0"
                dims(nId, 29) = "0"
                dims(nId, 30) = rsExcel("GSTCessAmt")
                dims(nId, 31) = "NO"
                dims(nId, 32) = rsExcel("processgstin")
                dims(nId, 33) = gBranchCode
                For k As Integer = 34 To 37
                    dims(nId, k) = ""
                Next
                nId = nId + 1
            Loop
            rsExcel.Close()

            ' Writes 38 columns, matching AL. An empty table writes nothing, but Excel still
            ' opens.
            WriteSheet(wssheet, headers, dims, nId, cCol, 38)
            ' Excel stays open for the user; only this code's references to it are dropped.
            xlapp.visible = True
            wb = Nothing
            xlapp = Nothing
        Catch ex As Exception
            CreateTextFile("GSTR1B2BorB2C.txt", ex.Message, "ErrLog")
            ' rsExcel is Nothing when the failure happened before GetRecords, hence both tests.
            If rsExcel IsNot Nothing AndAlso Not rsExcel.IsClosed Then rsExcel.Close()
            QuitExcel(xlapp)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' F-1 for notes: every line of zzTmpUploadGSTR1 to a new workbook as credit or debit note lines.
    ''' </summary>
    Private Sub ExcelCNDN()
        Dim rsExcel As SqlClient.SqlDataReader
        Dim xlapp As Object
        Dim dims(200000, 34) As Object
        Dim wb, wssheet As Object
        Dim cCol As Object
        Dim nId As Long
        Try
            Dim headers() As String = {"GSTIN/UIN", "Customer Name", "Type", "Note/Voucher No", "Note/Voucher Date", "Total Value", "Reason For Note",
                "Invoice Type", "Invoice No", "Invoice Date", "Invoice Value", "Indicate whether the supply is taxable/exempt/Non-GST", "HSN / SAC",
                "Description", "Product ID", "Quantity", "UQC", "Differential Value", "IGST Rate", "IGST Amount", "CGST Rate", "CGST Amount",
                "SGST Rate", "SGST Amount", "UTGST Rate", "UTGST Amount", "Cess Amount", "Company GSTIN", "Branch Code", "POS",
                "Indicate if the note/voucher is cancelled", "Difference Percentage", "Transaction No", "Transaction Date", "Bussiness Name"}

            xlapp = CreateObject("Excel.Application")
            wb = xlapp.Workbooks.Add
            wssheet = xlapp.Sheets(1)

            ' AI is the 35th column letter, one per header.
            cCol = "AI"
            nId = 0
            rsExcel = gda.GetRecords("select convert(varchar(10),vdt,103) as reviseddcnotedate," & _
                "case when appdt > vdt then '' else GSTNo end as gstin," & _
                "Left(statecode,2) as pos,* from zzTmpUploadGSTR1")
            Do While rsExcel.Read
                dims(nId, 0) = rsExcel("gstin")
                dims(nId, 1) = rsExcel("Partyname")
                ' Only DN becomes Debit; CN and any other type become Credit.
                dims(nId, 2) = IIf(rsExcel("vtyp") = "DN", "Debit", "Credit")
                dims(nId, 3) = "'" & rsExcel("GSTvno")
                dims(nId, 4) = "'" & rsExcel("vdt")
                dims(nId, 5) = rsExcel("Amt")
                ' The reason follows the type: DN gives "Correction in Invoice", CN gives "Change
                ' in POS", anything else gives "Sales Return". This matches the mapping in the
                ' upload query.
                dims(nId, 6) = IIf(rsExcel("vtyp") = "DN", "Correction in Invoice", IIf(rsExcel("vtyp") = "CN", "Change in POS", "Sales Return"))
                ' Uses the blanked gstin, so a note whose appdt is after vdt is listed as B2CS.
                dims(nId, 7) = IIf(rsExcel("gstin") = "", "B2CS", "B2B")
                dims(nId, 8) = rsExcel("RefGstvno")
                dims(nId, 9) = rsExcel("RefGstvdt")
                dims(nId, 10) = ""
                ' Exempt only when the IGST, CGST and SGST rates add to zero. Rates of 9, 9 and 0
                ' give Taxable.
                dims(nId, 11) = IIf(rsExcel("cgstper") + rsExcel("sgstper") + rsExcel("igstper") = 0, "Exempt", "Taxable")
                dims(nId, 12) = rsExcel("HSNCode")
                dims(nId, 13) = ""
                ' Product ID is the running 1-based line number, as in the B2B layout.
                dims(nId, 14) = nId + 1
                dims(nId, 15) = rsExcel("TotQty")
                dims(nId, 16) = "PAC"
                dims(nId, 17) = ""
                dims(nId, 18) = rsExcel("Igstper")
                dims(nId, 19) = rsExcel("IGSTAmt")
                dims(nId, 20) = rsExcel("cgstper")
                dims(nId, 21) = rsExcel("CGSTAmt")
                dims(nId, 22) = rsExcel("Sgstper")
                dims(nId, 23) = rsExcel("SGSTAmt")
                dims(nId, 24) = ""
                dims(nId, 25) = ""
                dims(nId, 26) = rsExcel("GSTCessAmt")
                dims(nId, 27) = rsExcel("processgstin")
                dims(nId, 28) = gBranchCode
                dims(nId, 29) = "'" & rsExcel("pos")
                dims(nId, 30) = "NO"
                For k As Integer = 31 To 34
                    dims(nId, k) = ""
                Next
                nId = nId + 1
            Loop
            rsExcel.Close()

            WriteSheet(wssheet, headers, dims, nId, cCol, 34)
            xlapp.visible = True
            wb = Nothing
            xlapp = Nothing
        Catch ex As Exception
            CreateTextFile("GSTR1CNDN.txt", ex.Message, "ErrLog")
            If rsExcel IsNot Nothing AndAlso Not rsExcel.IsClosed Then rsExcel.Close()
            QuitExcel(xlapp)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the bold, centred header row through column cCol and the nId rows of dims (nCols
    ''' columns) under it.
    ''' </summary>
    Private Sub WriteSheet(ByVal wssheet As Object, ByVal headers() As String, ByVal dims(,) As Object, ByVal nId As Long, ByVal cCol As String, ByVal nCols As Integer)
        ' Writes nothing when nId is 0, so an empty table leaves a blank sheet without headers.
        If nId > 0 Then
            With wssheet
                ' -4108 is Excel's xlCenter value, given as a number because the Excel objects are
                ' late-bound.
                .range("A1:" & cCol & "1").HorizontalAlignment = -4108
                .range("A1:" & cCol & "1").Font.Size = 12
                .range("A1:" & cCol & "1").Font.Bold = True
                ' A one-dimensional array fills the header row across, one element per column.
                .range("A1:" & cCol & "1").Value = headers
                ' Resize makes a block of nId+1 rows by nCols columns from A2, and Excel fills it
                ' from the top-left of dims. The extra row after the data was never filled, so it
                ' comes out blank.
                .range("A2").Resize(nId + 1, nCols).Value = dims
                ' In VB, & binds more loosely than +, so nId + 1 is added first: with nId 3 and AL
                ' this covers A1:AL4, the header plus three data rows.
                .range("A1:" & cCol & nId + 1).Font.Name = "Calibri"
                .Range("A:" & cCol).entirecolumn.autofit
            End With
        End If
    End Sub

End Class
