-- The accounting database's tables as DorreTra reads and writes them (only the columns the program uses), in T-SQL.
-- Text compares case-insensitively under the server's default collation.

CREATE TABLE control (
    Compname1 nvarchar(100), Address nvarchar(100), Address1 nvarchar(100), City nvarchar(50), Pin int,
    StateCode nvarchar(10), GSTNo nvarchar(15), branch nvarchar(50), fyearfrom datetime, fyearto datetime);

CREATE TABLE tpsettings (
    TPName nvarchar(50), UserID nvarchar(50), Pword nvarchar(50), Token nvarchar(max), WebSync nvarchar(250),
    [Interval] int, Group_Org nvarchar(50) NOT NULL DEFAULT '');

CREATE TABLE Defaults (FormName nvarchar(50), Taxt nvarchar(50), DValue nvarchar(250));

-- slcd: HC HSN codes (altercode = HSN, rates), SM salesmen, AR areas, RT routes
CREATE TABLE master (
    code int, slcd nvarchar(2), altercode nvarchar(20), name nvarchar(100),
    cgst decimal(9,2), sgst decimal(9,2), igst decimal(9,2));

CREATE TABLE Acm (
    code int, slcd nvarchar(2), altercode nvarchar(20), name nvarchar(100), address nvarchar(100), address1 nvarchar(100),
    address2 nvarchar(100), address3 nvarchar(100), email nvarchar(100), GSTNo nvarchar(15), statecode nvarchar(10), lorc nvarchar(1));

-- appdt: the date from which the party's GSTIN applies
CREATE TABLE acmextra (code int, slcd nvarchar(2), appdt datetime, city nvarchar(50), PIN int);

CREATE TABLE Salepurchase1 (
    vdt datetime, vtyp nvarchar(2), vno int, trntype nvarchar(2), acno int, slcd nvarchar(2), slcd1 nvarchar(2),
    TrfAc nvarchar(10), localcent nvarchar(1), status nvarchar(1), GSTvno nvarchar(30), GSTVnoParty nvarchar(30),
    GSTVnoPartyDT datetime, PBillNo nvarchar(30), PBillDt datetime, amt decimal(18,2), amt01 decimal(18,2),
    taxamt decimal(18,2), Narr1 nvarchar(100), Rem1 nvarchar(50), Rem1dt datetime, Rem2 nvarchar(50),
    mRefVdt datetime, mRefVtype nvarchar(2), mRefVno int, Sman int, Area int, Route int, Rncn nvarchar(1));

CREATE TABLE Salepurchase2 (vdt datetime, vtype nvarchar(2), vno int, PBillNo nvarchar(30));

CREATE TABLE SP1GstSumm (
    vdt datetime, vtype nvarchar(2), vno int, GSTvno nvarchar(30), GSTVnoParty nvarchar(30), BillAmt decimal(18,2),
    CGSTTax decimal(18,2), SGSTTax decimal(18,2), IGSTTax decimal(18,2), GSTTCess decimal(18,2),
    Lorc nvarchar(1), Rcm nvarchar(1), Inout nvarchar(1),
    IDResult nvarchar(1) NOT NULL DEFAULT '', TransId bigint NOT NULL DEFAULT 0, UploadMsg nvarchar(250) NOT NULL DEFAULT '');

CREATE TABLE SP1Gst (
    vdt datetime, vtype nvarchar(2), vno int, HSNCode nvarchar(20), CGSTPer decimal(9,2), SGSTPer decimal(9,2),
    IGSTPer decimal(9,2), GSTOn decimal(18,2), CGSTAmt decimal(18,2), SGSTAmt decimal(18,2), IGSTAmt decimal(18,2),
    GSTCessPer decimal(9,2), GSTCessAmt decimal(18,2), TotQty decimal(18,3));

-- purchase vouchers entered as journals (VP) carry the supplier here
CREATE TABLE trndet (
    vdt datetime, vtype nvarchar(2), vno int, suppname nvarchar(100), statecode nvarchar(10), GSTNo nvarchar(15),
    dramt decimal(18,2), PBillNo nvarchar(30), PBillDt datetime);

CREATE TABLE fifo (vdt datetime, vtype nvarchar(2), vno int, PBillNo nvarchar(30));

CREATE TABLE Billost (vdt datetime, vtype nvarchar(2), vno int, PBillNo nvarchar(30));

CREATE TABLE state (Name nvarchar(50), AlterCode nvarchar(10));

CREATE TABLE eWayBillDet (
    TrnNo int, TrnDt datetime, DocNo nvarchar(30), Vdt datetime, Vtype nvarchar(2), Vno int, Amt decimal(18,2),
    Taxable decimal(18,2), Tax decimal(18,2), Acno int, To_OtherPartyCode nvarchar(20), To_OtherPartyName nvarchar(100),
    To_GSTIN nvarchar(15), To_Address1 nvarchar(100), To_Address2 nvarchar(250), To_Place nvarchar(50), To_PinCode int,
    To_State nvarchar(10), Uid nvarchar(50), IdResult nvarchar(1), UploadMsg nvarchar(250));

CREATE TABLE eWayBillSumm (
    TrnNo int, TrnDt datetime, SupplyType nvarchar(50), SubType nvarchar(50), DocType nvarchar(50),
    From_OtherPartyName nvarchar(100), From_GSTIN nvarchar(15), From_Address1 nvarchar(100), From_Address2 nvarchar(100),
    From_Place nvarchar(50), From_PinCode nvarchar(10), From_State nvarchar(50), TransMode nvarchar(20),
    DistanceLevel nvarchar(10), TransCode int, TransAlterCode nvarchar(20), TransName nvarchar(100), TransId nvarchar(20),
    TransDocNo nvarchar(20), TransDate datetime, VehicleNo nvarchar(20), Uid nvarchar(50));
