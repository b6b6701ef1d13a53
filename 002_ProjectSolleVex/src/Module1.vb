Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net
Imports Newtonsoft.Json
''' <summary>
''' Builds GST return extracts from an Access database and holds the shared settings and helpers
''' that the forms rely on. Connect opens the Jet data file in the program folder, and GetUserIdPass
''' loads service credentials and the batch size into module globals. Every query in the module then
''' goes through the shared gda object. The GSTR invoice builders splice dates, voucher lists and
''' HSN lengths into Access SQL and run SELECT ... INTO statements, so each target zzTmp table must
''' not exist beforehand. CreateProcedure installs similar T-SQL procedures that take one voucher
''' per call, and DropProcedure removes them.
''' </summary>
Module Module1
#Region "Declaration"

    ''' <summary>
    ''' A .NET date pattern for day, abbreviated month name and four-digit year. It has the same
    ''' shape as the dd-mmm-yyyy strings that the Access queries here ask format() for.
    ''' </summary>
    Public Const DateFormat As String = "dd-MMM-yyyy"

    ''' <summary>
    ''' Single data-access object that every method in this module uses. Reads call GetRecords,
    ''' which returns an OleDbDataReader that the callers here close when done. Writes and DDL
    ''' statements go through InsertUpdateDeleteRecord.
    ''' </summary>
    Public gda As New DataAccess
    ''' <summary>
    ''' Connection and branch settings kept as strings for the whole run; none of these is assigned
    ''' anywhere in this module.
    ''' </summary>
    Public gServerName, gDBaseName, gBranchName, gInterval, gLocal, gIP, gUser, gServerUserID, gServerUserPWD, gBranchCode As String
    ''' <summary>
    ''' Starts at 2000. GetUserIdPass replaces it with the Interval column of the settings row when
    ''' that row exists, converting the text to Integer on assignment.
    ''' </summary>
    Public gBatch As Integer = 2000
    ''' <summary>
    ''' A separate batch size for the e-way side, also starting at 2000; nothing in this module
    ''' changes it.
    ''' </summary>
    Public gEWAYBatch As Integer = 2000
    Public db1 As New SqlConnection
    ''' <summary>
    ''' The Jet connection that Connect configures and opens; nothing in this module closes it.
    ''' </summary>
    Public db As New OleDbConnection


    ''' <summary>
    ''' GetUserIdPass fills gUserID and gPassword from the settings table; gCompName is not set in
    ''' this module.
    ''' </summary>
    Public gUserID, gPassword, gCompName As String
    ''' <summary>
    ''' gToken and gOrgName come from the same settings row. gHSNno is spliced in as the length
    ''' argument of Left() on HSN codes in GSTRInvoiceData, so it must hold a number as text; for
    ''' example, "4" turns 30049099 into 3004.
    ''' </summary>
    Public gToken, gOrgName, gHSNno As String
    ''' <summary>
    ''' GetUserIdPass loads gDomain from the WebSync column; the e-way fields are not set in this
    ''' module.
    ''' </summary>
    Public gEWAYToken, gEWAYUserID, gEWAYPassword, gDomain As String
    ''' <summary>
    ''' The purchase-side queries use the first two characters of gGSTNo. They become the pos column
    ''' of the GSTR2 CDN header, and they are compared with each supplier's GSTIN prefix to decide
    ''' credit eligibility. gBranch becomes the div or branchcode column.
    ''' </summary>
    Public gGSTNo, gBranch As String
#End Region


    ''' <summary>
    ''' Opens the Jet database with On Error handling instead of Try. On success it returns True
    ''' before reaching the handler; on any failure it shows the error and ends the program, so a
    ''' caller never receives False.
    ''' </summary>
    Function Connect() As Boolean
        On Error GoTo err1
        ' The Jet 4.0 provider points at a data file beside the executable, so the database must
        ' sit in the same folder as the program.
        db.ConnectionString = "PROVIDER = Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\esdata.mdb;Jet OLEDB:Database Password = " & "YOUR_DB_PASSWORD"

        db.Open()
        Return True
err1:
        ' Error 5 shows only the description, while every other number shows both number and
        ' description. Both branches then run End, which stops the whole application at once.
        Select Case Err.Number
            Case 5
                MsgBox(Err.Description, MsgBoxStyle.Critical)
                End
            Case Else
                MsgBox(Err.Number & vbCrLf & Err.Description, MsgBoxStyle.Critical)
                End
        End Select
    End Function

    ''' <summary>
    ''' Attaches lForm to the MDI parent and makes it 23 pixels narrower and 75 pixels shorter than
    ''' the parent's outer size; for example, a 1000 x 700 parent gives a 977 x 625 child.
    ''' </summary>
    Sub Showform(ByRef lForm As Form, ByRef lMDI As Form)
        lForm.MdiParent = lMDI
        ' The size is taken only at call time, so resizing the parent later does not resize the
        ' child.
        lForm.Width = lMDI.Width - 23
        lForm.Height = lMDI.Height - 75
        lForm.Show()
    End Sub
    ''' <summary>
    ''' Writes to the status label on the main form's default instance. A call with no arguments
    ''' clears it, and lShow = True shows lMessage in white.
    ''' </summary>
    Sub ShowHideMessage(Optional lShow As Boolean = False, Optional lMessage As String = "Generating Data Please wait...")
        ' Clearing changes only the text, so the white colour set by an earlier call stays.
        If lShow = False Then
            MainScreen.stsMessage.Text = ""
        Else
            MainScreen.stsMessage.Text = lMessage
            MainScreen.stsMessage.ForeColor = Color.White
        End If
        ' Pumps pending window messages so the new text paints at once, even when the caller goes
        ' straight back into a long loop on the UI thread.
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Loads one partner row of tpsettings into the module globals. Only the first matching row is
    ''' read, and when no row matches, every global keeps its previous value.
    ''' </summary>
    Sub GetUserIdPass()
        Dim Dr As OleDbDataReader
        Dr = gda.GetRecords("select UserID,Pword,Token,group_org,WebSync,[Interval] from tpsettings where tpname='KARVY'")
        If Dr.HasRows Then
            Dr.Read()
            gUserID = Dr.Item("UserID").ToString
            gPassword = Dr.Item("Pword").ToString
            gToken = Dr.Item("Token").ToString
            gOrgName = Dr.Item("group_org").ToString
            gDomain = Dr.Item("WebSync").ToString
            ' gBatch is an Integer, so the text is converted here; a blank or non-numeric Interval
            ' raises a conversion error out of this method.
            gBatch = Dr.Item("Interval").ToString
        End If
        Dr.Close()
    End Sub
    ''' <summary>
    ''' Removes duplicate HSN rows (slcd 'HC') from master, keeping one per group with the same
    ''' rates, altercode and name. The item queries below left-join master on HSN code and all three
    ''' rates, so extra matching rows would multiply the item lines.
    ''' </summary>
    Sub RemoveDuplicateHSN()
        Dim rst As OleDbDataReader
        ' The grouped count only decides whether any group has more than one row; its result rows
        ' are not otherwise used.
        rst = gda.GetRecords("select count(*),cgst,sgst,igst,altercode,name from master where slcd = 'HC' group by cgst,sgst,igst,altercode,name having count(*) > 1")
        If rst.HasRows Then
            ' For each group, keeps the row whose code Jet's Last() aggregate returns and deletes
            ' the rest. A group with one row keeps it, because its only code is in the kept list.
            ' For example, codes 10, 11 and 12 in one group leave only the code that Last() picks.
            gda.InsertUpdateDeleteRecord("delete * from master where slcd = 'HC' and [code] not in (select last([code]) from  master where slcd = 'HC' group by cgst,sgst,igst,altercode,name)")
        End If
        rst.Close()
    End Sub
    ''' <summary>
    ''' Builds the GSTR-1 style upload tables for one return section. type selects EXPORT, CDN, B2B
    ''' or B2C; each branch writes invoice headers into zzTmpUploadGSTR and item lines into
    ''' zzTmpUploadItemsGSTR. dtfrom and dtto go between # marks as Jet date literals. gstvno goes
    ''' inside IN ( ), so it must already be a comma-separated list of quoted numbers such as
    ''' 'A1','A2'.
    ''' </summary>
    Public Function GSTRInvoiceData(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String, ByVal type As String) As Boolean
        Dim retData As Boolean = False
        Dim strSQLinv As String = String.Empty
        Dim strSQLItem As String = String.Empty
        Try
            ' Every branch joins summary, voucher and account the same way. When TrfAc is null,
            ' empty or starts with '#', or localcent is 'C', the party is acno with the voucher's
            ' own slcd; otherwise it is the TrfAc account, compared through str(). For example,
            ' TrfAc '#5' with acno 12 joins account 12.
            If type = "EXPORT" Then
                ' Export headers use the GST voucher number as the shipping bill number, show the
                ' date as dd-mm-yyyy and take only summary rows of vtype 'SE'. cname falls back to
                ' Narr1 when acno is -1, as in every header query here.
                strSQLinv = " select iif(s1.acno = -1,s1.Narr1,a.Name) as cname,a.email as cemail,s1.GSTvno as cdi," & _
                      "s1.GSTvno as sbnum,  format(GS.vdt,'dd-mm-yyyy')  as sbdt,GS.BillAmt as [val],'' as entry_dt," & _
                        "'' as sbpcode, 'WOPAY' as ex_tp,'N' as comptxp  into zzTmpUploadGSTR " & _
                        "from (((SP1GstSumm GS  " & _
                        "inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno))  " & _
                        " inner join Acm a  on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C', str(s1.acno),s1.TrfAc)= str(a.code)  " & _
                        " and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd ,a.slcd)= a.slcd ) " & _
                        "left join acmextra ae  on s1.acno=ae.code )  where GS.vtype in ('SE') a" & _
                        "nd GS.vdt between #" & dtfrom & "# and #" & dtto & "# and s1.GSTvno in ( " & gstvno & "); "
                ' rt is the sum of the three rate columns, rounded to two decimals by format() and
                ' turned back into a number by val(); for example, 0 + 0 + 18 gives 18. nil_rtd is
                ' 'Y' only when that sum is zero. A master row with the same HSN code and rates
                ' supplies the description; otherwise a fixed text is used.
                strSQLItem = " select s1.GSTvno as [invoiceNo],G.GSTOn as txval,val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00')) " & _
                      "as rt,G.IGSTAmt as iamt, Left(G.HSNCode," & gHSNno & ") as hsn_sac,  iif(m.name is null or m.name = '' ,'DRUGS AND MEDICINES' , m.name )" & _
                      " as [desc],'' as product_code,iif(isnull(G.TotQty),0,G.TotQty) as qty,'PAC' as uqc,iif(val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00'))=0,'Y','N')" & _
                      " as nil_rtd,  'N' as exmpt,'N' as nngst  into zzTmpUploadItemsGSTR " & _
                      "from (((((SP1Gst G  " & _
                      "inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)) " & _
                      "inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) )  " & _
                      "inner join Acm a  on  iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C', str(s1.acno) ,s1.TrfAc)= str(a.code) " & _
                      "and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd ) = a.slcd)   " & _
                      "left join acmextra ae  on s1.acno=ae.code ) " & _
                      "left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC'))  where GS.vtype in ('SE')" & _
                      " and G.vdt between #" & dtfrom & "# and #" & dtto & "# and s1.GSTvno in ( " & gstvno & ")"
            ElseIf type = "CDN" Then
                ' ctin is blank when appdt falls after the note date. oi_inum takes the s2
                ' referenced voucher's GST number, then GSTVNOParty, then the note's own number;
                ' oi_idt takes mRefVdt, then GSTVnoPartyDT, then vdt. ntty is 'C' for trntype CN
                ' or SR and 'D' otherwise. cdnur_ty is 'B2CL' for an unregistered 'C' bill of at
                ' least 250000 (for example 300000), and 'B2CS' for an unregistered 'L' bill below
                ' it. It is null for a registered party with appdt before the note, and 'B2CS'
                ' otherwise.
                strSQLinv = "select iif(ae.appdt > s1.vdt,'',a.GSTNo) as ctin,iif(s1.acno = -1,s1.Narr1,a.Name) as cname," & _
                          "a.email as cemail,s1.GSTvno as cdi, " & _
                           "iif(s2.gstvno = '' or s2.gstvno is null,iif(s1.GSTVNOParty = '' or s1.GSTVNOParty is null,iif(isnull(s1.gstvno),'',s1.gstvno) " & _
                            ",s1.GSTVNOParty ),s2.gstvno ) as oi_inum, " & _
                              "iif(s1.mRefVdt is null,iif(s1.GSTVnoPartyDT is null,format(s1.vdt,'dd-mmm-yyyy'),format(s1.GSTVnoPartyDT,'dd-mmm-yyyy')" & _
                              " ),format(s1.mRefVdt,'dd-mmm-yyyy')) as oi_idt, " & _
                              " GS.BillAmt as val,left(a.statecode,2) as pos,'N' as rchrg,'' as entry_dt,'' as etin," & _
                          "iif(s1.trntype = 'CN' or s1.trntype = 'SR','C','D') as ntty,  s1.GSTvno as nt_num," & _
                          "format(GS.vdt,'dd-mmm-yyyy') as nt_dt,iif(a.GSTNo = '' and GS.Lorc = 'C' and GS.BillAmt >= 250000,'B2CL'," & _
                          "iif(a.GSTNo = '' and GS.Lorc = 'L' and GS.BillAmt < 250000,'B2CS',iif(a.gstno <> '' and (ae.appdt < s1.vdt)" & _
                        ",null,'B2CS'))) as cdnur_ty, iif(GS.vtype = 'DN','04-Correction in Invoice',iif(GS.vtype = 'CN','05-Change in POS','01-Sales Return'))" & _
                        " as rsn,  iif(iif(s1.mRefVdt is null,s1.GSTVnoPartyDT,s1.mRefVdt ) < #01-Jul-2017# ,'Y' ,'N' ) as p_gst, '' as oi_sbnum,'' as oi_sbdt,'N' as comptxp " & _
                        " into zzTmpUploadGSTR from (((( SP1GstSumm GS  " & _
                        "inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) ) " & _
                        "left join Salepurchase1 s2  on (s1.mRefVdt = s2.Vdt and s1.mRefVno = s2.vno) )  inner join Acm a  on " & _
                        "iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent ='C',str(s1.acno),s1.TrfAc)=str(a.code) and " & _
                        "iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd ) = a.slcd " & _
                        ")  left join acmextra ae  on s1.acno=ae.code ) " & _
                        "where s1.trntype in ('SR','DN','CN') and s1.vtyp  not in ('SC','RC') " & _
                        "and (s1.slcd1='SA' or (s1.vtyp <>'CN' and s1.vtyp<>'DN')) and GS.vdt between #" & dtfrom & "# and #" & dtto & "# and s1.GSTvno in ( " & gstvno & "); "

                ' CDN items use the same where-conditions as the CDN header (trntype SR, DN or CN;
                ' no SC or RC vtyp), and null tax amounts and quantities become 0 before upload.
                strSQLItem = "  select s1.GSTvno as [invoiceNo],G.GSTOn as txval,val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00')) " & _
                             "as rt,iif(isnull(G.IGSTAmt),0,G.IGSTAmt) as iamt,iif(isnull(G.CGSTAmt),0,G.CGSTAmt) as camt, " & _
                             "iif(isnull(G.SGSTAmt),0,G.SGSTAmt) as samt,iif(isnull(G.GSTCessAmt),0,G.GSTCessAmt) as csamt," & _
                             "Left(G.HSNCode," & gHSNno & ") as hsn_sac,iif(m.name is null or m.name = '','DRUGS AND MEDICINES',m.name) as [desc], " & _
                             " '' as product_code, iif(isnull(G.TotQty),0,G.TotQty) as qty,'PAC' as uqc,iif(val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00'))=0" & _
                             ",'Y','N') as nil_rtd,'N' as exmpt,'N' as nngst  into zzTmpUploadItemsGSTR from (((((SP1Gst G  " & _
                             "inner join SP1GstSumm GS  on G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " & _
                             "inner join Salepurchase1 s1  on s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) " & _
                             "inner join Acm a  on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C'" & _
                             ",str(s1.acno),s1.TrfAc) = str(a.code) " & _
                             "and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd )= a.slcd ) " & _
                             "left join acmextra ae  on a.code=ae.code ) " & _
                             "left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC' )) where s1.trntype in ('SR','DN','CN') " & _
                             "and s1.vtyp  not in ('SC','RC') " & _
                             "and (s1.slcd1='SA' or (s1.vtyp <>'CN' and s1.vtyp<>'DN')) and" & _
                             "  G.vdt between #" & dtfrom & "# and #" & dtto & "# and s1.GSTvno in ( " & gstvno & ")"
            Else
                ' B2B and B2C differ only in the header query. An unrecognised type leaves
                ' strSQLinv empty, and it is still sent to gda before the item query.
                If type = "B2B" Then
                    ' The party needs a GSTIN and either no appdt or a voucher date on or after
                    ' it. vtype must match S plus a digit or B, Z plus 1-9, ES, or BT with Lorc
                    ' 'C'; for example, S5 and SB pass and SX does not.
                    strSQLinv = " select 'R' as inv_typ,a.Gstno as ctin, " & _
                              "iif(s1.acno = -1,s1.Narr1,a.Name) as cname,a.email as cemail,s1.GSTvno as cdi,s1.GSTvno as inum,format(GS.vdt,'dd-mmm-yyyy') as idt," & _
                              "iif(isnull(GS.BillAmt),0,GS.BillAmt) as [val],left(a.statecode,2) as pos,'N' as rchrg,'' as self_inum,'N' as is_isd_self_inv," & _
                              "  '' as entry_dt,'' as etin,'N' as comptxp  into zzTmpUploadGSTR from (((SP1GstSumm GS  inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
                              "inner join Acm a  on iif(isnull(s1.Trfac) or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C',str(s1.acno),str(s1.TrfAc))= str(a.code)" & _
                              " and iif(s1.trfac ='' or isnull(s1.TrfAc) or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd)  " & _
                              "left join acmextra ae  on s1.acno=ae.code ) where a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null) and " & _
                              "(GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) and  GS.vdt" & _
                              " between  #" & dtfrom & "# and #" & dtto & "# and s1.GSTvno in ( " & gstvno & ");"
                    '''''''''''''''''''''''''''''''''''  B2C
                ElseIf type = "B2C" Then
                    ' Takes the other side of the GSTIN test: an empty or null GSTIN, or a GSTIN
                    ' with the voucher dated before appdt. A voucher matching the same vtype
                    ' patterns therefore falls into B2B or B2C, never both.
                    strSQLinv = "select iif(s1.acno = -1,s1.Narr1,a.Name) as cname,a.email as cemail,s1.GSTvno as cdi," & _
                                "s1.GSTvno as inum,format(GS.vdt,'dd-mmm-yyyy') as idt ,iif(isnull(GS.BillAmt),0,GS.BillAmt) as [val]," & _
                                "left(a.statecode,2) as pos,'N' as rchrg,'' as self_inum,'N' as is_isd_self_inv,'' as entry_dt,'' as etin  , 'N' as comptxp  into zzTmpUploadGSTR" & _
                                " from ((( SP1GstSumm GS  " & _
                                "inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) ) " & _
                                "inner join Acm a  on iif ((isnull(s1.Trfac) or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C'),str(s1.acno),s1.TrfAc)= str(a.code) " & _
                                "and iif(s1.trfac ='' or isnull(s1.TrfAc) or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd) = a.slcd )  " & _
                                "left join acmextra ae  on s1.acno=ae.code ) where " & _
                                "(a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) and (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) " & _
                                "and  GS.vdt between  #" & dtfrom & "# and #" & dtto & "# and s1.GSTvno in ( " & gstvno & ");"
                End If
                ' The item query is shared by B2B and B2C and has no GSTIN test, so the voucher
                ' numbers in gstvno alone decide which items appear. Here nil_rtd applies val()
                ' straight to the rate sum, without the two-decimal format() step.
                strSQLItem = " select s1.GSTvno as [invoiceNo],G.GSTOn as txval,val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00')) " & _
                            "as rt,iif(isnull(G.IGSTAmt),0,G.IGSTAmt) as iamt,iif(isnull(G.CGSTAmt),0,G.CGSTAmt) as camt, " & _
                            "iif(isnull(G.SGSTAmt),0,G.SGSTAmt) as samt,iif(isnull(G.GSTCessAmt),0,G.GSTCessAmt) as csamt,Left(G.HSNCode," & gHSNno & ")" & _
                            " as hsn_sac,iif(isnull(m.name) or m.name = '','DRUGS AND MEDICINES',m.name) as [desc],'' as product_code, " & _
                            "iif(isnull(G.TotQty),0,G.TotQty) as qty,  'PAC' as uqc,iif" & _
                            "( val(G.cgstper+G.sgstper+G.igstper)=0,'Y','N') as nil_rtd,'N' as exmpt,'N' as nngst into zzTmpUploadItemsGSTR" & _
                            " from ((((SP1Gst G  inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) )" & _
                            " inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) )  inner join Acm a  on " & _
                            "iif(isnull(s1.Trfac) or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C',str(s1.acno),s1.TrfAc)= str(a.code) " & _
                            "and iif(s1.trfac ='' or isnull(s1.TrfAc) or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd  ) " & _
                            "left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC') )  where (GS.Vtype like 'S[0-9B]' or GS.vtype like 'Z[1-9]' or GS.vtype like 'ES' or (GS.vtype like 'BT' and GS.Lorc = 'C')) " & _
                            "and G.vdt between #" & dtfrom & "# and #" & dtto & "# and s1.GSTvno in ( " & gstvno & ")"
            End If
            ' The header statement runs first; if it throws, the item statement never runs and
            ' this call creates no items table.
            gda.InsertUpdateDeleteRecord(strSQLinv)
            gda.InsertUpdateDeleteRecord(strSQLItem)
            ' True means both statements ran without an exception, even if they selected no rows
            ' and created empty tables.
            retData = True
        Catch ex As Exception
            ' The message box is the only error report; callers see just False.
            retData = False
            MsgBox(ex.Message)
        End Try
        Return retData
    End Function
    ''' <summary>
    ''' The purchase-side builder, filling zzTmpUploadGSTR2 and zzTmpUploadItemsGSTR2 for IMPG, CDN,
    ''' B2BR or B2BUR. A voucher matches when either GSTVNOParty or PBillNo is in the gstvno list.
    ''' lHsn sets how many HSN characters to keep, and ldtype chooses the date column. Results and
    ''' failures are reported the same way as in GSTRInvoiceData.
    ''' </summary>
    Public Function GSTR2InvoiceData(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String, ByVal type As String,
                                     ByVal lHsn As String, ByVal ldtype As Boolean) As Boolean
        Dim retData As Boolean = False
        Dim lDate As String = ""
        Dim strSQLinv As String = String.Empty
        Dim strSQLItem As String = String.Empty
        ' lDate is a column expression, not a value: True uses the summary date GS.vdt and False
        ' the bill date s1.pbilldt. It is spliced in wherever the CDN and B2B headers format a
        ' date.
        If ldtype = True Then
            lDate = "GS.vdt"
        ElseIf ldtype = False Then
            lDate = "s1.pbilldt"
        End If
        Try
            If type = "IMPG" Then
                ' Import headers read summary rows of vtype 'PE'. sbnum prefers GSTVNOParty, then
                ' PBillNo; the inner fallback only applies when both are empty or null.
                strSQLinv = "select iif(s1.acno = -1,s1.Narr1,a.Name) as cname,a.email as cemail,s1.GSTvno as cdi," & _
                      "iif(s1.GSTVNOParty = '' or s1.GSTVNOParty is null,iif(s1.PBillNo = '' or s1.PBillNo is null," & _
                      "iif(isnull(s1.GSTVNOParty),s1.pbillno,s1.GSTVNOParty) ,s1.GSTVNOParty),s1.GSTVNOParty ) as sbnum," & _
                      "  format(GS.vdt,'dd-mmm-yyyy')  as sbdt,GS.BillAmt as [val],'' as entry_dt," & _
                      "'' as sbpcode, 'WOPAY' as ex_tp,'N' as comptxp  into zzTmpUploadGSTR2 from (((SP1GstSumm GS  " & _
                      "inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno))  " & _
                      " inner join Acm a  on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C', str(s1.acno),s1.TrfAc)= str(a.code)  " & _
                      " and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd ,a.slcd)= a.slcd ) " & _
                      "left join acmextra ae  on s1.acno=ae.code )  where GS.vtype in ('PE') and GS.vdt between #" & dtfrom & "# and #" & dtto & "#" & _
                      " and (s1.GSTvnoParty in ( " & gstvno & ")  or s1.PBillNo  in (" & gstvno & ")); "
                ' The item invoiceNo uses the same fallback as the header number, which ties each
                ' item to its bill. Only this query also drops vouchers whose Status is 'C'.
                strSQLItem = " select iif(s1.GSTVNOParty = '' or s1.GSTVNOParty is null,iif(s1.PBillNo = '' or s1.PBillNo is null," & _
                             "iif(isnull(s1.GSTVNOParty),s1.pbillno,s1.GSTVNOParty) ,s1.GSTVNOParty),s1.GSTVNOParty ) as [invoiceNo]," & _
                             "G.GSTOn as txval,val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00')) " & _
                             "as rt,G.IGSTAmt as iamt, Left(G.HSNCode," & lHsn & ") as hsn_sac," & _
                             "  iif(m.name is null or m.name = '' ,'DRUGS AND MEDICINES' , m.name )" & _
                             " as [desc],'' as product_code,iif(isnull(G.TotQty),0,G.TotQty) as qty,'PAC' as uqc,iif(val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00'))=0" & _
                             ",'Y','N') as nil_rtd,  'N' as exmpt,'N' as nngst  into zzTmpUploadItemsGSTR2 " & _
                             "from (((((SP1Gst G  " & _
                             "inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)) " & _
                             "inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) )  " & _
                             "inner join Acm a  on  iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C', str(s1.acno) " & _
                             ",s1.TrfAc)= str(a.code) and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C'" & _
                             ",s1.slcd,a.slcd ) = a.slcd)   " & _
                             "left join acmextra ae  on s1.acno=ae.code ) " & _
                             "left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST" & _
                             " and G.IGSTPer = m.IGST and m.slcd = 'HC')) " & _
                             "where GS.vtype in ('PE') and (s1.Status <> 'C' or s1.Status is null)" & _
                             " and G.vdt between #" & dtfrom & "# and #" & dtto & "#" & _
                             " and (s1.GSTvnoParty in ( " & gstvno & ")  or s1.PBillNo  in (" & gstvno & "))"
            ElseIf type = "CDN" Then
                ' pos here is the first two characters of gGSTNo, not the party's state code. The
                ' header keeps vouchers with vno above 0, status not 'C', localcent not 'I',
                ' trntype and vtyp both in CN, DN or PR, a registered supplier and a non-zero tax
                ' total. Rows are ordered by party, date, type and number.
                strSQLinv = "select a.Gstno as ctin,iif(s1.acno = -1,s1.Narr1,a.Name) as cname," & _
                          "a.email as cemail,s1.GSTvno as cdi, " & _
                           "iif(s1.GSTVNOParty = '' or s1.GSTVNOParty is null,iif(s1.PBillNo = '' or s1.PBillNo is null,iif(isnull(s1.GSTVNOParty)," & _
                           "s1.pbillno,s1.GSTVNOParty) ,s1.GSTVNOParty ),s1.GSTVNOParty ) as oi_inum, " & _
                              "iif(s1.mRefVdt is null,iif(s1.GSTVnoPartyDT is null,format(" & lDate & ",'dd-mmm-yyyy')" & _
                              ",format(s1.GSTVnoPartyDT,'dd-mmm-yyyy') ),format(s1.mRefVdt,'dd-mmm-yyyy')) as oi_idt, " & _
                              " GS.BillAmt as val,mid('" & gGSTNo & "',1,2) as pos,'N' as rchrg,format(" & lDate & ",'dd-mmm-yyyy') as entry_dt,'' as etin," & _
                          "iif(s1.trntype = 'CN' or s1.trntype = 'SR','C','D') as ntty,  s1.GSTvno as nt_num," & _
                          "format(" & lDate & ",'dd-mmm-yyyy') as nt_dt, " & _
                        "iif(GS.vtype = 'DN','04-Correction in Invoice',iif(GS.vtype = 'CN','05-Change in POS','01-Sales Return'))" & _
                        " as rsn,  '' as oi_sbnum,'' as oi_sbdt,'N' as comptxp,'' as boe_num,'' as stin,'' as oi_boe_num,'' as oi_boe_dt " & _
                        " into zzTmpUploadGSTR2 from (((( SP1GstSumm GS  " & _
                        "inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) ) " & _
                        "left join Salepurchase1 s2  on (s1.mRefVdt = s2.Vdt and s1.mRefVno = s2.vno) )  inner join Acm a  on " & _
                        "iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent ='C',str(s1.acno),s1.TrfAc)=str(a.code) and " & _
                        "iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd ) = a.slcd " & _
                        ")  left join acmextra ae  on s1.acno=ae.code ) " & _
                    "where s1.vno > 0  and s1.localcent <> 'I'  and (s1.status is null or s1.status <> 'C')  " & _
                    " and (s1.trntype in('CN','DN','PR') and s1.vtyp in ('CN','DN','PR')) " & _
                    "and  (a.Gstno <> '')  and (s1.slcd1='PU' or (s1.vtyp <> 'CN' and s1.vtyp<>'DN')) " & _
                    "and (s1.localcent<> 'I' or s1.localcent is null) and GS.vdt between  #" & dtfrom & "# and #" & dtto & "#" & _
                    " and  (Gs.CGSTtax+Gs.SGSTtax+Gs.IGSTTax) <> 0 and (s1.GSTvnoParty in ( " & gstvno & ") " & _
                    " or s1.PBillNo  in (" & gstvno & ")) order by a.Name,GS.Vdt,GS.Vtype,GS.vno;  "


                ' tx_i, tx_s, tx_c and tx_cs copy the tax amounts, with elg 'IP', only when the
                ' supplier GSTIN starts with the same two characters as gGSTNo; otherwise they are
                ' 0 and elg is 'NO'. For example, own prefix 22 with supplier prefix 11 gives
                ' zeros, while 22 with 22 keeps the amounts. Items whose rate sum is zero are left
                ' out.
                strSQLItem = " select iif(s1.GSTVNOParty = " & _
                             "'' or s1.GSTVNOParty is null,iif(s1.PBillNo = '' or s1.PBillNo is null,iif(isnull(s1.GSTVNOParty)" & _
                             ",s1.pbillno,s1.GSTVNOParty) ,s1.GSTVNOParty)," & _
                             "s1.GSTVNOParty ) as invoiceNo" & _
                             ",G.GSTOn as txval,val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00')) " & _
                             "as rt,iif(isnull(G.IGSTAmt),0,G.IGSTAmt) as iamt,iif(isnull(G.CGSTAmt),0,G.CGSTAmt) as camt, " & _
                             "iif(isnull(G.SGSTAmt),0,G.SGSTAmt) as samt,iif(isnull(G.GSTCessAmt),0,G.GSTCessAmt) as csamt," & _
                             "Left(G.HSNCode," & lHsn & ") as hsn_sac,iif(m.name is null or m.name = '','DRUGS AND MEDICINES',m.name) as [desc], " & _
                             " '' as product_code, iif(isnull(G.TotQty),0,G.TotQty) as qty," & _
                             "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as tx_i," & _
                             "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as tx_s," & _
                             "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as tx_c," & _
                             "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.GSTCessAmt),0,G.GSTCessAmt)) as tx_cs," & _
                             "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),'NO','IP') as elg,'PAC' as uqc,iif(val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00'))=0" & _
                             ",'Y','N') as nil_rtd,'N' as exmpt,'N' as nngst  into zzTmpUploadItemsGSTR2 " & _
                             "from (((((SP1Gst G  " & _
                             "inner join SP1GstSumm GS  on G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) " & _
                             "inner join Salepurchase1 s1  on s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                             " inner join Acm a  on iif(s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C'" & _
                             ",str(s1.acno),s1.TrfAc) = str(a.code) " & _
                             "and iif(s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd )= a.slcd ) " & _
                             "left join acmextra ae  on a.code=ae.code ) " & _
                             "left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC' ))  where s1.vno > 0  and s1.localcent <> 'I' " & _
                             " and (s1.status is null or s1.status <> 'C')  " & _
                             " and (s1.trntype in('CN','DN','PR') and s1.vtyp in ('CN','DN','PR')) " & _
                             "and  (a.Gstno <> '')  and (s1.slcd1='PU' or (s1.vtyp <> 'CN' and s1.vtyp<>'DN')) " & _
                             "and (s1.localcent<> 'I' or s1.localcent is null) and (G.CGSTPer+G.SGSTPer+G.IGSTper) <> 0  " & _
                             " and  GS.vdt between #" & dtfrom & "# and #" & dtto & "# and (s1.GSTvnoParty in ( " & gstvno & ") " & _
                             " or s1.PBillNo  in (" & gstvno & "));"

            Else
                ' B2BR and B2BUR share one item query. Any other type leaves strSQLinv empty, and
                ' it is still run first.
                If type = "B2BR" Then

                    ' Keeps trntype PB with vtyp other than PX, trntype BR only with Lorc 'C', or
                    ' any VP voucher; AND binds before OR in the middle group. sply_ty is INTER
                    ' when localcent is 'C' and INTRA otherwise.
                    strSQLinv = " select 'R' as inv_typ,a.Gstno as ctin, " & _
                              "iif(s1.acno = -1,s1.Narr1,a.Name) as cname,a.email as cemail," & _
                              "iif(s1.GSTVNOParty = '' or s1.GSTVNOParty is null,iif(s1.PBillNo = '' or s1.PBillNo is null," & _
                              "iif(isnull(s1.GSTVNOParty),s1.pbillno,s1.GSTVNOParty) ,s1.GSTVNOParty ),s1.GSTVNOParty ) as cdi," & _
                              "s1.GSTvno as inum,format(" & lDate & ",'dd-mmm-yyyy') as idt," & _
                              "iif(isnull(GS.BillAmt),0,GS.BillAmt) as [val],mid(a.statecode,1,2) as pos,'N' as rchrg,'' as self_inum,'N' as is_isd_self_inv," & _
                              "  format(" & lDate & ",'dd-mmm-yyyy') as entry_dt,'' as etin,'N' as comptxp,iif(s1.localcent='C','INTER','INTRA') as sply_ty," & _
                              "'' as supply_dt,'' as pay_dt,'' as cdnur_ty,'' as div  " & _
                              " into zzTmpUploadGSTR2 from (((SP1GstSumm GS  inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
                              "inner join Acm a  on iif(isnull(s1.Trfac) or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C',str(s1.acno),str(s1.TrfAc))= str(a.code)" & _
                              " and iif(s1.trfac ='' or isnull(s1.TrfAc) or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd)  " & _
                              "left join acmextra ae  on s1.acno=ae.code ) where a.GSTno <> '' and (" & _
                              "(S1.trntype = 'PB' and S1.vtyp <> 'PX' ) or " & _
                              "(S1.trntype='BR' and GS.Lorc = 'C' or S1.trntype='VP'" & _
                              ")) " & _
                              "and  GS.vdt between " & _
                              " #" & dtfrom & "# and #" & dtto & "# " & _
                              " and (s1.GSTvnoParty in ( " & gstvno & ") " & _
                              " or s1.PBillNo  in (" & gstvno & "));"
                ElseIf type = "B2BUR" Then
                    ' Uses the same filters as B2BR, including the non-empty GSTIN test. It omits
                    ' inv_typ and fills div with gBranch instead of leaving it empty.
                    strSQLinv = " select a.Gstno as ctin, " & _
                             "iif(s1.acno = -1,s1.Narr1,a.Name) as cname,a.email as cemail," & _
                             "iif(s1.GSTVNOParty = '' or s1.GSTVNOParty is null,iif(s1.PBillNo = '' or s1.PBillNo is null,iif(isnull(s1.GSTVNOParty)," & _
                             "s1.pbillno,s1.GSTVNOParty) ,s1.GSTVNOParty ),s1.GSTVNOParty ) as cdi,s1.GSTvno as inum," & _
                             "format(" & lDate & ",'dd-mmm-yyyy') as idt," & _
                             "iif(isnull(GS.BillAmt),0,GS.BillAmt) as [val],left(a.statecode,2) as pos,'N' as rchrg,'' as self_inum," & _
                             "'N' as is_isd_self_inv,iif(s1.localcent='C','INTER','INTRA') as sply_ty," & _
                             "  format(" & lDate & ",'dd-mmm-yyyy') as entry_dt,'' as etin," & _
                             "'' as supply_dt,'' as pay_dt,'N' as comptxp,'' as cdnur_ty,'" & gBranch & "' as div " & _
                             " into zzTmpUploadGSTR2 from (((SP1GstSumm GS  inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)) " & _
                             "inner join Acm a  on iif(isnull(s1.Trfac) or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C',str(s1.acno),str(s1.TrfAc))= str(a.code)" & _
                             " and iif(s1.trfac ='' or isnull(s1.TrfAc) or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd)  " & _
                             "left join acmextra ae  on s1.acno=ae.code ) where a.GSTno <> '' and (" & _
                             "(S1.trntype = 'PB' and S1.vtyp <> 'PX' ) or " & _
                             "(S1.trntype='BR' and GS.Lorc = 'C' or S1.trntype='VP'" & _
                             ")) " & _
                             "and  GS.vdt between " & _
                             " #" & dtfrom & "# and #" & dtto & "# " & _
                             " and (s1.GSTvnoParty in ( " & gstvno & ") " & _
                             " or s1.PBillNo  in (" & gstvno & "));"
                End If
                ' Selects vtype PB, BR with Lorc 'C', or VP, and repeats the state-prefix rule for
                ' the credit columns. It checks neither GSTIN, trntype nor the PX exclusion, so
                ' the voucher list decides which bills appear.
                strSQLItem = " select iif(s1.GSTVNOParty = " & _
                       "'' or s1.GSTVNOParty is null,iif(s1.PBillNo = '' or s1.PBillNo is null,iif(isnull(s1.GSTVNOParty)," & _
                       "s1.pbillno,s1.GSTVNOParty) ,s1.GSTVNOParty)," & _
                       "s1.GSTVNOParty ) as [invoiceNo]" & _
                       ",G.GSTOn as txval,val(format(G.cgstper+G.sgstper+G.igstper,'#,##0.00')) " & _
                       "as rt,iif(isnull(G.IGSTAmt),0,G.IGSTAmt) as iamt,iif(isnull(G.CGSTAmt),0,G.CGSTAmt) as camt, " & _
                       "iif(isnull(G.SGSTAmt),0,G.SGSTAmt) as samt,iif(isnull(G.GSTCessAmt),0,G.GSTCessAmt) as csamt," & _
                       "Left(G.HSNCode," & lHsn & ") as hsn_sac,iif(isnull(m.name) or m.name = '','DRUGS AND MEDICINES',m.name) as [desc]," & _
                       "'' as product_code, iif(isnull(G.TotQty),0,G.TotQty) as qty,  " & _
                       "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.IGSTAmt),0,G.IGSTAmt)) as tx_i," & _
                       "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.SGSTAmt),0,G.SGSTAmt)) as tx_s," & _
                       "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.CGSTAmt),0,G.CGSTAmt)) as tx_c," & _
                       "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),0,iif(isnull(G.GSTCessAmt),0,G.GSTCessAmt)) as tx_cs," & _
                       "iif(left(a.gstno,2) <> left('" & gGSTNo & "',2),'NO','IP') as elg," & _
                       "  'PAC' as uqc,iif( val(G.cgstper+G.sgstper+G.igstper)=0,'Y','N') as nil_rtd,'N' as exmpt,'N' as nngst," & _
                       " iif(s1.localcent='C','INTER','INTRA') as sply_ty  into zzTmpUploadItemsGSTR2 from ((((SP1Gst G  " & _
                       "inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno) ) " & _
                       "inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) )  " & _
                       "inner join Acm a  on iif(isnull(s1.Trfac) or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C'," & _
                       "str(s1.acno),s1.TrfAc)= str(a.code) " & _
                       "and iif(s1.trfac ='' or isnull(s1.TrfAc) or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C',s1.slcd,a.slcd)= a.slcd  ) " & _
                       "left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC') )  where " & _
                       "(GS.Vtype = 'PB' or GS.vtype = 'BR' and GS.Lorc = 'C' or GS.vtype = 'VP') " & _
                       " and G.vdt between #" & dtfrom & "# and #" & dtto & "# and (s1.GSTvnoParty in ( " & gstvno & ") " & _
                       " or s1.PBillNo  in (" & gstvno & "))"

            End If
            ' Same order and failure behaviour as the sales builder: headers first, then items.
            gda.InsertUpdateDeleteRecord(strSQLinv)
            gda.InsertUpdateDeleteRecord(strSQLItem)
            retData = True
        Catch ex As Exception
            retData = False
            MsgBox(ex.Message)
        End Try
        Return retData
    End Function
    ''' <summary>
    ''' Recreates the GSTR1 and GSTR2 stored procedures through gda. Each procedure returns two
    ''' result sets per call, headers then items. Dates use style 103 with the slashes removed, so
    ''' dd/mm/yyyy becomes ddmmyyyy. The text is T-SQL (CASE, CONVERT, nvarchar, [dbo]), so it needs
    ''' a server that accepts T-SQL.
    ''' </summary>
    Sub CreateProcedure()
        Dim strSQL As String
        Try
            ' The drop has its own Try, so a missing procedure, which makes DROP fail, does not
            ' stop the create that follows.
            gda.InsertUpdateDeleteRecord("drop PROCEDURE GSTR1")
        Catch ex As Exception

        End Try
        Try
            ' In GSTR1, @gstvno sits alone inside IN (), so each call matches exactly one voucher
            ' number; its branches follow the same joins as the Access queries above. rt is
            ' converted to decimal(18,0), a whole number (for example, 6 + 6 gives 12). When rt is
            ' 0, nil_rtd, exmpt and nngst are all 'Y'.
            strSQL = "CREATE PROCEDURE [dbo].[GSTR1]  " & _
                        "@dtfrom datetime, @dtto datetime, @gstvno varchar(50), @type varchar(10) AS " & _
                        "BEGIN  " & _
                        "if(@type='EXPORT') " & _
                        "begin select case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail,s1.GSTvno as cdi," & _
                        "s1.GSTvno as sbnum, replace(Convert(nvarchar,GS.vdt,103),'/','') as sbdt,GS.BillAmt as val,'' as entry_dt," & _
                        "'' as sbpcode, 'WOPAY' as ex_tp,'N' as comptxp " & _
                        "from SP1GstSumm GS  inner join Salepurchase1 s1 " & _
                        " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                        " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C')" & _
                        " then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) " & _
                        " and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' " & _
                        "then s1.slcd else a.slcd end  = a.slcd left join acmextra ae  on s1.acno=ae.code" & _
                        " where GS.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.GSTvno in (''+@gstvno+''); " & _
                        "select G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt, " & _
                        "G.HSNCode as hsn_sac,case when m.name is null or m.name = '' then 'DRUGS AND MEDICINES' else m.name end as [desc], " & _
                        "'' as product_code,G.TotQty as qty,'PAC' as uqc,case when " & _
                        "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nil_rtd," & _
                         "case when Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as exmpt," & _
                          "case when Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nngst" & _
                        " from SP1Gst G  inner join SP1GstSumm GS on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                        " inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                        " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') then " & _
                        "Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) " & _
                        "and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' then s1.slcd " & _
                        "else a.slcd end  = a.slcd" & _
                        " left join acmextra ae  on s1.acno=ae.code " & _
                        " left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC') " & _
                        "where G.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.GSTvno in (''+@gstvno+'') " & _
                        "end " & _
                        "else if(@type='CDN') " & _
                        "begin select case when ae.appdt > s1.vdt then '' else a.GSTNo end as ctin,case when s1.acno = -1 then s1.Narr1 else a.Name end as cname," & _
                        "a.email as cemail,s1.GSTvno as cdi, " & _
                        "case when (s2.gstvno = '' or s2.gstvno is null) then" & _
                        " case when (s1.GSTVNOParty = '' or s1.GSTVNOParty is null) then" & _
                        " isnull(s1.gstvno,'') else s1.GSTVNOParty end else s2.gstvno end as oi_inum," & _
                        " case when s1.mRefVdt is null then " & _
                        "case when s1.GSTVnoPartyDT is null then replace(Convert(nvarchar,s1.vdt,103),'/','') else replace(Convert(nvarchar,s1.GSTVnoPartyDT,103),'/','') end" & _
                        " else replace(Convert(nvarchar,s1.mRefVdt,103),'/','')  end as oi_idt, GS.BillAmt as val,substring(a.statecode,1,2) as pos," & _
                        "'N' as rchrg,'' as entry_dt,'' as etin," & _
                        "case when (s1.trntype = 'CN' or s1.trntype = 'SR') then 'C' else 'D' end as ntty, s1.GSTvno as nt_num," & _
                        "replace(Convert(nvarchar,GS.vdt,103),'/','') as nt_dt," & _
                        "case when a.GSTNo = '' and GS.Lorc = 'C' and GS.BillAmt >= 250000 then 'B2CL'" & _
                        " else case when a.GSTNo = '' and GS.Lorc = 'L' and GS.BillAmt < 250000 then 'B2CS'" & _
                        " else case when a.gstno <> '' and (ae.appdt < s1.vdt) then null else 'B2CS' end end end as cdnur_ty," & _
                        " case when GS.vtype = 'DN' then '04-Correction in Invoice' else case when GS.vtype = 'CN' then '05-Change in POS'" & _
                        " else '01-Sales Return' end end  as rsn,case when " & _
                        "(case when s1.mRefVdt is null then s1.GSTVnoPartyDT else s1.mRefVdt end) < '01-Jul-2017' then 'Y' else 'N' end as p_gst, " & _
                        "'' as oi_sbnum,'' as oi_sbdt,'N' as comptxp " & _
                        "from SP1GstSumm GS  inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                        " left join Salepurchase1 s2  on (s1.mRefVdt = s2.Vdt and s1.mRefVno = s2.vno)" & _
                        " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') then" & _
                        " Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code)" & _
                        " and case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' then  s1.slcd else a.slcd end  = a.slcd " & _
                        "left join acmextra ae  on s1.acno=ae.code  where GS.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.GSTvno in (''+@gstvno+''); " & _
                        "select G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt,G.CGSTAmt as camt, G.SGSTAmt as samt," & _
                        "G.GSTCessAmt as csamt,G.HSNCode as hsn_sac,case when m.name is null or m.name = '' then 'DRUGS AND MEDICINES'" & _
                        " else m.name end as [desc], '' as product_code, G.TotQty as qty,'PAC' as uqc,case when " & _
                        "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nil_rtd," & _
                        "case when Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as exmpt," & _
                        " case when Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nngst" & _
                        " from SP1Gst G  inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                        " inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                        " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C') " & _
                        "then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                        " = Convert(nvarchar(10),a.code) and " & _
                        "case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' then  s1.slcd else a.slcd end  = a.slcd" & _
                        " left join acmextra ae  on a.code=ae.code" & _
                        " left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC')" & _
                        " where G.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.GSTvno in (''+@gstvno+'') end " & _
                        "else " & _
                        "begin " & _
                        "if(@type='B2B') " & _
                        "select 'R' as inv_typ,a.Gstno as ctin, " & _
                        "case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail," & _
                        "s1.GSTvno as cdi,s1.GSTvno as inum," & _
                        "replace(Convert(nvarchar,GS.vdt,103),'/','') as idt," & _
                        "GS.BillAmt as val,substring(a.statecode,1,2) as pos,'N' as rchrg,'' as self_inum," & _
                        "'N' as is_isd_self_inv, '' as entry_dt,'' as etin,'N' as comptxp" & _
                        " from SP1GstSumm GS  inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                        " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C')" & _
                        " then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                        "case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' then s1.slcd " & _
                        "else a.slcd end  = a.slcd" & _
                        " left join acmextra ae  on s1.acno=ae.code where a.GSTno <> '' and (GS.vdt >= ae.appdt or appdt is null) and  GS.vdt between " & _
                        " @dtfrom  and @dtto  and s1.GSTvno in (''+ @gstvno +''); " & _
                        "else select case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail," & _
                        "s1.GSTvno as cdi,s1.GSTvno as inum," & _
                        "replace(Convert(nvarchar,GS.vdt,103),'/','') as idt," & _
                        "GS.BillAmt as val,substring(a.statecode,1,2) as pos,'N' as rchrg,'' as self_inum," & _
                        "'N' as is_isd_self_inv,'' as entry_dt,'' as etin, 'N' as comptxp" & _
                        " from SP1GstSumm GS  inner join Salepurchase1 s1  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                        " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' or s1.localcent = 'C')" & _
                        " then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and " & _
                        "case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' then s1.slcd " & _
                        "else a.slcd end  = a.slcd" & _
                        " left join acmextra ae  on s1.acno=ae.code where (a.GSTno = '' or a.GSTno is null or (a.gstno <> '' and GS.vdt < ae.appdt)) and  GS.vdt between " & _
                        " @dtfrom  and @dtto  and s1.GSTvno in (''+ @gstvno +''); " & _
                        "select G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt,G.CGSTAmt as camt, " & _
                        "G.SGSTAmt as samt,G.GSTCessAmt as csamt,G.HSNCode as hsn_sac,case when m.name is null or m.name = '' " & _
                        "then 'DRUGS AND MEDICINES' else m.name end as [desc],'' as product_code, G.TotQty as qty," & _
                        " 'PAC' as uqc,case when " & _
                        "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nil_rtd,case when " & _
                        "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as exmpt, case when " & _
                        "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nngst" & _
                        " from SP1Gst G  inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                        " inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                        " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '' or left(s1.TrfAc,1) = '#' " & _
                        "or s1.localcent = 'C') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end = Convert(nvarchar(10),a.code) and" & _
                        " case when s1.trfac ='' or s1.TrfAc is null or LEFT(s1.trfac,1)='#'  or s1.localcent = 'C' then  s1.slcd else a.slcd end  = a.slcd " & _
                        " left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC')" & _
                        " where G.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.GSTvno in (''+@gstvno+'') End End"
            ' Runs the GSTR1 create. If it fails, the outer catch skips everything after it, so
            ' GSTR2 is neither dropped nor recreated.
            gda.InsertUpdateDeleteRecord(strSQL)
            ' Same tolerant drop for GSTR2 before it is created.
            Try
                gda.InsertUpdateDeleteRecord("drop PROCEDURE GSTR2")
            Catch ex As Exception

            End Try
            ' GSTR2 splits @gstvno into a two-character type and a number; for example, 'PB1234'
            ' gives @vty 'PB' and @vno 1234, so everything after the first two characters must
            ' convert to int. Its account join uses TrfAc unless that is null or empty, and slcd
            ' must match directly. In CDN, ntty is 'C' for DN, 'D' for CN and 'R' otherwise. B2BR
            ' sets elg 'CP', and the unregistered branch leaves its tax columns blank.
            strSQL = " CREATE PROCEDURE [dbo].[GSTR2]  " & _
                "@dtfrom datetime, @dtto datetime, @gstvno varchar(50), @type varchar(10), @vty varchar(2)='', @vno int=0 AS  " & _
                "BEGIN  " & _
                "set @vty=left(@gstvno,2); " & _
                "set @vno=SUBSTRING(@gstvno,3,len(@gstvno)); " & _
                "if(@type='IMPG')  " & _
                "begin  " & _
                "select a.Gstno as ctin,case when s1.acno = -1 then s1.Narr1 else a.Name end as cname," & _
                "a.email as cemail,''+ @gstvno +'' as cdi,GS.BillAmt as val,replace(Convert(nvarchar,s1.vdt,103),'/','') as entry_dt, " & _
                "'N' as comptxp " & _
                "from SP1GstSumm GS  inner join Salepurchase1 s1 " & _
                " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd" & _
                " left join acmextra ae  on (s1.acno=ae.code and s1.slcd = ae.slcd)" & _
                " where GS.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno = @vno and s1.vtyp = ''+ @vty +''; " & _
                "select G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt, G.GSTCessAmt as csamt," & _
                "G.IGSTAmt as tx_i,G.GSTCessAmt as tx_cs,G.HSNCode as hsn_sac,case when m.name is null or m.name = ''" & _
                " then 'DRUGS  AND MEDICINES' else m.name end as [desc],'' as product_code, G.TotQty as qty,'PAC' as uqc,'N' as nil_rtd," & _
                "'' as exmpt,'N' as nngst,'' as boe_num,'' as stin from SP1Gst G" & _
                "  inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt  and G.vtype = GS.Vtype and G.Vno = GS.vno) " & _
                "inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then  Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd" & _
                " left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC') " & _
                " where G.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno = @vno and s1.vtyp = ''+ @vty +'' end " & _
                " else if(@type='CDN')  " & _
                "begin  " & _
                "select a.Gstno as ctin,case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail," & _
                "''+ @gstvno +'' as cdi,case when s1.GSTVNOParty = '' or s1.GSTVNOParty is null then isnull(convert(nvarchar(10),s1.vno),'')" & _
                " else isnull(s1.GSTVNOParty,'') end as oi_inum,case when s1.GSTVnoPartyDT is null then replace(Convert(nvarchar,s1.vdt,103),'/','')" & _
                " else replace(Convert(nvarchar,s1.GSTVnoPartyDT,103),'/','') end as oi_idt,GS.BillAmt as val,substring(a.statecode,1,2) " & _
                "as pos,'N' as rchrg, replace(Convert(nvarchar,s1.vdt,103),'/','') as entry_dt,'' as supply_dt,'' as pay_dt,'' as etin," & _
                "case when GS.vtype = 'DN' then 'C' else case when GS.vtype = 'CN' then 'D' else 'R' end end  as ntty,gs.vno as nt_num," & _
                "replace(Convert(nvarchar,GS.vdt,103),'/','') as nt_dt, case when GS.vtype = 'DN'" & _
                " then '04-Correction in Invoice' else case when GS.vtype = 'CN' then '05-Change in POS' else '01-Sales Return' end end " & _
                " as rsn,'' as oi_sbnum,'' as oi_sbdt,'N' as comptxp,'' as boe_num,'' as stin,'' as oi_inum, '' as oi_idt," & _
                "'' as oi_boe_num,'' as oi_boe_dt from SP1GstSumm GS  inner join Salepurchase1 s1 " & _
                " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd " & _
                " left join acmextra ae  on (s1.acno=ae.code and s1.slcd = ae.slcd)" & _
                " where (GS.vtype in ('ES') or (GS.vtype like 'DN' and (GS.Inout = 'I' or GS.Inout = '')) " & _
                "or (GS.vtype like 'PR' and S1.Rncn = '*')) " & _
                "and GS.Rcm = 'N' and GS.lorc <> 'I' and s1.Taxamt <> 0 " & _
                "and GS.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno = @vno and s1.vtyp = ''+ @vty +''; " & _
                "select G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt,G.CGSTAmt as camt," & _
                "G.SGSTAmt as samt,G.GSTCessAmt as csamt,G.HSNCode as hsn_sac,case when m.name is null or m.name = ''" & _
                " then 'DRUGS AND MEDICINES' else m.name end as [desc],'' as product_code, G.TotQty as qty,'PAC' as uqc,case when " & _
                "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nil_rtd," & _
                "case when (G.cgstper+G.sgstper+G.igstper) = 0 then 'Y' else 'N' end as exmpt," & _
                "case when Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nngst,'IP' as elg,G.IGSTAmt as tx_i,G.CGSTAmt as tx_c," & _
                "G.SGSTAmt as tx_s,G.GSTCessAmt as tx_cs from SP1Gst G" & _
                "  inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                " inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno)" & _
                " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and a.slcd = s1.slcd" & _
                " left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC')" & _
                " where (GS.vtype in ('ES') or (GS.vtype like 'DN' and (GS.Inout = 'I' or GS.Inout = '')) " & _
                "or (GS.vtype like 'PR' and S1.Rncn = '*')) and GS.Rcm = 'N' and GS.lorc <> 'I' and s1.Taxamt <> 0 and " & _
                " G.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno = @vno and s1.vtyp = ''+ @vty +'' end " & _
                " else if(@type='B2BR')  " & _
                "begin " & _
                "select a.Gstno as ctin,case when s1.acno = -1 then s1.Narr1 else a.Name end as cname,a.email as cemail," & _
                "''+ @gstvno +'' as cdi,case when (GS.GSTVnoparty = '' or GS.GSTVnoparty is null) then case when s1.PBillNo = '' or s1.PBillNo is null" & _
                " then convert(nvarchar(20),s1.vno) else s1.PBillNo end else GS.GSTVnoParty end as inum," & _
                "case when s1.GSTVnoPartyDt = '' or s1.GSTVnoPartyDt is null then replace(Convert(nvarchar,s1.PBillDt,103),'/','')" & _
                " else replace(Convert(nvarchar,s1.GSTVnoPartyDt,103),'/','') end as idt,GS.BillAmt as val,substring(a.statecode,1,2) " & _
                "as pos,'N' as rchrg,'' as self_inum,'N' as is_isd_self_inv,replace(Convert(nvarchar,GS.vdt,103),'/','') as entry_dt, '' as supply_dt,'' as pay_dt,'' as etin," & _
                "'N' as comptxp from SP1GstSumm GS  inner join Salepurchase1 s1 " & _
                " on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd" & _
                " left join acmextra ae  on (s1.acno=ae.code and s1.slcd = ae.slcd)" & _
                " where a.GSTno <> '' and GS.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno = @vno and s1.vtyp = ''+ @vty +''; " & _
                "select G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt,G.CGSTAmt as camt," & _
                "G.SGSTAmt as samt,G.GSTCessAmt as csamt,G.HSNCode as hsn_sac,case when m.name is null or m.name = '' then 'DRUGS AND MEDICINES'" & _
                " else m.name end as [desc],'' as product_code,G.TotQty as qty, 'PAC' as uqc,case when " & _
                "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nil_rtd," & _
                " case when (G.cgstper+G.sgstper+G.igstper) = 0 then 'Y' else 'N' end as exmpt,case when " & _
                "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nngst ,'CP' as elg,G.IGSTAmt as tx_i,G.CGSTAmt as tx_c," & _
                "G.SGSTAmt as tx_s,G.GSTCessAmt as tx_cs" & _
                " from SP1Gst G  inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                " inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) " & _
                "inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd" & _
                " left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC')" & _
                " where G.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno = @vno and s1.vtyp = ''+ @vty +'' end " & _
                " else " & _
                "begin " & _
                "select 'N' as is_imps, case when s1.acno = -1 then s1.Narr1 else a.Name end as cname," & _
                "a.email as cemail,''+ @gstvno +'' as cdi," & _
                "case when (GS.GSTVnoparty = '' or GS.GSTVnoparty is null) then case when s1.PBillNo = '' or s1.PBillNo is null " & _
                "then convert(nvarchar(20),s1.vno) else s1.PBillNo end else GS.GSTVnoParty end as inum,case when s1.GSTVnoPartyDt = '' or s1.GSTVnoPartyDt is null" & _
                " then replace(Convert(nvarchar,s1.PBillDt,103),'/','') else replace(Convert(nvarchar,s1.GSTVnoPartyDt,103),'/','') end" & _
                " as idt,GS.BillAmt as val,substring(a.statecode,1,2) as pos,'N' as rchrg,'' as self_inum,'N' as is_isd_self_inv,replace(Convert(nvarchar,GS.vdt,103),'/','') as entry_dt,'' as supply_dt," & _
                " '' as pay_dt,'' as etin,'N' as comptxp from SP1GstSumm GS  inner join Salepurchase1 s1" & _
                "  on (s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno)" & _
                " inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd" & _
                " left join acmextra ae  on (s1.acno=ae.code and s1.slcd = ae.slcd)" & _
                " where (a.GSTno = '' or a.GSTno is null) and" & _
                "  GS.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno =  @vno and s1.vtyp = ''+ @vty +''; " & _
                "select G.GSTOn as txval,Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper) as rt,G.IGSTAmt as iamt,G.CGSTAmt as camt," & _
                "G.SGSTAmt as samt,G.GSTCessAmt as csamt,G.HSNCode as hsn_sac,case when m.name is null or m.name = '' then 'DRUGS AND MEDICINES'" & _
                " else m.name end as [desc],'' as product_code,G.TotQty as qty, 'PAC' as uqc,case when " & _
                "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nil_rtd," & _
                " case when (G.cgstper+G.sgstper+G.igstper) = 0 then 'Y' else 'N' end as exmpt,case when " & _
                "Convert(decimal(18,0),G.cgstper+G.sgstper+G.igstper)=0 then 'Y' else 'N' End as nngst ,'IP' as elg,'' as tx_i,'' as tx_c," & _
                "'' as tx_s,'' as tx_cs" & _
                " from SP1Gst G  inner join SP1GstSumm GS  on (G.Vdt = GS.Vdt and G.vtype = GS.Vtype and G.Vno = GS.vno)" & _
                " inner join Salepurchase1 s1  on (s1.Vdt = G.Vdt and S1.vtyp = G.Vtype and S1.Vno = G.vno) " & _
                "inner join Acm a  on case when (s1.Trfac is null or s1.TrfAc = '') then Convert(nvarchar(10),s1.acno) else s1.TrfAc end" & _
                " = Convert(nvarchar(10),a.code) and  a.slcd = s1.slcd" & _
                " left join master m  on (G.HSNCode=m.altercode and G.CGSTPer = m.CGST and G.SGSTPer=m.SGST and G.IGSTPer = m.IGST and m.slcd = 'HC')" & _
                " where G.vdt between ''+ @dtfrom +'' and ''+ @dtto +'' and s1.vno =  @vno and s1.vtyp = ''+ @vty +'' End End"
            ' Installs GSTR2; a failure in either create is reported once, below.
            gda.InsertUpdateDeleteRecord(strSQL)
        Catch ex As Exception
            ' Only create failures reach this message; drop failures were already swallowed.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes both procedures. Each drop is guarded separately, so a missing GSTR1 does not stop
    ''' GSTR2 from being dropped.
    ''' </summary>
    Sub DropProcedure()
        Try
            gda.InsertUpdateDeleteRecord("drop PROCEDURE GSTR1")
        Catch ex As Exception

        End Try
        Try
            gda.InsertUpdateDeleteRecord("drop PROCEDURE GSTR2")
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>Turns green the grid rows lFirst to lLast of a batch the service has taken; with lTaggedOnly, only the tagged ones.</summary>
    Sub MarkSent(ByVal lGrid As DataGridView, ByVal lFirst As Integer, ByVal lLast As Integer, Optional ByVal lTaggedOnly As Boolean = False)
        ' The row range includes both ends and must lie within the grid's rows; for example,
        ' lFirst 0 and lLast 1999 colour 2000 rows.
        For lRow As Integer = lFirst To lLast
            ' OrElse skips reading the Tag cell when lTaggedOnly is False, so the grid needs a
            ' column named Tag only in tagged mode. The cell value is compared with True through
            ' late binding.
            If Not lTaggedOnly OrElse lGrid.Item("Tag", lRow).Value = True Then
                lGrid.Rows(lRow).DefaultCellStyle.ForeColor = Color.Green
                ' Setting the selection colour too keeps a selected row green rather than the
                ' default selection text colour.
                lGrid.Rows(lRow).DefaultCellStyle.SelectionForeColor = Color.Green
            End If
        Next
    End Sub
    ''' <summary>Quits an Excel that a failed export started and did not show, without asking to save.</summary>
    Sub QuitExcel(ByVal lExcel As Object)
        ' A Nothing reference is ignored, so callers can pass their variable even when creation
        ' never succeeded. Access is late bound through Object.
        If lExcel IsNot Nothing Then
            lExcel.DisplayAlerts = False
            lExcel.Quit()
        End If
    End Sub
    ' A date in the file name may hold slashes, which would name folders; they become dashes.
    Sub CreateTextFile(ByVal lFileName As String, ByVal lErrMessage As String, Optional lFlag As String = "ErrLog")
        ' The target folder is lFlag under the executable's folder (ErrLog by default) and is
        ' created on first use.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\" & lFlag) Then
            System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & lFlag)
        End If
        ' WriteAllText replaces any existing file with the same name, so a reused name keeps only
        ' the latest message.
        System.IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\" & lFlag & "\" & lFileName.Replace("/", "-"), lErrMessage)
    End Sub


    ''' <summary>
    ''' Restores a control's saved value from the Defaults table, keyed by form name and control
    ''' name. The first time a pair is seen, it inserts a row holding LField and returns without
    ''' touching the control. Later calls apply the stored DValue according to the control's type.
    ''' </summary>
    Sub PickDefaults(ByVal mFrm As Form, ByVal Txt As Object, Optional ByVal LField As String = "")
        On Error GoTo err1
        Dim strsql As String
        Dim rdoRecord As OleDb.OleDbDataReader
        ' Txt is typed Object, so check boxes, combo boxes and text controls are all reached
        ' through late binding.
        Dim tName As String = Txt.Name
        ' Form and control names go straight into the SQL text, so they must not contain a single
        ' quote.
        strsql = "select DValue from Defaults where FormName = '" & mFrm.Name & "' and Taxt = '" & tName & "'"
        rdoRecord = gda.GetRecords(strsql)
        If rdoRecord.HasRows = False Then
            ' The new row is what lets later UpdateDefaults calls for this control take effect,
            ' since that method only updates.
            strsql = "insert into Defaults(Formname,Taxt,DValue) values('" & mFrm.Name & "','" & tName & "','" & LField & "')"
            gda.InsertUpdateDeleteRecord(strsql)
            Exit Sub
        Else
            ' Every matching row is applied in turn, so with duplicate rows the last one read
            ' wins.
            While rdoRecord.Read
                ' A CheckBox gets DValue as its CheckState, a ComboBox as its SelectedIndex, and
                ' any other control as Text, matching how UpdateDefaults stores each kind. A combo
                ' value out of range raises an error that goes to the handler.
                If TypeOf (Txt) Is CheckBox Then
                    Txt.checkstate = rdoRecord.Item("DValue")
                ElseIf TypeOf (Txt) Is ComboBox Then
                    Txt.SelectedIndex = rdoRecord.Item("DValue")
                Else
                    Txt.Text = rdoRecord.Item("DValue")
                End If
            End While
        End If
        rdoRecord.Close()
        Exit Sub
' Errors only produce a message with the error number and description, and the method then ends.
err1:
        MsgBox(Err.Number & " " & Err.Description)
    End Sub
    ''' <summary>
    ''' Writes lErrMessage to lFileName, with slashes turned into dashes, inside a PurchaseDetails
    ''' folder next to the executable. CreateDirectory does nothing when the folder already exists,
    ''' and an existing file is overwritten.
    ''' </summary>
    Sub CreateTextFile1(ByVal lFileName As String, ByVal lErrMessage As String, Optional lFlag As String = "ErrLog")
        System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & "PurchaseDetails")
        System.IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\" & "PurchaseDetails" & "\" & lFileName.Replace("/", "-"), lErrMessage)
    End Sub
    ''' <summary>
    ''' Checks connectivity by opening a web request to a public site; a successful open returns
    ''' True. Any exception falls back to a ping test rather than returning False at once.
    ''' </summary>
    Function CheckForInternetConnection() As Boolean
        Try
            Using client = New WebClient()
                ' Only opening the stream matters; nothing is read, and both Using blocks dispose
                ' the stream and client on return.
                Using stream = client.OpenRead("http://www.google.com")

                    Return True
                End Using
            End Using
        Catch
            Return CheckInternetPing()
        End Try
    End Function
    ''' <summary>
    ''' Pings a public host once and returns True only for a Success reply. A timeout, an
    ''' unreachable host, or an exception such as a failed name lookup all give False.
    ''' </summary>
    Function CheckInternetPing() As Boolean
        Try
            Dim myPing As New System.Net.NetworkInformation.Ping
            Dim host As String = "google.com"
            ' VB array bounds are inclusive, so buffer(31) holds 32 zero bytes as the ping
            ' payload.
            Dim buffer(31) As Byte
            ' Waits at most 1000 ms, so this fallback can add about a second when the network is
            ' down.
            Dim timeout As Integer = 1000
            Dim pingOptions As New System.Net.NetworkInformation.PingOptions
            Dim reply As System.Net.NetworkInformation.PingReply = myPing.Send(host, timeout, buffer, pingOptions)
            Return (reply.Status = Net.NetworkInformation.IPStatus.Success)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves a control's current value into its Defaults row, using the same key as PickDefaults.
    ''' It only updates, so the row must already exist, normally created by PickDefaults; for a new
    ''' pair the UPDATE matches nothing and the value is not saved.
    ''' </summary>
    Sub UpdateDefaults(ByVal mFrm As Form, ByVal Txt As Object, Optional ByVal LField As String = "")
        On Error GoTo err1
        Dim strsql As String
        Dim tName As String = Txt.name
        Dim tVal As String
        If TypeOf (Txt) Is ComboBox Then
            ' Combo boxes are stored by SelectedIndex; for example, the third item saves 2, which
            ' PickDefaults later assigns back to SelectedIndex.
            tVal = "update Defaults set DValue='" & Txt.SelectedIndex & "' where Formname = '" & mFrm.Name & "' and Taxt = '" & tName & "'"

        Else
            ' Single quotes in the value are doubled so it fits inside the SQL literal; for
            ' example, it's is stored via it''s.
            tVal = "update Defaults set DValue='" & Replace(CStr(IIf(TypeOf (Txt) Is CheckBox, Txt.checkstate, Txt.text)), "'", "''") & "' where Formname = '" & mFrm.Name & "' and Taxt = '" & tName & "'"
        End If
        ' Errors while building or running the update go to the handler, which shows them and ends
        ' the method.
        gda.InsertUpdateDeleteRecord(tVal)
        Exit Sub
err1:
        MsgBox(Err.Number & " " & Err.Description)
    End Sub

    ''' <summary>
    ''' Builds zzTmpUploadGSTR for one GSTR-1 section in a flat layout, reading from
    ''' zzTmpUploadGSTR1, which must already hold the vouchers. Numbers become text through cstr and
    ''' dates become dd/mm/yyyy, and lAmendment adds original-invoice columns. Rows are chosen only
    ''' by GSTvno in the voucher list, and an unknown type leaves the statement empty. Returns True
    ''' after the statement runs; any exception is shown and gives False.
    ''' </summary>
    Public Function GSTRInvoiceDataKARVY(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String, ByVal type As String,
                                         ByVal lHsn As String, Optional ByVal lAmendment As Boolean = False) As Boolean
        Dim retData As Boolean = False
        Dim strSQLinv As String = String.Empty
        Try
            If type = "EXPORT" Then
                If lAmendment = True Then
                    ' Amendment export rows repeat the voucher's own number and date as both the
                    ' original and the current invoice; shippingbillcode becomes empty text when
                    ' rem2 is null.
                    strSQLinv = "select GSTvno as originalinvoiceno,format(vdt,'dd/mm/yyyy') as originalinvoicedate," & _
                        "processgstin,branchcode,PartyName as customername,  GSTvno as invoiceNo," & _
                        "format(vdt,'dd/mm/yyyy') as invoiceDate,cstr(Amt) as invoiceValue,'' as ecommercegstin," & _
                        "iif(isnull(rem2),'',rem2) as shippingbillcode,rem1 as shippingbillno,Format(Rem1dt,'dd/mm/yyyy') as shippingbilldate, '' as advancedocumentno," & _
                        "'' as advancedocumentdate,'' as advancedocumentamount,'' as advancedocumenttax," & _
                        "'' as Advancedocumentcess,'' as paymentofgst,  iif(cgstper+sgstper+IGSTPer = 0,'Exempt','Taxable') as isexempted," & _
                        "HSNCode as hsnsac,'' as description,  '' as productid,'PAC' as uqc,cstr(TotQty) as quantity," & _
                        "cstr(GSTOn) as taxablevalue,  cstr(IGSTPer) as igstRate,cstr(IGSTAmt) as igstAmount,'No' as cancelled " & _
                        "  into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in ( " & gstvno & ")"
                Else
                    ' The regular export row passes rem1 through val(), so only the leading digits
                    ' of a shipping bill number survive; for example, 123AB gives 123. isexempted
                    ' is Exempt when the three rates add to zero.
                    strSQLinv = "select  processgstin,branchcode,Partyname as customername,GSTvno as invoiceno, " & _
                        " format(vdt,'dd/mm/yyyy') as invoicedate,cstr(Amt) as invoicevalue," & _
                        " '' as ecommercegstin,iif(isnull(rem2),'',rem2) as shippingbillcode,val(rem1) as shippingbillno," & _
                        " format(Rem1dt,'dd/mm/yyyy')  as shippingbilldate,'' as advancedocumentno, " & _
                        " '' as advancedocumentdate,'' as advancedocumentamount,'' as advancedocumenttax," & _
                        "'' as Advancedocumentcess,  '' as paymentofgst,iif(cgstper+sgstper+IGSTPer = 0,'Exempt','Taxable') " & _
                        " as isexempted,HSNCode as hsnsac,'' as description, " & _
                        " '' as productid,'PAC' as uqc,cstr(TotQty) as quantity," & _
                        "cstr(GSTOn) as taxablevalue,  cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount,'NO' as cancelled " & _
                        " into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in ( " & gstvno & ")"
                End If
            ElseIf type = "CDN" Then
                ' Both note layouts set typeofnote to Debit for vtyp DN and Credit otherwise,
                ' blank the GSTIN when appdt is after the note date, and report amt01 plus taxamt
                ' as the total difference.
                If lAmendment = True Then
                    ' Amendment notes take the original invoice number from gstvno, then
                    ' GSTVNOParty, then empty text, and its date from mRefVdt, then GSTVnoPartyDT,
                    ' then vdt. isExmpted is always Taxable here.
                    strSQLinv = " select processgstin,branchcode,iif(appdt > vdt,'', GSTNo) as gstin,PartyName as customername, " & _
                        " iif(vtyp = 'DN','Debit','Credit') as typeofnote,GstVno as originaldcnoteno," & _
                        "format(Vdt,'dd/mm/yyyy') as originaldcnotedate,Gstvno as reviseddcnoteno," & _
                        "format(vdt,'dd/mm/yyyy') as reviseddcnotedate,  cstr(amt01+taxamt) as totaldiffvalue, " & _
                        "iif(vtyp = 'DN','Correction in Invoice',iif(vtyp = 'CN','Change in POS','Sales Return')) as reasonfornote, " & _
                        " iif(vtyp = 'DN','Correction in Invoice',iif(vtyp = 'CN','Change in POS','Sales Return')) as reasonfornotetxt, " & _
                        " iif(gstvno = '' or gstvno is null,iif(GSTVNOParty = '' or GSTVNOParty is null,'',GSTVNOParty),gstvno) as originalinvno, " & _
                        " iif(mRefVdt is null,iif(GSTVnoPartyDT is null,format(vdt,'dd/mm/yyyy'),format(GSTVnoPartyDT,'dd/mm/yyyy')), " & _
                        " format(mRefVdt,'dd/mm/yyyy')) as originalinvdate, " & _
                        " Left(statecode,2) as pos,cstr(Amt) as InvoiceValue," & _
                        "'Taxable' as isExmpted,HSNCode as hsnsac,'' as description,'' as productid,'PAC' as uqc,cstr(TotQty) as quantity," & _
                        "cstr(GSTOn) as diffvalue,  cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount,cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " & _
                        " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount,cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled,'B2B' as TypeofInvoice " & _
                        " into zzTmpUploadGSTR from zzTmpUploadGSTR1 where GSTvno in ( " & gstvno & ")"
                Else
                    ' Regular notes read the original invoice from RefGstVno and RefGstVdt.
                    ' TypeofInvoice is B2CS when GSTNo is empty or appdt is after the note date,
                    ' and B2B otherwise.
                    strSQLinv = "select processgstin,branchcode,iif(appdt > vdt,'',GSTNo) as gstin,Partyname as customername, " & _
                        " iif(vtyp = 'DN','Debit','Credit') as typeofnote, " & _
                        " GstVno as reviseddcnoteno, " & _
                        " format(Vdt,'dd/mm/yyyy') as reviseddcnotedate,cstr(amt01+taxamt) as totaldiffvalue, " & _
                        "iif(vtyp = 'DN','Correction in Invoice',iif(vtyp = 'CN','Change in POS','Sales Return')) as reasonfornote, " & _
                        " iif(vtyp = 'DN','Correction in Invoice',iif(vtyp = 'CN','Change in POS','Sales Return')) as reasonfornotetxt, " & _
                        " RefGstVno as originalinvno, " & _
                        " format(RefGstVdt,'dd/mm/yyyy') as originalinvdate, " & _
                        " Left(statecode,2) as pos,cstr(Amt) as invoiceValue,iif(cgstper+sgstper+IGSTPer = 0,'Exempt','Taxable') as isexempted,HSNCode as hsnsac,'' as description," & _
                        "'' as productID,'PAC' as uqc,cstr(TotQty) as quantity," & _
                        "cstr(GSTOn) as diffvalue,  cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount,cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " & _
                        " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount,cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled,iif(GSTNo='' or appdt > vdt,'B2CS','B2B') as TypeofInvoice  " & _
                        " into zzTmpUploadGSTR from zzTmpUploadGSTR1 WHERE GSTvno in ( " & gstvno & ")"

                End If
            ElseIf type = "B2B" Then
                ' invtype is R for a party with a GSTIN and empty otherwise; reversecharge is
                ' always '0'.
                If lAmendment = True Then
                    strSQLinv = "select  processgstin,branchcode,statecode,Partyname as customername,Gstno as customergstin,GSTvno as invoiceno," & _
                        "Format(vdt,'dd/mm/yyyy')  as invoicedate,cstr(Amt) as invoicevalue, " & _
                        " Left(statecode,2) as pos,iif(GSTNo = '','','R') as invtype,'0' as reversecharge,'' as ecommercegstin,'' as advancedocumentno,'' as advancedocumentdate," & _
                        "'' as advancedocumentamount,'' as advancedocumenttax,'' as Advancedocumentcess,iif(Cgstper+Sgstper+IGSTPer = 0,'Exempt','Taxable') as isexempted," & _
                        "HSNCode as hsnsac,'' as description,  '' as productid,'PAC' as uqc,cstr(TotQty) as quantity,cstr(GSTOn) as taxablevalue," & _
                        "cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount,cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " & _
                        " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount,cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled  " & _
                        " into zzTmpUploadGSTR  " & _
                        " from zzTmpUploadGSTR1 WHERE  GSTvno in ( " & gstvno & ")"
                Else
                    strSQLinv = "select  processgstin,branchcode,statecode,Partyname as customername,Gstno as customergstin,GSTvno as invoiceno," & _
                       "Format(vdt,'dd/mm/yyyy')  as invoicedate,cstr(Amt) as invoicevalue, " & _
                       " Left(statecode,2) as pos,iif(GSTNo = '','','R') as invtype,'0' as reversecharge,'' as ecommercegstin,'' as advancedocumentno,'' as advancedocumentdate," & _
                       "'' as advancedocumentamount,'' as advancedocumenttax,'' as Advancedocumentcess,iif(Cgstper+Sgstper+IGSTPer = 0,'Exempt','Taxable') as isexempted," & _
                       "HSNCode as hsnsac,'' as description,  '' as productid,'PAC' as uqc,cstr(TotQty) as quantity,cstr(GSTOn) as taxablevalue," & _
                       "cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount,cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " & _
                       " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount,cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled  " & _
                       " into zzTmpUploadGSTR  " & _
                       " from zzTmpUploadGSTR1 WHERE  GSTvno in ( " & gstvno & ")"
                End If

            ElseIf type = "B2C" Then
                ' B2C rows leave customergstin, originalgstin and invtype empty and reuse the
                ' voucher number and date in both the original and current invoice columns.
                If lAmendment = True Then
                    strSQLinv = "select processgstin,branchcode,Left(statecode,2) as statecode,PartyName as customername,'' as customergstin,GSTvno as originalinvoiceno,format(vdt,'dd/mm/yyyy') as originalinvoicedate,'' as originalgstin, " & _
                    " GSTvno as invoiceNo,format(vdt,'dd/mm/yyyy')  as invoiceDate,cstr(Amt) as invoicevalue, " & _
                    " Left(statecode,2) as pos,'' as invtype,'0' as reversecharge,'' as ecommercegstin,'' as advancedocumentno,'' as advancedocumentdate," & _
                    "'' as advancedocumentamount,'' as advancedocumenttax,'' as Advancedocumentcess,iif(cgstper+sgstper+IGSTPer = 0,'Exempt','Taxable') as isexempted," & _
                    "HSNCode as hsnsac,'' as description,  '' as productid,'PAC' as uqc,cstr(TotQty) as quantity,cstr(GSTOn) as taxablevalue," & _
                    "cstr(iGSTPer) as igstrate,cstr(IGSTAmt) as igstamount,cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " & _
                    " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount,cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled " & _
                    " into zzTmpUploadGSTR  " & _
                    " from zzTmpUploadGSTR1 where GSTvno in ( " & gstvno & ")"
                Else
                    strSQLinv = "select processgstin,branchcode,Left(statecode,2) as statecode,PartyName as customername,'' as customergstin,GSTvno as originalinvoiceno,format(vdt,'dd/mm/yyyy') as originalinvoicedate,'' as originalgstin, " & _
                    " GSTvno as invoiceNo,format(vdt,'dd/mm/yyyy') as invoiceDate,cstr(Amt) as invoicevalue, " & _
                    " Left(statecode,2) as pos,'' as invtype,'0' as reversecharge,'' as ecommercegstin,'' as advancedocumentno,'' as advancedocumentdate," & _
                    "'' as advancedocumentamount,'' as advancedocumenttax,'' as Advancedocumentcess,iif(cgstper+sgstper+IGSTPer = 0,'Exempt','Taxable') as isexempted," & _
                    "HSNCode as hsnsac,'' as description,  '' as productid,'PAC' as uqc,cstr(TotQty) as quantity,cstr(GSTOn) as taxablevalue," & _
                    "cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount,cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " & _
                    " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount,cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount,'No' as cancelled into zzTmpUploadGSTR " & _
                    " from zzTmpUploadGSTR1 " & _
                    "where GSTvno in ( " & gstvno & ")"
                End If

            End If
            ' Runs one statement only. The result reflects whether it ran without an exception,
            ' not how many rows it selected.
            gda.InsertUpdateDeleteRecord(strSQLinv)
            retData = True
        Catch ex As Exception
            retData = False
            MsgBox(ex.Message)
        End Try
        Return retData
    End Function
    ''' <summary>
    ''' The purchase-side builder for the flat layout. IMPG reads the base tables, while CDN, B2BR
    ''' and B2BUR read zzTmpUploadGSTR2, which must already hold the purchase rows. gGSTNo and
    ''' gBranch are spliced in as literal processgstin and branchcode values, and rows are picked by
    ''' GSTvnoParty in the voucher list.
    ''' </summary>
    Public Function GSTR2InvoiceData_Karvy(ByVal dtfrom As String, ByVal dtto As String, ByVal gstvno As String, ByVal type As String, ByVal lHsn As String, ByVal ldtype As Boolean) As Boolean
        Dim retData As Boolean = False
        Dim lDate As String = ""
        Dim strSQLinv As String = String.Empty
        ' lDate names a bare column, vdt or pbilldt, so that column must exist in the table each
        ' query reads.
        If ldtype = True Then
            lDate = "vdt"
        ElseIf ldtype = False Then
            lDate = "pbilldt"
        End If
        Try
            If type = "IMPG" Then
                ' sbnum is GSTVNOParty, or PBillNo when that is empty, with null turned into empty
                ' text. The account join here is a plain acno and slcd match without the TrfAc
                ' rule, and only summary rows of vtype 'SE' are read.
                strSQLinv = " select iif(s1.acno = -1,s1.Narr1,a.Name) as cname,a.email as cemail,s1.GSTvno as cdi," & _
                      "iif(s1.GSTVNOParty = '' or s1.GSTVNOParty is null,iif(isnull(s1.Pbillno),'',s1.Pbillno)," & _
                      "iif(isnull(s1.GSTVNOParty),'',s1.GSTVNOParty)) as sbnum, format(" & lDate & ",'dd/mm/yyyy')  as sbdt,GS.BillAmt as val,'' as entry_dt," & _
                      "'' as sbpcode, 'WOPAY' as ex_tp,'N' as comptxp,'" & gBranch & "' as div," &
                      "iif(s1.localcent='C','INTER','INTRA') as sply_ty into zzTmpUploadGSTR " & _
                      "from (((SP1GstSumm GS  " & _
                      "inner join Salepurchase1 s1 on s1.Vdt = GS.Vdt and S1.vtyp = GS.Vtype and S1.Vno = GS.vno) " & _
                      "inner join Acm a on s1.acno = a.code and s1.slcd = a.slcd) left join acmextra ae on s1.acno=ae.code) " & _
                      "where GS.vtype in ('SE') and GS.vdt between #" & dtfrom & "# and #" & dtto & "#" & _
                      " and s1.GSTvnoparty in ( " & gstvno & ")"
            ElseIf type = "CDN" Then
                ' Skips rows whose RefGstVno is empty and formats the difference to two decimals
                ' (for example, 100 + 18 gives 118.00). Credit eligibility is 'ip', and typeofnote
                ' is Debit for DN and Credit otherwise.
                strSQLinv = "select '" & gGSTNo & "'  as processgstin,'" & gBranch & "' as branchcode,iif(appdt > vdt,'',GSTNo) as gstin, " & _
                       " iif(vtyp = 'DN','Debit','Credit') as typeofnote,PartyName as name, " & _
                       " 'No' as compositedealer," & _
                       "GSTVNOParty as reviseddcnoteno, " & _
                       " format(" & lDate & ",'dd/mm/yyyy') as reviseddcnotedate, " & _
                       " cstr(format(amt01+taxamt,'0.00')) as totaldiffvalue, " & _
                       " iif(vtyp = 'DN','Correction in Invoice',iif(vtyp = 'CN','Change in POS','Sales Return')) as reasonfornote, " & _
                       " iif(vtyp = 'DN','Correction in Invoice',iif(vtyp = 'CN','Change in POS','Sales Return')) as reasonfornotetxt,'' as totaltaxitc, " & _
                        " RefGstvno as originalinvno, " & _
                        " format(RefGstvdt,'dd/mm/yyyy') as originalinvdate, " & _
                       " Left(statecode,2) as pos,cstr(Amt) as invoiceValue,'Taxable' as isexempted, " & _
                       " HSNCode as hsnsac,'' as description,'PAC' as uqc,cstr(TotQty) as quantity, " & _
                       " cstr(GSTOn) as diffvalue,  cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount, " & _
                       " cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " & _
                       " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount, " & _
                       " cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount ,'ip' as eligibilityforitc, " & _
                       " '' as itcigstRate,'' as itccgstRate,'' as itcsgstRate,'' as itcutgstRate,'' as itcCessRate,'NO' as cancelled " & _
                       " INTO zzTmpUploadGSTR from zzTmpUploadGSTR2 where GSTvnoParty in ( " & gstvno & ") and RefGstVno <> '' "
            ElseIf type = "B2BR" Then

                ' Uses GSTVnoParty as the invoice number, uqc 'Bdl' instead of PAC, and the lDate
                ' column as the invoice date. gstinInvoiceType is R only when GSTNo is not empty.
                strSQLinv = " select  '" & gGSTNo & "'  as processgstin,'" & gBranch & "' as branchcode,Gstno as supplierGSTIN, " &
                                " iif(GSTNo = '','','R') as gstinInvoiceType,PartyName as supplierName, " &
                                " GSTVnoParty as invoiceNo,format(" & lDate & ",'dd/mm/yyyy') as invoiceDate, " &
                                " '' as totaltaxablevalue,cstr(Amt) as totalinvoicevalue,'' as totaltaxitc, " &
                                " Left(statecode,2) as pos,'NO' as reversecharge,'' as supplyreversecharge,'' as advancedocumentno,'' as advancedocumentdate,'Taxable' as isexmpted, " &
                                " HSNCode as hsnsac,'' as description,'' as productcode,'Bdl' as uqc,cstr(TotQty) as quantity,cstr(GSTOn) as taxablevalue, " &
                                " cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount, " &
                                " cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " &
                                " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount, " &
                                " cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount ,'ip' as eligibilityforitc, " &
                                " '' as itcigstRate,'' as itccgstRate,'' as itcsgstRate,'' as itcutgstRate,'' as itcCessRate,'NO' as cancelled,'NO' as compositedealer " &
                                " into zzTmpUploadGSTR from zzTmpUploadGSTR2 where GSTvnoParty in ( " & gstvno & ") "
            ElseIf type = "B2BUR" Then
                ' Reads the same columns from the same table; only the type string selects this
                ' branch.
                strSQLinv = " select  '" & gGSTNo & "'  as processgstin,'" & gBranch & "' as branchcode,Gstno as supplierGSTIN, " &
                                " iif(GSTNo = '','','R') as gstinInvoiceType,PartyName as supplierName, " &
                                " GSTVnoParty as invoiceNo,format(" & lDate & ",'dd/mm/yyyy') as invoiceDate, " &
                                " '' as totaltaxablevalue,cstr(Amt) as totalinvoicevalue,'' as totaltaxitc, " &
                                " Left(statecode,2) as pos,'NO' as reversecharge,'' as supplyreversecharge,'' as advancedocumentno,'' as advancedocumentdate,'Taxable' as isexmpted, " &
                                " HSNCode as hsnsac,'' as description,'' as productcode,'Bdl' as uqc,cstr(TotQty) as quantity,cstr(GSTOn) as taxablevalue, " &
                                " cstr(IGSTPer) as igstrate,cstr(IGSTAmt) as igstamount, " &
                                " cstr(CGSTPer) as cgstrate,cstr(CGSTAmt) as cgstamount, " &
                                " cstr(SGSTPer) as sgstrate,cstr(SGSTAmt) as sgstamount, " &
                                " cstr(GSTCessAmt) as cessamount,'' as utgstrate,'' as utgstamount ,'ip' as eligibilityforitc, " &
                                " '' as itcigstRate,'' as itccgstRate,'' as itcsgstRate,'' as itcutgstRate,'' as itcCessRate,'NO' as cancelled,'NO' as compositedealer " &
                                " into zzTmpUploadGSTR from zzTmpUploadGSTR2 where GSTvnoParty in ( " & gstvno & ") "
            End If
            ' Runs the single statement; as with the other builders, the target table must not
            ' exist yet.
            gda.InsertUpdateDeleteRecord(strSQLinv)
            retData = True
        Catch ex As Exception
            retData = False
            MsgBox(ex.Message)
        End Try
        Return retData
    End Function

End Module
