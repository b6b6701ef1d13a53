-- SQL Server stand-in data: sample accounting rows (T-SQL) that a new DorreTra database starts with, for November/December 2026.

INSERT INTO control (Compname1, Address, Address1, City, Pin, StateCode, GSTNo, branch, fyearfrom, fyearto)
VALUES ('Dorre Demo Traders', '12 Ring Road', 'Lajpat Nagar', 'New Delhi', 110024, '07', '07AABCD1234E1ZA', 'Delhi', '01-Apr-2026', '31-Mar-2027');

INSERT INTO state (Name, AlterCode) VALUES
('Jammu and Kashmir', '01'), ('Himachal Pradesh', '02'), ('Punjab', '03'), ('Chandigarh', '04'), ('Uttarakhand', '05'),
('Haryana', '06'), ('Delhi', '07'), ('Rajasthan', '08'), ('Uttar Pradesh', '09'), ('Bihar', '10'), ('Sikkim', '11'),
('Arunachal Pradesh', '12'), ('Nagaland', '13'), ('Manipur', '14'), ('Mizoram', '15'), ('Tripura', '16'), ('Meghalaya', '17'),
('Assam', '18'), ('West Bengal', '19'), ('Jharkhand', '20'), ('Odisha', '21'), ('Chhattisgarh', '22'), ('Madhya Pradesh', '23'),
('Gujarat', '24'), ('Dadra and Nagar Haveli and Daman and Diu', '26'), ('Maharashtra', '27'), ('Karnataka', '29'), ('Goa', '30'),
('Lakshadweep', '31'), ('Kerala', '32'), ('Tamil Nadu', '33'), ('Puducherry', '34'), ('Andaman and Nicobar Islands', '35'),
('Telangana', '36'), ('Andhra Pradesh', '37'), ('Ladakh', '38'), ('Other Country', '96'), ('Other Territory', '97');

-- HSN codes with their rates (HC), a salesman (SM), an area (AR), a route (RT) and a transporter (TM)
INSERT INTO master (code, slcd, altercode, name, cgst, sgst, igst) VALUES
(1, 'HC', '30049099', 'MEDICAMENTS IN MEASURED DOSES', 6, 6, 12),
(2, 'HC', '30069200', 'PHARMACEUTICAL GOODS', 9, 9, 18),
(3, 'HC', '30039090', 'AYURVEDIC MEDICAMENTS', 2.5, 2.5, 5),
(4, 'HC', '48191010', 'CARTONS OF CORRUGATED PAPER', 0, 0, 0),
(5, 'HC', '99681900', 'COURIER SERVICES', 9, 9, 18),
(1, 'SM', 'SM1', 'RAKESH VERMA', 0, 0, 0),
(1, 'AR', 'AR1', 'SOUTH DELHI', 0, 0, 0),
(1, 'RT', 'RT1', 'RING ROAD ROUTE', 0, 0, 0),
(1, 'TM', 'T01', 'SPEED ROADWAYS', 0, 0, 0);

-- Customers (CL): registered in Delhi and Haryana, unregistered, an importer abroad, a party registered from
-- 20-Nov-2026 and the cash account (-1). Suppliers (SU): registered in Delhi and Maharashtra, unregistered, abroad.
INSERT INTO Acm (code, slcd, altercode, name, address, address1, address2, address3, email, GSTNo, statecode, lorc) VALUES
(-1, 'CL', 'CASH', 'CASH', '', '', '', '', '', '', '07', 'L'),
(101, 'CL', 'C101', 'Sharma Medical Store', '14 Main Bazar', 'Karol Bagh', '', 'New Delhi', 'sharma.med@example.in', '07AAFCS5678K1ZQ', '07', 'L'),
(102, 'CL', 'C102', 'Gupta Pharma Distributors', 'Plot 22 Sector 18', 'Udyog Vihar', '', 'Gurugram', 'gupta.pharma@example.in', '06AACCG4321M1ZP', '06', 'C'),
(103, 'CL', 'C103', 'Anita Chemist', '7 Lajpat Nagar Market', '', '', 'New Delhi', '', '', '07', 'L'),
(104, 'CL', 'C104', 'City Care Clinic', 'B-12 Sector 62', '', '', 'Noida', 'citycare@example.in', '', '09', 'C'),
(105, 'CL', 'C105', 'Global Health Imports LLC', 'PO Box 4411', 'Jebel Ali', '', 'Dubai', 'orders@ghi.example.ae', '', '96', 'C'),
(106, 'CL', 'C106', 'New Life Pharmacy', '3 Rajouri Garden', '', '', 'New Delhi', 'newlife@example.in', '07AAGPN2468Q1Z1', '07', 'L'),
(201, 'SU', 'S201', 'Mehta Drug House', '45 Bhagirath Palace', 'Chandni Chowk', '', 'Delhi', 'mehta.dh@example.in', '07AAFFM2244D1ZP', '07', 'L'),
(202, 'SU', 'S202', 'Kumar Pharmaceuticals', 'Unit 5 MIDC', 'Andheri East', '', 'Mumbai', 'sales@kumarpharma.example.in', '27AABCK9753L1ZY', '27', 'C'),
(203, 'SU', 'S203', 'Ramesh Packaging', '12 Okhla Phase 2', '', '', 'New Delhi', '', '', '07', 'L'),
(204, 'SU', 'S204', 'Overseas Pharma GmbH', 'Industriestrasse 9', '', '', 'Frankfurt', 'export@opg.example.de', '', '96', 'I');

INSERT INTO acmextra (code, slcd, appdt, city, PIN) VALUES
(-1, 'CL', NULL, '', NULL), (101, 'CL', '01-Jul-2017', 'New Delhi', 110005), (102, 'CL', '01-Jul-2017', 'Gurugram', 122015),
(103, 'CL', NULL, 'New Delhi', 110024), (104, 'CL', NULL, 'Noida', 201301), (105, 'CL', NULL, 'Dubai', NULL),
(106, 'CL', '20-Nov-2026', 'New Delhi', 110027), (201, 'SU', '01-Jul-2017', 'Delhi', 110006), (202, 'SU', '01-Jul-2017', 'Mumbai', 400093),
(203, 'SU', NULL, 'New Delhi', 110020), (204, 'SU', NULL, 'Frankfurt', NULL);

-- Sales: B2B (S1/1, S1/2, S1/6, S1/8 in December), B2C (S1/3, S2/4 over 2.5 lakh inter-state, S1/5 billed before the
-- party's GSTIN applied, S1/7 cash), export (SE/1), credit note (CN/1), debit note (DN/1), sales return (R1/1).
-- Purchases: B2B registered (PB/1, PB/2, journal VP/1 in trndet), unregistered (PB/3), import (PB/4), credit note
-- from a supplier (CN/2), purchase return (PR/1).
INSERT INTO Salepurchase1 (vdt, vtyp, vno, trntype, acno, slcd, slcd1, TrfAc, localcent, status, GSTvno, GSTVnoParty, GSTVnoPartyDT,
    PBillNo, PBillDt, amt, amt01, taxamt, Narr1, Rem1, Rem1dt, Rem2, mRefVdt, mRefVtype, mRefVno, Sman, Area, Route, Rncn) VALUES
('01-Nov-2026', 'S1', 1, 'SA', 101, 'CL', 'SA', '', 'L', '', 'DT/0001', '', NULL, '', NULL, 13560, 12000, 1560, '', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('05-Nov-2026', 'S1', 2, 'SA', 102, 'CL', 'SA', '', 'C', '', 'DT/0002', '', NULL, '', NULL, 28000, 25000, 3000, '', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('08-Nov-2026', 'S1', 3, 'SA', 103, 'CL', 'SA', '', 'L', '', 'DT/0003', '', NULL, '', NULL, 4200, 4000, 200, '', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('10-Nov-2026', 'S2', 4, 'SA', 104, 'CL', 'SA', '', 'C', '', 'DT/0004', '', NULL, '', NULL, 336000, 300000, 36000, '', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('05-Nov-2026', 'S1', 5, 'SA', 106, 'CL', 'SA', '', 'L', '', 'DT/0005', '', NULL, '', NULL, 5600, 5000, 600, '', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('25-Nov-2026', 'S1', 6, 'SA', 106, 'CL', 'SA', '', 'L', '', 'DT/0006', '', NULL, '', NULL, 8960, 8000, 960, '', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('12-Nov-2026', 'SE', 1, 'SA', 105, 'CL', 'SA', '', 'C', '', 'EX/0001', '', NULL, '', NULL, 50000, 50000, 0, '', '7654321', '14-Nov-2026', 'INDEL4', NULL, '', 0, 1, 1, 1, ''),
('15-Nov-2026', 'S1', 7, 'SA', -1, 'CL', 'SA', '', 'L', '', 'DT/0007', '', NULL, '', NULL, 1680, 1500, 180, 'Walk-in: Ravi Kumar', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('20-Nov-2026', 'CN', 1, 'CN', 101, 'CL', 'SA', '', 'L', '', 'CN/0001', '', NULL, '', NULL, 1120, 1000, 120, '', '', NULL, '', '01-Nov-2026', 'S1', 1, 1, 1, 1, ''),
('22-Nov-2026', 'DN', 1, 'DN', 102, 'CL', 'SA', '', 'C', '', 'DN/0001', '', NULL, '', NULL, 2240, 2000, 240, '', '', NULL, '', '05-Nov-2026', 'S1', 2, 1, 1, 1, ''),
('24-Nov-2026', 'R1', 1, 'SR', 103, 'CL', 'SA', '', 'L', '', 'SR/0001', '', NULL, '', NULL, 525, 500, 25, '', '', NULL, '', '08-Nov-2026', 'S1', 3, 1, 1, 1, ''),
('02-Dec-2026', 'S1', 8, 'SA', 101, 'CL', 'SA', '', 'L', '', 'DT/0008', '', NULL, '', NULL, 3360, 3000, 360, '', '', NULL, '', NULL, '', 0, 1, 1, 1, ''),
('03-Nov-2026', 'PB', 1, 'PB', 201, 'SU', 'PU', '', 'L', '', '', 'MDH/778', '02-Nov-2026', 'MDH/778', '02-Nov-2026', 22400, 20000, 2400, '', '', NULL, '', NULL, '', 0, 0, 0, 0, ''),
('06-Nov-2026', 'PB', 2, 'PB', 202, 'SU', 'PU', '', 'C', '', '', 'KP-2026-115', '04-Nov-2026', 'KP-2026-115', '04-Nov-2026', 17700, 15000, 2700, '', '', NULL, '', NULL, '', 0, 0, 0, 0, ''),
('09-Nov-2026', 'PB', 3, 'PB', 203, 'SU', 'PU', '', 'L', '', '', '', NULL, 'RP-45', '09-Nov-2026', 3000, 3000, 0, '', '', NULL, '', NULL, '', 0, 0, 0, 0, ''),
('11-Nov-2026', 'PB', 4, 'PI', 204, 'SU', 'PU', '', 'I', '', 'BOE-7788123', 'OPG-INV-33', '28-Oct-2026', 'OPG-INV-33', '28-Oct-2026', 89600, 80000, 9600, '', '', NULL, '', NULL, '', 0, 0, 0, 0, ''),
('16-Nov-2026', 'CN', 2, 'CN', 201, 'SU', 'PU', '', 'L', '', '', 'MDH/CN/12', '16-Nov-2026', 'MDH/CN/12', '16-Nov-2026', 2240, 2000, 240, '', '', NULL, '', '03-Nov-2026', 'PB', 1, 0, 0, 0, ''),
('18-Nov-2026', 'PR', 1, 'PR', 202, 'SU', 'PU', '', 'C', '', '', 'KP-DN-9', '18-Nov-2026', 'KP-DN-9', '18-Nov-2026', 1180, 1000, 180, '', '', NULL, '', '06-Nov-2026', 'PB', 2, 0, 0, 0, '*');

INSERT INTO trndet (vdt, vtype, vno, suppname, statecode, GSTNo, dramt, PBillNo, PBillDt) VALUES
('14-Nov-2026', 'VP', 1, 'Sunrise Courier Services', '07', '07AAGCS1111B1Z4', 5900, 'SCS/221', '13-Nov-2026');

INSERT INTO SP1GstSumm (vdt, vtype, vno, GSTvno, GSTVnoParty, BillAmt, CGSTTax, SGSTTax, IGSTTax, GSTTCess, Lorc, Rcm, Inout) VALUES
('01-Nov-2026', 'S1', 1, 'DT/0001', '', 13560, 780, 780, 0, 0, 'L', 'N', 'O'),
('05-Nov-2026', 'S1', 2, 'DT/0002', '', 28000, 0, 0, 3000, 0, 'C', 'N', 'O'),
('08-Nov-2026', 'S1', 3, 'DT/0003', '', 4200, 100, 100, 0, 0, 'L', 'N', 'O'),
('10-Nov-2026', 'S2', 4, 'DT/0004', '', 336000, 0, 0, 36000, 0, 'C', 'N', 'O'),
('05-Nov-2026', 'S1', 5, 'DT/0005', '', 5600, 300, 300, 0, 0, 'L', 'N', 'O'),
('25-Nov-2026', 'S1', 6, 'DT/0006', '', 8960, 480, 480, 0, 0, 'L', 'N', 'O'),
('12-Nov-2026', 'SE', 1, 'EX/0001', '', 50000, 0, 0, 0, 0, 'C', 'N', 'O'),
('15-Nov-2026', 'S1', 7, 'DT/0007', '', 1680, 90, 90, 0, 0, 'L', 'N', 'O'),
('20-Nov-2026', 'CN', 1, 'CN/0001', '', 1120, 60, 60, 0, 0, 'L', 'N', 'O'),
('22-Nov-2026', 'DN', 1, 'DN/0001', '', 2240, 0, 0, 240, 0, 'C', 'N', 'O'),
('24-Nov-2026', 'R1', 1, 'SR/0001', '', 525, 12.5, 12.5, 0, 0, 'L', 'N', 'O'),
('02-Dec-2026', 'S1', 8, 'DT/0008', '', 3360, 180, 180, 0, 0, 'L', 'N', 'O'),
('03-Nov-2026', 'PB', 1, '', 'MDH/778', 22400, 1200, 1200, 0, 0, 'L', 'N', 'I'),
('06-Nov-2026', 'PB', 2, '', 'KP-2026-115', 17700, 0, 0, 2700, 0, 'C', 'N', 'I'),
('09-Nov-2026', 'PB', 3, '', '', 3000, 0, 0, 0, 0, 'L', 'N', 'I'),
('11-Nov-2026', 'PB', 4, 'BOE-7788123', 'OPG-INV-33', 89600, 0, 0, 9600, 0, 'I', 'N', 'I'),
('16-Nov-2026', 'CN', 2, '', 'MDH/CN/12', 2240, 120, 120, 0, 0, 'L', 'N', 'I'),
('18-Nov-2026', 'PR', 1, '', 'KP-DN-9', 1180, 0, 0, 180, 0, 'C', 'N', 'I'),
('14-Nov-2026', 'VP', 1, '', 'SCS/221', 5900, 450, 450, 0, 0, 'L', 'N', 'I');

INSERT INTO SP1Gst (vdt, vtype, vno, HSNCode, CGSTPer, SGSTPer, IGSTPer, GSTOn, CGSTAmt, SGSTAmt, IGSTAmt, GSTCessPer, GSTCessAmt, TotQty) VALUES
('01-Nov-2026', 'S1', 1, '30049099', 6, 6, 0, 10000, 600, 600, 0, 0, 0, 100),
('01-Nov-2026', 'S1', 1, '30069200', 9, 9, 0, 2000, 180, 180, 0, 0, 0, 20),
('05-Nov-2026', 'S1', 2, '30049099', 0, 0, 12, 25000, 0, 0, 3000, 0, 0, 250),
('08-Nov-2026', 'S1', 3, '30039090', 2.5, 2.5, 0, 4000, 100, 100, 0, 0, 0, 40),
('10-Nov-2026', 'S2', 4, '30049099', 0, 0, 12, 300000, 0, 0, 36000, 0, 0, 3000),
('05-Nov-2026', 'S1', 5, '30049099', 6, 6, 0, 5000, 300, 300, 0, 0, 0, 50),
('25-Nov-2026', 'S1', 6, '30049099', 6, 6, 0, 8000, 480, 480, 0, 0, 0, 80),
('12-Nov-2026', 'SE', 1, '30049099', 0, 0, 0, 50000, 0, 0, 0, 0, 0, 500),
('15-Nov-2026', 'S1', 7, '30049099', 6, 6, 0, 1500, 90, 90, 0, 0, 0, 15),
('20-Nov-2026', 'CN', 1, '30049099', 6, 6, 0, 1000, 60, 60, 0, 0, 0, 10),
('22-Nov-2026', 'DN', 1, '30049099', 0, 0, 12, 2000, 0, 0, 240, 0, 0, 0),
('24-Nov-2026', 'R1', 1, '30039090', 2.5, 2.5, 0, 500, 12.5, 12.5, 0, 0, 0, 5),
('02-Dec-2026', 'S1', 8, '30049099', 6, 6, 0, 3000, 180, 180, 0, 0, 0, 30),
('03-Nov-2026', 'PB', 1, '30049099', 6, 6, 0, 20000, 1200, 1200, 0, 0, 0, 400),
('06-Nov-2026', 'PB', 2, '30069200', 0, 0, 18, 15000, 0, 0, 2700, 0, 0, 150),
('09-Nov-2026', 'PB', 3, '48191010', 0, 0, 0, 3000, 0, 0, 0, 0, 0, 1000),
('11-Nov-2026', 'PB', 4, '30049099', 0, 0, 12, 80000, 0, 0, 9600, 0, 0, 800),
('16-Nov-2026', 'CN', 2, '30049099', 6, 6, 0, 2000, 120, 120, 0, 0, 0, 40),
('18-Nov-2026', 'PR', 1, '30069200', 0, 0, 18, 1000, 0, 0, 180, 0, 0, 10),
('14-Nov-2026', 'VP', 1, '99681900', 9, 9, 0, 5000, 450, 450, 0, 0, 0, 1);

-- An e-way bill already made for DT/0002, so the e-way screen lists the other sales.
INSERT INTO eWayBillSumm (TrnNo, TrnDt, SupplyType, SubType, DocType, From_OtherPartyName, From_GSTIN, From_Address1, From_Address2,
    From_Place, From_PinCode, From_State, TransMode, DistanceLevel, TransCode, TransAlterCode, TransName, TransId, TransDocNo, TransDate,
    VehicleNo, Uid) VALUES
(1, '06-Nov-2026', 'Outward', 'Supply', 'Tax Invoice', 'Dorre Demo Traders', '07AABCD1234E1ZA', '12 Ring Road', 'Lajpat Nagar',
    'New Delhi', '110024', 'Delhi', 'Road', '35', 1, 'T01', 'SPEED ROADWAYS', '07AAGCS1111B1Z4', 'LR-5512', '06-Nov-2026', 'DL1LAB1234', 'demo');

INSERT INTO eWayBillDet (TrnNo, TrnDt, DocNo, Vdt, Vtype, Vno, Amt, Taxable, Tax, Acno, To_OtherPartyCode, To_OtherPartyName, To_GSTIN,
    To_Address1, To_Address2, To_Place, To_PinCode, To_State, Uid, IdResult, UploadMsg) VALUES
(1, '06-Nov-2026', 'DT/0002', '05-Nov-2026', 'S1', 2, 28000, 25000, 3000, 102, 'C102', 'Gupta Pharma Distributors', '06AACCG4321M1ZP',
    'Plot 22 Sector 18', 'Udyog Vihar', 'Gurugram', 122015, '06', 'demo', 'P', '');
