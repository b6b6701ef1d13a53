-- Schema of esdata.mdb in Access SQL: the tables and the columns that SolleVex reads or writes.
CREATE TABLE control (Compname1 Text(100), branch Text(50), fyearfrom DateTime, fyearto DateTime, gstno Text(15));
CREATE TABLE tpsettings (TPName Text(50), UserID Text(50), Pword Text(50), Token Text(255), Group_Org Text(50), WebSync Text(255), [Interval] Integer);
CREATE TABLE Defaults (FormName Text(50), Taxt Text(50), DValue Text(255));
CREATE TABLE master (code Long, slcd Text(2), altercode Text(20), name Text(100), cgst Double, sgst Double, igst Double);
CREATE TABLE Acm (code Long, slcd Text(2), altercode Text(20), name Text(100), email Text(100), statecode Text(30), GSTNo Text(15), lorc Text(1));
CREATE TABLE acmextra (code Long, slcd Text(2), appdt DateTime, gsttype Text(1));
CREATE TABLE Salepurchase1 (vdt DateTime, vtyp Text(2), vno Long, trntype Text(2), acno Long, slcd Text(2), slcd1 Text(2), Narr1 Text(100), TrfAc Text(10), localcent Text(1), status Text(1), amt Double, amt01 Double, taxamt Double, GSTvno Text(20), GSTVNOParty Text(20), GSTVnoPartyDT DateTime, mRefVdt DateTime, mRefvtype Text(2), mRefVno Long, rem1 Text(50), rem2 Text(50), rem1dt DateTime, pbillno Text(20), pbilldt DateTime, rncn Text(1));
CREATE TABLE Salepurchase2 (vdt DateTime, vtype Text(2), vno Long, pbillno Text(20));
CREATE TABLE SP1GstSumm (vdt DateTime, vtype Text(2), vno Long, BillAmt Double, Lorc Text(1), Rcm Text(1), Inout Text(1), CGSTtax Double, SGSTtax Double, IGSTTax Double, GSTvno Text(20), GSTVnoParty Text(20), IDResult Text(1), UploadMsg Text(250), TransId Long);
CREATE TABLE SP1Gst (vdt DateTime, vtype Text(2), vno Long, HSNCode Text(10), TotQty Double, GSTOn Double, CGSTPer Double, SGSTPer Double, IGSTPer Double, CGSTAmt Double, SGSTAmt Double, IGSTAmt Double, GSTCessPer Double, GSTCessAmt Double);
CREATE TABLE trndet (vdt DateTime, vtype Text(2), vno Long, suppname Text(100), statecode Text(30), GSTNo Text(15), dramt Double, pbillno Text(20), pbilldt DateTime);
CREATE TABLE fifo (vdt DateTime, vtype Text(2), vno Long, pbillno Text(20));
CREATE TABLE Billost (vdt DateTime, vtype Text(2), vno Long, pbillno Text(20));
