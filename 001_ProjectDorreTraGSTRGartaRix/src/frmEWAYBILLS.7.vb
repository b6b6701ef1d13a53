' Fills and drives the e-way bill settings panel of the invoice form. It loads fixed code lists
' and the state list into combo boxes, prefills sender details from the first row of the control
' table, and estimates transport distance by asking the Google Maps directions service for a route
' between two PIN codes. InitGroupEwaySettings binds the lists, and the supply type chosen there
' decides which sub-type list BindSubType shows. BindEwaySettings then selects the state by code,
' which only matches once BindStateName has bound the list. Key handlers move focus on Enter, Up
' and Down, filter numeric boxes and look up the transporter by code.
Imports System.IO
Imports System.Text
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Threading
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

    Private mFoundRow As Integer
    Private mFindText As String

    ''' <summary>
    ''' Enter is turned into a Tab keystroke so focus moves to the next control in tab order.
    ''' </summary>
    Private Sub cmbHSN_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbHSN.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' The supply type must be set before BindSubType runs, because that method reads
    ''' cmbSupplyType's selected value.
    ''' </summary>
    Private Sub InitGroupEwaySettings()
        With gbEwaySettings
            .Width = 869
            .Height = 293
            .Location = New Point(76, 30)
        End With


        Dim SupplyType As New Dictionary(Of String, String)()

        SupplyType.Add("I", "Inward")
        SupplyType.Add("O", "Outward")
        cmbSupplyType.DataSource = New BindingSource(SupplyType, Nothing)
        cmbSupplyType.DisplayMember = "Value"
        cmbSupplyType.ValueMember = "Key"
        ' Inward is added first and sits at index 0, so a checked rdInward picks "I" and anything
        ' else picks "O".
        cmbSupplyType.SelectedIndex = IIf(rdInward.Checked = True, 0, 1)

        BindSubType()
        BindDocType()
        BindTransMode()
        BindStateName()

    End Sub

    Private Sub BindEwaySettings()
        Dim strsql As String = ""
        Dim mydata As New DataTable


        Try
            ' Only the first control row is read; with no rows, none of the fields, the date or
            ' the distance are touched.
            mydata = gda.GetDataTable("select * from control")
            If mydata.Rows.Count <> 0 Then
                txtPartyName.Text = mydata.Rows(0).Item("Compname1").ToString
                txtPin.Text = mydata.Rows(0).Item("Pin").ToString
                txtGSTIN.Text = mydata.Rows(0).Item("GSTNo").ToString
                txtAddress1.Text = mydata.Rows(0).Item("Address").ToString
                txtAddress2.Text = mydata.Rows(0).Item("Address1").ToString
                txtPlace.Text = mydata.Rows(0).Item("City").ToString
                dtpTransDate.Value = Now
                ' The stored code is matched against cmbState's AlterCode values, so the state
                ' list must already be bound; an empty code leaves the current selection.
                If mydata.Rows(0).Item("StateCode").ToString <> "" Then
                    cmbState.SelectedValue = mydata.Rows(0).Item("StateCode").ToString
                End If

                ' The distance runs from the company's PIN to the PIN of the first tagged invoice's party.
                Dim lToPin As String = ""
                ' The loop stops at the first row whose Tag cell is True; if no row is tagged, or
                ' that account has no acmextra row, the destination PIN stays empty.
                For i As Integer = 0 To GridInv.RowCount - 1
                    If GridInv.Item("Tag", i).Value = True Then
                        Dim lPins As DataTable = RunSql("select PIN from acmextra where code = @p0", GridInv.Item("acno", i).Value)
                        If lPins.Rows.Count > 0 Then lToPin = lPins.Rows(0)("PIN").ToString
                        Exit For
                    End If
                Next
                ' The service gives metres and 0 means no route, so 152600 shows as 152.6 in the
                ' distance box.
                Dim result As Integer = getDistance(txtPin.Text.Trim, lToPin)
                If result <> 0 Then
                    txtDistance.Text = Math.Round(result / 1000, 2)
                Else
                    MessageBox.Show("Unable to find Distance.", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Something went wrong ! " & ex.Message, "DorreTra", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the distance in metres of the first leg of the first route, or 0 when that value is
    ''' absent or not readable as an integer.
    ''' </summary>
    Function getDistance(origin As String, destination As String) As Integer

        ' Blocks the calling thread, here the form's UI thread, for one second before each
        ' request.
        Thread.Sleep(1000) 'landline restricted url and sometime unwanted http errors happens
        Dim json As String
        Dim dist As Integer = 0

        Dim url As String = "http://maps.googleapis.com/maps/api/directions/json?origin=" & origin & "&destination=" & destination & "&sensor=false"
        json = fileGetContents(url)
        ' If the download failed, the fallback text from fileGetContents is not JSON, so Parse
        ' throws here, outside the Try, and the caller's handler reports it.
        Dim googleFirst As JObject = JObject.Parse(json)

        Try
            ' A missing path yields Nothing, the conversion then throws, and the Catch turns that
            ' into the 0 result.
            dist = CType(googleFirst.SelectToken("routes[0].legs[0].distance.value"), Integer)
            Return dist
        Catch
            Return dist
        End Try

    End Function

    ''' <summary>
    ''' A name containing "http:" in any letter case is downloaded with WebClient, and any other
    ''' name is read as a local file. Every exception is caught and replaced by a fixed message
    ''' text, which callers receive instead of an exception.
    ''' </summary>
    Protected Function fileGetContents(ByVal fileName As String) As String
        Dim sContents As String = String.Empty
        Dim strLine As String = String.Empty

        Try

            If fileName.ToLower().IndexOf("http:") > -1 Then
                Dim wc As New System.Net.WebClient()
                Dim response As Byte() = wc.DownloadData(fileName)

                ' The downloaded bytes are decoded as ASCII.
                sContents = System.Text.Encoding.ASCII.GetString(response)
            Else
                Dim sr As StreamReader = New StreamReader(fileName)
                sContents = sr.ReadToEnd()
                sr.Close()
            End If
        Catch
            sContents = "unable to connect to server "
        End Try
        Return sContents
    End Function

    ''' <summary>
    ''' The same key means different things per direction, for example "2" is Export for O but
    ''' Import for I, so a sub-type key only makes sense together with the supply type. Any other
    ''' supply value leaves the existing list and selection unchanged.
    ''' </summary>
    Private Sub BindSubType()
        Dim SubType As New Dictionary(Of String, String)()

        If cmbSupplyType.SelectedValue.ToString = "O" Then
            SubType.Add("1", "Supply")
            SubType.Add("2", "Export")
            SubType.Add("3", "Job work")
            SubType.Add("4", "SKD/CKD")
            SubType.Add("5", "Recipient Not Known")
            SubType.Add("6", "For Own Use")
            SubType.Add("7", "Exhibition or Fairs")
            SubType.Add("8", "Lines Sales")
            SubType.Add("9", "Others")
        ElseIf cmbSupplyType.SelectedValue.ToString = "I" Then
            SubType.Add("1", "Supply")
            SubType.Add("2", "Import")
            SubType.Add("3", "SKD/CKD")
            SubType.Add("4", "Job work Returns")
            SubType.Add("5", "Sales Return")
            SubType.Add("6", "Exhibition or Fairs")
            SubType.Add("7", "For Own Use")
            SubType.Add("8", "Others")
        End If
        If SubType.Count > 0 Then
            cmbSubType.DataSource = New BindingSource(SubType, Nothing)
            cmbSubType.DisplayMember = "Value"
            cmbSubType.ValueMember = "Key"
            cmbSubType.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Six entries are always added, so the count test passes and Tax Invoice, key "1", is
    ''' preselected.
    ''' </summary>
    Private Sub BindDocType()
        Dim DocType As New Dictionary(Of String, String)()
        DocType.Add("1", "Tax Invoice")
        DocType.Add("2", "Bill of Supply")
        DocType.Add("3", "Bill of Entry")
        DocType.Add("4", "Challan")
        DocType.Add("5", "Credit Note")
        DocType.Add("6", "Others")
        If DocType.Count > 0 Then
            cmbDocType.DataSource = New BindingSource(DocType, Nothing)
            cmbDocType.DisplayMember = "Value"
            cmbDocType.ValueMember = "Key"
            cmbDocType.SelectedIndex = 0
        End If
    End Sub

    Private Sub BindTransMode()
        Dim transMode As New Dictionary(Of String, String)()
        transMode.Add("1", "Road")
        transMode.Add("2", "Air")
        transMode.Add("3", "Rail")
        transMode.Add("4", "Ship")
        If transMode.Count > 0 Then
            cmbTransMode.DataSource = New BindingSource(transMode, Nothing)
            cmbTransMode.DisplayMember = "Value"
            cmbTransMode.ValueMember = "Key"
            cmbTransMode.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' AlterCode is the value that BindEwaySettings matches against the control table's StateCode.
    ''' With no rows, any earlier binding stays, and errors are shown without being rethrown.
    ''' </summary>
    Private Sub BindStateName()

        Dim strsql As String = ""
        Dim mydata As New DataTable

        Try
            mydata = gda.GetDataTable("select Name,AlterCode from state order by Name")
            If mydata.Rows.Count <> 0 Then
                cmbState.ValueMember = "AlterCode"
                cmbState.DisplayMember = "Name"
                cmbState.DataSource = mydata
                cmbState.SelectedIndex = 0
            End If
        Catch ex As Exception
            MessageBox.Show("Something went wrong ! " & ex.Message, "DorreTra", MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' Also called with Nothing arguments from the Escape handler; neither argument is read.
    ''' </summary>
    Private Sub btnSettingsExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettingsExit.Click
        gbEwaySettings.Visible = False
        gBMonthInput.Enabled = True
        btnUpload.Enabled = True
        GridInv.Columns("Tag").ReadOnly = False
    End Sub

    Private Sub gbEwaySettings_KeyDown(sender As Object, e As KeyEventArgs) Handles gbEwaySettings.KeyDown
        If e.KeyCode = Keys.Escape Then
            btnSettingsExit_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Selecting all text on focus lets typing replace the previous value.
    ''' </summary>
    Private Sub txtPartyName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPartyName.GotFocus, txtPin.GotFocus, txtAddress1.GotFocus, txtAddress2.GotFocus, txtPlace.GotFocus, txtDistance.GotFocus, txtTransCode.GotFocus
        Dim c As TextBox
        c = CType(sender, TextBox)
        Dim txtname As String = c.Name.ToString
        c.SelectAll()
    End Sub

    Private Sub txtTransCode_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGSTIN.KeyDown, txtPartyName.KeyDown, txtPin.KeyDown, txtAddress1.KeyDown, txtAddress2.KeyDown, txtPlace.KeyDown, txtDistance.KeyDown, txtTransName.KeyDown, txtTransId.KeyDown, txtTransDocNo.KeyDown, txtVehicleNo.KeyDown, txtTransCode.KeyDown
        Dim c As TextBox
        c = CType(sender, TextBox)
        Dim txtname As String = c.Name.ToString

        ' Enter in txtTransCode acts on its code; Enter in any other listed box moves on. The "00"
        ' test must stay ahead of the <> "00" branch.
        If e.KeyCode = Keys.Enter AndAlso txtname = "txtTransCode" AndAlso txtTransCode.Text.Trim = "00" Then
            ClearForm("TM")
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.Enter AndAlso txtname = "txtTransCode" AndAlso txtTransCode.Text.Trim = "" Then
            ' mTransCode is reset before the dialog opens, so if it is still 0 afterwards, nothing
            ' was picked.
            mTransCode = 0
            txtTransName.Text = ""
            frmMasterSearch.mSlcd = "TM"
            frmMasterSearch.ShowDialog()
            If mTransCode = 0 Then
                ClearForm("TM")
            Else
                txtTransCode.Focus()
            End If
        ElseIf e.KeyCode = Keys.Enter AndAlso txtname = "txtTransCode" AndAlso txtTransCode.Text.Trim <> "00" Then
            ' Any other non-blank code is passed to FillMasterDetails under the "TM" kind.
            FillMasterDetails("TM", txtTransCode.Text.Trim)
        ElseIf e.KeyCode = Keys.Up Then
            SendKeys.Send("+{TAB}")
        ElseIf e.KeyCode = Keys.Down Or (e.KeyCode = Keys.Enter And txtname <> "txtTransCode") Then
            SendKeys.Send("{tab}")
        End If
    End Sub

    Private Sub cmbSupplyType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbSupplyType.KeyDown, cmbDocType.KeyDown, cmbSubType.KeyDown, dtpTransDate.KeyDown, cmbState.KeyDown, cmbTransMode.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{tab}")
        End If
    End Sub

    Private Sub cmbSupplyType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSupplyType.SelectedIndexChanged
        ' Rebinds the sub-types on each change of direction; a negative index, as while the list
        ' has no selection, is ignored.
        If cmbSupplyType.SelectedIndex >= 0 Then
            BindSubType()
        End If
    End Sub

    Private Sub txtPin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPin.KeyPress, txtDistance.KeyPress, txtTransDocNo.KeyPress
        Dim c As TextBox
        c = CType(sender, TextBox)
        Dim txtname As String = c.Name.ToString
        ' Digits only are allowed in the PIN and document number boxes, and digits and dots in the
        ' distance box. Enter (13) and Backspace (8) pass in all three boxes.
        If (txtname = "txtTransDocNo") And Regex.IsMatch(e.KeyChar, "^[0-9]*$") Or (txtname = "txtPin" And Regex.IsMatch(e.KeyChar, "^[0-9]*$")) Or (txtname = "txtDistance" And Regex.IsMatch(e.KeyChar, "^[0-9.]*$")) Or (e.KeyChar = Chr(13)) Or (e.KeyChar = Chr(8)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

        ' Rejects a second dot once the distance text already holds one, so typing a dot after
        ' 12.5 leaves 12.5.
        If (txtname = "txtDistance" And e.KeyChar = Chr(46)) AndAlso (TryCast(sender, TextBox).Text.IndexOf(Chr(46)) > -1) Then
            e.Handled = True
        End If

    End Sub

    Private Sub btnCreateExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateExcel.Click
        btnCreateExcel.Cursor = Windows.Forms.Cursors.WaitCursor
        ' Export runs only when the cell at column 1 of the first row holds a value other than DBNull.
        If IsDBNull(GridInv.Item(1, 0).Value) = False Then
            ' The message stays up for exactly the span of ExcelRep, while the button shows the
            ' wait cursor.
            ShowHideMessage(True, "Generating Data Please wait...")
            ExcelRep()
            ShowHideMessage(False, "Generating Data Please wait...")
        End If
        btnCreateExcel.Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnFormat2_Click(sender As Object, e As EventArgs) Handles btnFormat2.Click

    End Sub

    Private Sub btnFormat3_Click(sender As Object, e As EventArgs) Handles btnFormat3.Click

    End Sub
End Class
