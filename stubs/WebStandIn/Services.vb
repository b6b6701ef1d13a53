' Web stand-in: the GST return service, the e-way bill service, directions (a plain stand-in for a routing service) and the internet check, as the proxy answers them.
Public Class Services

    ' Per kind of upload: Save path, GetData path, list key of the body, number field of an invoice, fields each line must
    ' fill, and "field:flag=value" for a GSTIN that must be filled when the flag has that value.
    Private Shared ReadOnly Kinds As String()() = {
        New String() {"GSTR1SalesInvoice", "SalesInvoice", "salesinvoicelist", "invoiceno", "invoiceno,invoicedate,invoicevalue,processgstin", "customergstin:invtype=R"},
        New String() {"GSTR1SalesCDN", "SalesCDN", "salescdnlist", "reviseddcnoteno", "reviseddcnoteno,reviseddcnotedate,originalinvno,originalinvdate,processgstin", "gstin:typeofinvoice=B2B"},
        New String() {"GSTR1SalesExportInvoice", "ExportSalesInvoice", "exportinvlist", "invoiceno", "invoiceno,invoicedate,invoicevalue,processgstin", ""},
        New String() {"GSTR2PurchaseInvoice", "PurchaseInvoice", "purchaseinvoicelist", "invoiceno", "invoiceno,invoicedate,totalinvoicevalue,processgstin", "suppliergstin:gstininvoicetype=R"},
        New String() {"GSTR2PurchaseCDN", "PurchaseCDN", "purchasecdnlist", "reviseddcnoteno", "reviseddcnoteno,reviseddcnotedate,originalinvno,originalinvdate,processgstin", ""}}

    ' First two digits of a PIN code (its postal region) and the latitude and longitude of the region's main town.
    Private Const RegionTowns As String =
        "11 28.61 77.21|12 28.46 77.03|13 29.69 76.99|14 30.90 75.85|15 30.21 74.95|16 30.73 76.78|17 31.10 77.17|18 32.73 74.86|" &
        "19 34.08 74.80|20 26.78 79.02|21 25.43 81.85|22 26.85 80.95|23 25.15 82.57|24 28.37 79.43|25 28.98 77.71|26 29.22 79.51|" &
        "27 26.76 83.37|28 27.18 78.01|30 26.91 75.79|31 24.58 73.71|32 25.18 75.83|33 28.02 73.31|34 26.24 73.02|36 22.30 70.80|" &
        "37 23.24 69.67|38 23.02 72.57|39 21.17 72.83|40 19.08 72.88|41 18.52 73.86|42 20.00 73.79|43 19.88 75.34|44 21.15 79.09|" &
        "45 22.72 75.86|46 23.26 77.41|47 26.22 78.18|48 23.18 79.99|49 21.25 81.63|50 17.39 78.49|51 15.83 78.04|52 16.51 80.65|" &
        "53 17.69 83.22|56 12.97 77.59|57 12.30 76.64|58 15.36 75.12|59 15.85 74.50|60 13.08 80.27|61 10.79 78.90|62 9.93 78.12|" &
        "63 11.66 78.15|64 11.02 76.96|67 11.26 75.78|68 9.98 76.28|69 8.52 76.94|70 22.57 88.36|71 22.90 88.10|72 22.42 87.32|" &
        "73 26.72 88.43|74 23.40 88.50|75 20.30 85.82|76 19.31 84.79|77 22.26 84.85|78 26.14 91.74|79 25.57 91.88|80 25.59 85.14|" &
        "81 25.24 86.97|82 24.80 85.00|83 23.34 85.31|84 26.12 85.39|85 25.78 87.47"

    Private ReadOnly mFile As String
    Private ReadOnly mJson As New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}
    ' "transid": the last transid, "ewaybill": the last e-way bill number, "trans": transid -> {"kind": list key,
    ' "invoices": [{"no", "error" (empty when valid), "lines"}]}.
    Private ReadOnly mState As Dictionary(Of String, Object)

    Public Sub New(dataDir As String)
        If dataDir IsNot Nothing Then mFile = Path.Combine(dataDir, "webstandin.json")
        If mFile IsNot Nothing AndAlso File.Exists(mFile) Then
            mState = mJson.Deserialize(Of Dictionary(Of String, Object))(File.ReadAllText(mFile))
        Else
            mState = New Dictionary(Of String, Object) From {{"transid", 0}, {"ewaybill", 100000000000L}, {"trans", New Dictionary(Of String, Object)}}
        End If
    End Sub

    ' The body to answer with; status is set where it is not 200 OK.
    Public Function Answer(method As String, url As Uri, headers As Dictionary(Of String, String), body As String, ByRef status As Integer) As String
        Dim query As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each pair In url.Query.TrimStart("?"c).Split("&"c)
            Dim kv = pair.Split({"="c}, 2)
            If kv(0) <> "" Then query(Uri.UnescapeDataString(kv(0))) = If(kv.Length > 1, Uri.UnescapeDataString(kv(1)), "")
        Next
        SyncLock mState
            Select Case url.Host.ToLowerInvariant()
                Case "api.karvygst.com", "api2.karvygst.com"
                    Return Gst(method, url.AbsolutePath.Trim("/"c).Split("/"c), query, headers, body, status)
                Case "maps.googleapis.com"
                    If url.AbsolutePath <> "/maps/api/directions/json" Then Return Fail(status, 404, "No such service")
                    ' Only origin and destination are read. The Google Directions API also
                    ' requires a key parameter and answers REQUEST_DENIED without one, but this
                    ' stub ignores the key, the travel mode, waypoints and every other option.
                    Return Directions(Text(query, "origin"), Text(query, "destination"))
                Case "www.google.com", "google.com"
                    ' Any path on these hosts gets this empty page, whatever the method.
                    Return "<html></html>"
                Case Else
                    ' The e-way bill service is at whatever address the registration stored.
                    Return EWayBills(method, headers, body, status)
            End Select
        End SyncLock
    End Function

    Private Function Gst(method As String, path As String(), query As Dictionary(Of String, Object), headers As Dictionary(Of String, String), body As String, ByRef status As Integer) As String
        If Not headers.ContainsKey("emailid") OrElse Not headers.ContainsKey("password") OrElse headers("emailid") = "" OrElse headers("password") = "" Then
            Return Fail(status, 401, "Invalid emailid or password")
        End If
        If path.Length <> 2 Then Return Fail(status, 404, "No such service")
        If method <> If(path(0) = "GetData", "GET", "POST") Then Return Fail(status, 405, "Method not allowed")
        If path(0) = "Delete" Then Return Delete(query, body, status)
        Dim kind = Kinds.FirstOrDefault(Function(k) (path(0) = "Save" AndAlso k(0) = path(1)) OrElse (path(0) = "GetData" AndAlso k(1) = path(1)))
        If kind Is Nothing Then Return Fail(status, 404, "No such service")
        If path(0) = "Save" Then Return Save(kind, body, status)
        Return Listed(kind, query, status)
    End Function

    ' Stores the lines under a new transid, each invoice (its lines share one number) checked as the service checks it.
    Private Function Save(kind As String(), body As String, ByRef status As Integer) As String
        Dim lines = ListIn(body, kind(2))
        If lines Is Nothing OrElse lines.Cast(Of Object).Any(Function(l) TypeOf l IsNot IDictionary(Of String, Object)) Then
            Return Fail(status, 400, "The body must be {""" & kind(2) & """: [invoice lines]}")
        End If
        Dim invoices As New List(Of Object), byNo As New Dictionary(Of String, Dictionary(Of String, Object))
        For Each raw As IDictionary(Of String, Object) In lines
            Dim line As New Dictionary(Of String, Object)(raw, StringComparer.OrdinalIgnoreCase)
            Dim no = Text(line, kind(3))
            If Not byNo.ContainsKey(no) Then
                byNo(no) = New Dictionary(Of String, Object) From {{"no", no}, {"error", ""}, {"lines", New List(Of Object)}}
                invoices.Add(byNo(no))
            End If
            Dim invoice = byNo(no)
            invoice("lines").Add(line)
            For Each e In Check(line, kind)
                If Not CStr(invoice("error")).Contains(e) Then invoice("error") = If(CStr(invoice("error")) = "", e, invoice("error") & "; " & e)
            Next
        Next
        Dim transid = CInt(mState("transid")) + 1
        mState("transid") = transid
        DirectCast(mState("trans"), Dictionary(Of String, Object))(transid.ToString()) = New Dictionary(Of String, Object) From {{"kind", kind(2)}, {"invoices", invoices}}
        Persist()
        Return mJson.Serialize(New Dictionary(Of String, Object) From {{"transid", transid}})
    End Function

    Private Shared Function Check(line As Dictionary(Of String, Object), kind As String()) As List(Of String)
        Dim errors As New List(Of String)
        For Each field In kind(4).Split(","c)
            If Text(line, field) = "" Then errors.Add(field & " is missing")
        Next
        Dim rule = kind(5).Split(":"c, "="c)
        If rule.Length = 3 AndAlso Text(line, rule(1)) = rule(2) AndAlso Text(line, rule(0)) = "" Then errors.Add(rule(0) & " is missing")
        For Each field In line.Keys
            Dim value = Text(line, field), name = field.ToLowerInvariant()
            If value = "" Then Continue For
            If name.EndsWith("gstin") AndAlso Not IsGstin(value) Then errors.Add(field & " is not a valid GSTIN")
            If name.EndsWith("date") AndAlso Not IsDate(value) Then errors.Add(field & " is not a dd/mm/yyyy date")
            If (name.EndsWith("value") OrElse name.EndsWith("rate") OrElse name.EndsWith("amount") OrElse name = "quantity") AndAlso Not IsNumber(value) Then errors.Add(field & " is not a number")
        Next
        Return errors
    End Function

    ' The valid or the invalid invoices of a transid: {"table": [{number field, "validationerror"}]}.
    Private Function Listed(kind As String(), query As Dictionary(Of String, Object), ByRef status As Integer) As String
        Dim invoices = InvoicesOf(query, kind(2))
        If invoices Is Nothing Then Return Fail(status, 404, "No " & kind(1) & " upload with transid " & Text(query, "transid"))
        Dim valid = Text(query, "type").ToLowerInvariant()
        If valid <> "valid" AndAlso valid <> "invalid" Then Return Fail(status, 400, "type must be valid or Invalid")
        Dim table = From i As Dictionary(Of String, Object) In invoices Where (CStr(i("error")) = "") = (valid = "valid")
                    Select New Dictionary(Of String, Object) From {{kind(3), i("no")}, {"validationerror", i("error")}}
        Return mJson.Serialize(New Dictionary(Of String, Object) From {{"table", table.ToList()}})
    End Function

    ' Removes the listed valid (or invalid) invoices from a transid: {"Result": [{"Deleted_Invc_Count": n}]}.
    Private Function Delete(query As Dictionary(Of String, Object), body As String, ByRef status As Integer) As String
        Dim invoices = InvoicesOf(query, Nothing)
        If invoices Is Nothing Then Return Fail(status, 404, "No upload with transid " & Text(query, "transid"))
        Dim valid = Text(query, "type").ToLowerInvariant()
        If valid <> "valid" AndAlso valid <> "invalid" Then Return Fail(status, 400, "type must be valid or Invalid")
        Dim numbers = If(ListIn(body, "invclist"), ListIn(body, "cdnlist"))
        If numbers Is Nothing Then Return Fail(status, 400, "The body must be {""invclist"": [numbers]} or {""cdnlist"": [numbers]}")
        Dim gone = invoices.Cast(Of Dictionary(Of String, Object)).Where(Function(i) (CStr(i("error")) = "") = (valid = "valid") AndAlso
                        numbers.Cast(Of Object).Any(Function(n) Convert.ToString(n, CultureInfo.InvariantCulture) = CStr(i("no")))).ToList()
        For Each i In gone
            invoices.Remove(i)
        Next
        Persist()
        Return mJson.Serialize(New Dictionary(Of String, Object) From {{"Result", {New Dictionary(Of String, Object) From {{"Deleted_Invc_Count", gone.Count}}}}})
    End Function

    ' Answers one object per invoice: recordNumber, success, referenceNumber ("<e-way bill no>|<date>|<invoice no>"), message.
    Private Function EWayBills(method As String, headers As Dictionary(Of String, String), body As String, ByRef status As Integer) As String
        If method <> "POST" Then Return Fail(status, 405, "Method not allowed")
        If Not headers.ContainsKey("key") OrElse headers("key") = "" Then Return Fail(status, 401, "The key header is required")
        Dim invoices = ListIn(body, "invoices")
        If invoices Is Nothing OrElse invoices.Cast(Of Object).Any(Function(i) TypeOf i IsNot IDictionary(Of String, Object)) Then
            Return Fail(status, 400, "The body must be {""gstin"": ..., ""invoices"": [...]}")
        End If
        If Not IsGstin(Text(mJson.Deserialize(Of Dictionary(Of String, Object))(body), "gstin")) Then Return Fail(status, 400, "gstin is not a valid GSTIN")
        Dim answers As New List(Of Object)
        For n = 0 To invoices.Count - 1
            Dim invoice As New Dictionary(Of String, Object)(DirectCast(invoices(n), IDictionary(Of String, Object)), StringComparer.OrdinalIgnoreCase)
            Dim items = If(invoice.ContainsKey("items"), TryCast(invoice("items"), IList), Nothing)
            Dim errors As New List(Of String)
            If Text(invoice, "inum") = "" Then errors.Add("Document number is missing")
            If Not IsDate(Text(invoice, "idt")) Then errors.Add("Document date is not a dd/mm/yyyy date")
            If Val(Text(invoice, "c_state")) = 0 Then errors.Add("Consignee state is missing")
            If Not Regex.IsMatch(Text(invoice, "c_pin_code"), "^[1-9][0-9]{5}$") Then errors.Add("Consignee PIN code is missing or not valid")
            If items Is Nothing OrElse items.Count = 0 Then
                errors.Add("No items")
            ElseIf items.Cast(Of Object).Any(Function(i) TypeOf i IsNot IDictionary(Of String, Object) OrElse Text(i, "hsn_sac") = "") Then
                errors.Add("An item has no HSN code")
            End If
            Dim reference = "|"
            If errors.Count = 0 Then
                mState("ewaybill") = CLng(mState("ewaybill")) + 1
                reference = mState("ewaybill").ToString() & "|" & Date.Now.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
            End If
            answers.Add(New Dictionary(Of String, Object) From {{"recordNumber", n + 1}, {"success", errors.Count = 0},
                        {"referenceNumber", reference & "|" & Text(invoice, "inum")}, {"message", String.Join("; ", errors)}})
        Next
        Persist()
        Return mJson.Serialize(answers)
    End Function

    ' {"routes": [{"legs": [{"distance": {"value": metres}}]}]}, no routes for a PIN code of no known region. The metres are
    ' the straight line between the two regions' main towns times 1.3 for the roads, plus 400 m a step between the PIN
    ' codes' last four digits (at most 60 km) within and around the towns.
    Private Function Directions(origin As String, destination As String) As String
        Dim a = Place(origin), b = Place(destination)
        Dim routes As New List(Of Object)
        If a IsNot Nothing AndAlso b IsNot Nothing Then
            Dim h = Math.Sin((b(0) - a(0)) / 2) ^ 2 + Math.Cos(a(0)) * Math.Cos(b(0)) * Math.Sin((b(1) - a(1)) / 2) ^ 2
            Dim metres = CInt(1.3 * 2 * 6371000 * Math.Asin(Math.Sqrt(h)) + Math.Min(60000, 400 * Math.Abs(CInt(origin) Mod 10000 - CInt(destination) Mod 10000)))
            ' Each leg here carries only distance.value. The Google Directions API also gives the
            ' distance text, the duration, the start and end addresses and the steps, and each
            ' route has a summary and bounds.
            Dim distance As New Dictionary(Of String, Object) From {{"distance", New Dictionary(Of String, Object) From {{"value", metres}}}}
            routes.Add(New Dictionary(Of String, Object) From {{"legs", {distance}}})
        End If
        Return mJson.Serialize(New Dictionary(Of String, Object) From {{"routes", routes}, {"status", If(routes.Count = 0, "NOT_FOUND", "OK")}})
    End Function

    ' Latitude and longitude (radians) of a PIN code's region town; Nothing for what is not a PIN code of a known region.
    Private Shared Function Place(pin As String) As Double()
        ' Only a six-digit PIN code of a region listed in RegionTowns is accepted. The Google
        ' Directions API geocodes any address or place name, so a town name or full address that
        ' the real service would route gives NOT_FOUND here.
        If Not Regex.IsMatch(pin, "^[1-9][0-9]{5}$") Then Return Nothing
        For Each town In RegionTowns.Split("|"c)
            Dim f = town.Split(" "c)
            If f(0) = pin.Substring(0, 2) Then Return {Double.Parse(f(1), CultureInfo.InvariantCulture) * Math.PI / 180, Double.Parse(f(2), CultureInfo.InvariantCulture) * Math.PI / 180}
        Next
        Return Nothing
    End Function

    ' The invoices stored under the query's transid (of the given list key, where one is given); Nothing when there are none.
    Private Function InvoicesOf(query As Dictionary(Of String, Object), listKey As String) As IList
        Dim trans = DirectCast(mState("trans"), IDictionary(Of String, Object))
        Dim id = Text(query, "transid")
        If Not trans.ContainsKey(id) Then Return Nothing
        Dim t = DirectCast(trans(id), IDictionary(Of String, Object))
        If listKey IsNot Nothing AndAlso CStr(t("kind")) <> listKey Then Return Nothing
        Return DirectCast(t("invoices"), IList)
    End Function

    ' The array under key in a JSON object body; Nothing when the body is no such JSON.
    Private Function ListIn(body As String, key As String) As IList
        Try
            Return TryCast(mJson.Deserialize(Of Dictionary(Of String, Object))(body)(key), IList)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub Persist()
        If mFile IsNot Nothing Then File.WriteAllText(mFile, mJson.Serialize(mState))
    End Sub

    Private Function Fail(ByRef status As Integer, code As Integer, message As String) As String
        status = code
        Return mJson.Serialize(New Dictionary(Of String, Object) From {{"message", message}})
    End Function

    Private Shared Function Text(values As IDictionary(Of String, Object), key As String) As String
        Return If(values.ContainsKey(key), Convert.ToString(values(key), CultureInfo.InvariantCulture), "").Trim()
    End Function

    Private Shared Function IsGstin(value As String) As Boolean
        Return Regex.IsMatch(value, "^[0-9]{2}[A-Z]{5}[0-9]{4}[A-Z][1-9A-Z]Z[0-9A-Z]$")
    End Function

    Private Shared Function IsDate(value As String) As Boolean
        Return Date.TryParseExact(value, "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, Nothing)
    End Function

    Private Shared Function IsNumber(value As String) As Boolean
        Return Decimal.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, Nothing)
    End Function

End Class
