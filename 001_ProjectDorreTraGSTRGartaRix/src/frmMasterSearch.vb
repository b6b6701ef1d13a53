Imports System.Data.SqlClient
Public Class frmMasterSearch
    ''' <summary>
    ''' Type code the caller sets before the form loads; it picks the heading, the table queried
    ''' (acm for "CL", master for the rest) and which frmEWAYBILLS fields FillDetails fills.
    ''' </summary>
    Public mSlcd As String
    ''' <summary>
    ''' Grid row index of the current selection; Activated uses it to put the selection back when
    ''' the form regains focus.
    ''' </summary>
    Dim mCurrentRow
    ''' <summary>
    ''' Number of rows the last query returned; the grid may hold more rows than this because it is
    ''' padded with blank rows, so the selection handlers check against this count.
    ''' </summary>
    Dim mRowCount As Integer
    Sub New()
        mCurrentRow = 0
        mRowCount = 0
        InitializeComponent()
    End Sub

    Private Sub frmMasterSearch_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        txtSearch.Focus()
        ' Puts the selection back on the remembered row, column 1, after focus returns to the
        ' form.
        grdMasterDetails.CurrentCell = grdMasterDetails.Item(1, mCurrentRow)
    End Sub

    Private Sub frmMasterSearch_Load(sender As Object, e As EventArgs) Handles Me.Load
        mCurrentRow = 0
        mRowCount = 0
        txtSearch.Text = ""
        ' Sizes the grid to 20 rows before the first fill so the list area looks full even when
        ' few records match.
        grdMasterDetails.RowCount = 20
        Call FillMasterDetails(mSlcd, "")
        ' Handles pending window messages so the grid can draw before focus moves to the search
        ' box.
        Application.DoEvents()
        txtSearch.Focus()
    End Sub
    Private Sub FillMasterDetails(ByVal lType As String, Optional ByVal lSearch As String = "")
        Dim lQry As String = String.Empty
        Dim lSrchQry As String = ""
        Dim lRowCount As Integer = 0
        ' Clearing and then re-setting 20 rows gives each refill the same blank 20-row base that
        ' results overwrite from row 0.
        grdMasterDetails.Rows.Clear()
        grdMasterDetails.RowCount = 20

        Dim dtSearch As New DataTable
        Try
            If lType.ToUpper = "SM" Then
                lblHeading.Text = "-: Sales Man :-"
            ElseIf lType.ToUpper = "CL" Then
                lblHeading.Text = "-: Customer :-"
            ElseIf lType.ToUpper = "AR" Then
                lblHeading.Text = "-: Area :-"
            ElseIf lType.ToUpper = "RT" Then
                lblHeading.Text = "-: Route :-"
            ElseIf lType.ToUpper = "TM" Then
                lblHeading.Text = "-: TransPort :-"
            End If

            ' A blank search returns every named record; otherwise it matches names or alter codes
            ' that begin with the typed text, with quotes doubled, so o'ne becomes 'o''ne%'.
            If Not lSearch = "" Then
                lSrchQry = " and ( name like '" & Replace(lSearch.Trim, "'", "''") & "%' or altercode like '" & Replace(lSearch.Trim, "'", "''") & "%' )"
            End If

            ' The slcd filter uses lType as passed, while the heading checks above compare it in
            ' upper case.
            If lType.ToUpper = "CL" Then
                lQry = "select code,altercode,name from acm where slcd='" & Replace(lType, "'", "''") & "' and name<>'' " & lSrchQry
            Else
                lQry = "select code,altercode,name from master where slcd='" & Replace(lType, "'", "''") & "' and name<>'' " & lSrchQry
            End If
            dtSearch = gda.GetDataTable(lQry)
            mRowCount = dtSearch.Rows.Count
            For Each rsSearch As DataRow In dtSearch.Rows
                ' The first 20 results fill the blank rows and later ones add rows; 23 results
                ' give rows 0 to 19 plus three added rows, 23 in all.
                If lRowCount >= 20 Then grdMasterDetails.Rows.Add()

                grdMasterDetails.Item("grCode", lRowCount).Value = rsSearch("code").ToString()
                grdMasterDetails.Item("grName", lRowCount).Value = rsSearch("name").ToString
                grdMasterDetails.Item("grAltecode", lRowCount).Value = rsSearch("altercode").ToString()
                lRowCount = lRowCount + 1
            Next
            ' Each refill, including every keystroke in the search box, moves the selection back
            ' to the first row.
            grdMasterDetails.CurrentCell = grdMasterDetails.Item(1, 0)
            mCurrentRow = 0
        Catch ex As Exception
            ' Failures are passed to CreateTextFile instead of being shown, so the grid may stay
            ' blank.
            CreateTextFile("MasterSearch.txt", ex.Message, "ErrLog")
        End Try
    End Sub
    ''' <summary>
    ''' Requeries on every change, so the list follows the typed prefix.
    ''' </summary>
    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Call FillMasterDetails(mSlcd, txtSearch.Text)
    End Sub

    Private Sub btnCancle_Click(sender As Object, e As EventArgs) Handles btnCancle.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves both the grid and the search box, so the arrow keys move the grid
    ''' selection while typing; setting Handled stops the control's own arrow handling. Up on row 0
    ''' and Down on the last row do nothing.
    ''' </summary>
    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles grdMasterDetails.KeyDown, txtSearch.KeyDown
        Try
            If e.KeyCode = Keys.Up Then
                e.Handled = True
                If Me.grdMasterDetails.CurrentRow.Index > 0 Then
                    mCurrentRow = Me.grdMasterDetails.CurrentRow.Index - 1
                    Me.grdMasterDetails.CurrentCell = Me.grdMasterDetails.Item("grName", Me.grdMasterDetails.CurrentRow.Index - 1)
                End If
            ElseIf e.KeyCode = Keys.Down Then
                e.Handled = True
                If Me.grdMasterDetails.CurrentRow.Index < Me.grdMasterDetails.RowCount - 1 Then
                    mCurrentRow = Me.grdMasterDetails.CurrentRow.Index + 1
                    Me.grdMasterDetails.CurrentCell = Me.grdMasterDetails.Item("grName", Me.grdMasterDetails.CurrentRow.Index + 1)
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                mCurrentRow = Me.grdMasterDetails.CurrentRow.Index
                ' Skips blank padding rows; with 5 results, Enter on row 7 fails 5 > 7 and nothing
                ' is picked.
                If Not mRowCount = 0 And mRowCount > mCurrentRow Then
                    Call FillDetails(grdMasterDetails.Item("grCode", mCurrentRow).Value)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sample Distributors", MessageBoxButtons.OK)
            Me.Close()
        End Try
    End Sub

    Private Sub grdMasterDetails_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdMasterDetails.CellClick
        mCurrentRow = grdMasterDetails.CurrentRow.Index
        If Not mRowCount = 0 And mRowCount > mCurrentRow Then
            Call FillDetails(grdMasterDetails.Item("grCode", mCurrentRow).Value)
        End If
    End Sub

    Private Sub FillDetails(ByVal lCode As String)
        Dim lQry As String = ""
        Dim lRsNew As SqlDataReader = Nothing
        Dim lAlterCode As String = ""
        Dim lName As String = ""
        Try
            ' mSlcd is compared as-is here, so these branches match only upper-case codes.
            If mSlcd = "CL" Then
                lQry = "select code,isnull(altercode,'') as [altercode],isnull(name,'') as [Name] from acm where slcd='" & Replace(mSlcd, "'", "''") & "' and code=" & lCode
            Else
                lQry = "select code,isnull(altercode,'') as [altercode],isnull(name,'') as [Name] from master where slcd='" & Replace(mSlcd, "'", "''") & "' and code=" & lCode
            End If
            lRsNew = gda.GetRecords(lQry)
            ' When no record matches the code, a message is shown and the form stays open for
            ' another choice.
            If lRsNew.HasRows = True Then
                lRsNew.Read()
                lAlterCode = lRsNew("altercode").ToString
                lName = lRsNew("Name").ToString

                If mSlcd = "CL" Then
                    frmEWAYBILLS.mCustCode = lCode
                    ' Shows "--" when the record has no alter code; the raw code goes into the
                    ' matching m*Code field of frmEWAYBILLS.
                    frmEWAYBILLS.txtCustCode.Text = IIf(lAlterCode = "", "--", lAlterCode)
                    frmEWAYBILLS.txtCustName.Text = lName
                ElseIf mSlcd = "SM" Then
                    frmEWAYBILLS.mSmanCode = lCode
                    frmEWAYBILLS.txtSmanCode.Text = IIf(lAlterCode = "", "--", lAlterCode)
                    frmEWAYBILLS.txtSmanName.Text = lName
                ElseIf mSlcd = "AR" Then
                    frmEWAYBILLS.mAreaCode = lCode
                    frmEWAYBILLS.txtAreaCode.Text = IIf(lAlterCode = "", "--", lAlterCode)
                    frmEWAYBILLS.txtAreaName.Text = lName
                ElseIf mSlcd = "RT" Then
                    frmEWAYBILLS.mRootCode = lCode
                    frmEWAYBILLS.txtRootCode.Text = IIf(lAlterCode = "", "--", lAlterCode)
                    frmEWAYBILLS.txtRootName.Text = lName
                ElseIf mSlcd = "TM" Then
                    frmEWAYBILLS.mTransCode = lCode
                    frmEWAYBILLS.txtTransCode.Text = IIf(lAlterCode = "", "--", lAlterCode)
                    frmEWAYBILLS.txtTransName.Text = lName
                End If
                ' Closing after the fields are filled returns the user to frmEWAYBILLS with the
                ' choice applied.
                Me.Close()
            Else
                MessageBox.Show("Invalid Code.", "Sample Distributors", MessageBoxButtons.OK)
            End If
            lRsNew.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Sample Distributors", MessageBoxButtons.OK)
        Finally
            ' Runs on both paths, so the reader is closed even when building the query or reading
            ' fields throws.
            If lRsNew IsNot Nothing Then lRsNew.Close()
        End Try
    End Sub
End Class
