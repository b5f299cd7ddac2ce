-- The POS's local store PosDB.mdb (the Jet stand-in stubs/OleDb keeps it as a SQLite file; the build makes
-- bin/PosDB.mdb from this text). Tables and columns as the POS (016, 006 PosClientData/AccessOperate, 011
-- frmPosReportOutPut) reads and writes them; the bill tables take the columns of the server's tables they are
-- uploaded to. JID is an AutoNumber where the code leaves it empty.

-- Time limits, read by position: row 1 the seconds a lookup waits for the server while recording a bill;
-- row 3 the minutes between automatic uploads (JTimeSpan 1: upload on), row 5 the same as a fallback.
CREATE TABLE TimeLimit (JID integer PRIMARY KEY, JTimecount int DEFAULT 0, JTimeSpan int DEFAULT 0);
INSERT INTO TimeLimit VALUES (1, 5, 0), (2, 0, 0), (3, 0, 0), (4, 0, 0), (5, 0, 0);

-- Shifts (上班/交班): JShiftStateID 1 on duty, 2 handed over and waiting for the upload.
CREATE TABLE TShiftRecordBill (JID integer PRIMARY KEY, JInputrID int DEFAULT 0, JMachineID int DEFAULT 0,
  JShiftCode varchar(60) DEFAULT '', JBeginTime datetime, JEndTime datetime, JShiftStateID int DEFAULT 0,
  JOpenAmt decimal(18,4) DEFAULT 0, JCollectCashAmt decimal(18,6) DEFAULT 0);
CREATE TABLE TShiftRecordGrid (JID integer PRIMARY KEY, JBillID int DEFAULT 0, JShiftClrBillID int DEFAULT 0,
  JSettlementID int DEFAULT 0, JSettleAmt decimal(18,4) DEFAULT 0, JClrAmt decimal(18,4) DEFAULT 0,
  JMemo varchar(200) DEFAULT '', JPosOperatorID2 int DEFAULT 0, JTeamDescID int DEFAULT 0, JSaleType int DEFAULT 0);

-- POS bills saved offline (uploaded and then deleted), and the till's last bill (TLast*: the same columns).
CREATE TABLE TPosBill (JID integer PRIMARY KEY, JMemo varchar(60) DEFAULT '', JGridType int DEFAULT 0,
  JTeamCode varchar(60) DEFAULT '', JCommissionRate decimal(18,4) DEFAULT 0, JSupClientID int DEFAULT 0,
  JWithdrawID int DEFAULT 0, JSaleType int DEFAULT 0, JWeather varchar(60) DEFAULT '', JHighestTemp varchar(30) DEFAULT '',
  JLowestTemp varchar(30) DEFAULT '', JTableNo varchar(20) DEFAULT '', JPersonCount int DEFAULT 0, JDineMethod int DEFAULT 0,
  JNetOrderCode varchar(60) DEFAULT '', JCustomBillCode varchar(100) DEFAULT '', JIntegralType int, JIntegral decimal(18,4),
  JBillDate datetime, JStockID int DEFAULT 0, JCustomID int DEFAULT 0, JBillAmt decimal(18,6) DEFAULT 0, JHandleID int DEFAULT 0,
  JInputrID int DEFAULT 0, JSequenceID int DEFAULT 0, JMachineID int DEFAULT 0, JBillCode varchar(20) DEFAULT '',
  JBillType int DEFAULT 0, JSecondDeptID int DEFAULT 0, JMaxID int DEFAULT 0, JClientAddress varchar(400) DEFAULT '',
  JClientName varchar(30) DEFAULT '');
CREATE TABLE TPosGrid (JID integer PRIMARY KEY, JTaxRate decimal(18,6) DEFAULT 0, JCRCID int DEFAULT 0,
  JSupClientID int DEFAULT 0, JHandleID int DEFAULT 0, JSettlementID int DEFAULT 0, JSaveCardID int DEFAULT 0,
  JCreditCardNO varchar(60) DEFAULT '', JPriceAttID int DEFAULT 0, JTransRate decimal(18,6) DEFAULT 0,
  JCookMethod varchar(50) DEFAULT '', JSuitID int DEFAULT 0, JIntegralType int, JIntegral decimal(18,4),
  JInputrID2 int DEFAULT 0, JGridQty decimal(18,6) DEFAULT 0, JBillID int DEFAULT 0, JGoodsID int DEFAULT 0,
  JGridAmt decimal(18,6) DEFAULT 0, JMultiUnitID int DEFAULT 0, JPointSalePrice decimal(18,6) DEFAULT 0,
  JAuxAttID1 int DEFAULT 0, JAuxAttID2 int DEFAULT 0, JProductCode varchar(30) DEFAULT '');
CREATE TABLE TPosCollectGrid (JID integer PRIMARY KEY, JBillID int DEFAULT 0, JSettlementID int DEFAULT 0,
  JCollectAmt decimal(18,6) DEFAULT 0, JCreditCardNO varchar(30) DEFAULT '', JSaveCardID int DEFAULT 0, JFillDisc decimal(18,6));
CREATE TABLE TLastBill (JID integer PRIMARY KEY, JMemo varchar(60) DEFAULT '', JGridType int DEFAULT 0,
  JTeamCode varchar(60) DEFAULT '', JCommissionRate decimal(18,4) DEFAULT 0, JSupClientID int DEFAULT 0,
  JWithdrawID int DEFAULT 0, JSaleType int DEFAULT 0, JWeather varchar(60) DEFAULT '', JHighestTemp varchar(30) DEFAULT '',
  JLowestTemp varchar(30) DEFAULT '', JTableNo varchar(20) DEFAULT '', JPersonCount int DEFAULT 0, JDineMethod int DEFAULT 0,
  JNetOrderCode varchar(60) DEFAULT '', JCustomBillCode varchar(100) DEFAULT '', JIntegralType int, JIntegral decimal(18,4),
  JBillDate datetime, JStockID int DEFAULT 0, JCustomID int DEFAULT 0, JBillAmt decimal(18,6) DEFAULT 0, JHandleID int DEFAULT 0,
  JInputrID int DEFAULT 0, JSequenceID int DEFAULT 0, JMachineID int DEFAULT 0, JBillCode varchar(20) DEFAULT '',
  JBillType int DEFAULT 0, JSecondDeptID int DEFAULT 0, JMaxID int DEFAULT 0, JClientAddress varchar(400) DEFAULT '',
  JClientName varchar(30) DEFAULT '');
CREATE TABLE TLastGrid (JID integer PRIMARY KEY, JTaxRate decimal(18,6) DEFAULT 0, JCRCID int DEFAULT 0,
  JSupClientID int DEFAULT 0, JHandleID int DEFAULT 0, JSettlementID int DEFAULT 0, JSaveCardID int DEFAULT 0,
  JCreditCardNO varchar(60) DEFAULT '', JPriceAttID int DEFAULT 0, JTransRate decimal(18,6) DEFAULT 0,
  JCookMethod varchar(50) DEFAULT '', JSuitID int DEFAULT 0, JIntegralType int, JIntegral decimal(18,4),
  JInputrID2 int DEFAULT 0, JGridQty decimal(18,6) DEFAULT 0, JBillID int DEFAULT 0, JGoodsID int DEFAULT 0,
  JGridAmt decimal(18,6) DEFAULT 0, JMultiUnitID int DEFAULT 0, JPointSalePrice decimal(18,6) DEFAULT 0,
  JAuxAttID1 int DEFAULT 0, JAuxAttID2 int DEFAULT 0, JProductCode varchar(30) DEFAULT '');
CREATE TABLE TLastCollectGrid (JID integer PRIMARY KEY, JBillID int DEFAULT 0, JSettlementID int DEFAULT 0,
  JCollectAmt decimal(18,6) DEFAULT 0, JCreditCardNO varchar(30) DEFAULT '', JSaveCardID int DEFAULT 0, JFillDisc decimal(18,6));

-- Team codes of the day's bills (cleared of other days at start).
CREATE TABLE TeamCode (JID integer PRIMARY KEY, JTeamCode varchar(60) DEFAULT '', JPersonCount int DEFAULT 0, JBillDate datetime);

-- Stored-value card top-ups and card sales saved offline.
CREATE TABLE TSaveBill (JID integer PRIMARY KEY, JBillCode varchar(20) DEFAULT '', JBillDate datetime, JDeptID int DEFAULT 0,
  JBillType int DEFAULT 0, JSaveCardID int DEFAULT 0, JBillAmt decimal(18,4) DEFAULT 0, JHandleID int DEFAULT 0,
  JInputrID int DEFAULT 0, JUseID int DEFAULT 0, JMemo varchar(200) DEFAULT '', JCardType int DEFAULT 0,
  JCashAmt decimal(18,4) DEFAULT 0, JDiscRate decimal(18,4) DEFAULT 0, JBankID int DEFAULT 0, JEndAmt decimal(18,6) DEFAULT 0,
  JFillTimes decimal(18,6));
CREATE TABLE TSaveCollectGrid (JID integer PRIMARY KEY, JBillID int DEFAULT 0, JSettlementID int DEFAULT 0,
  JCollectAmt decimal(18,6) DEFAULT 0);
CREATE TABLE TSaveCardSaleBill (JID integer PRIMARY KEY, JBillDate datetime, JBillType int DEFAULT 0, JDeptID int DEFAULT 0,
  JBillCode varchar(20) DEFAULT '', JCardType int DEFAULT 0, JCardID int DEFAULT 0, JBillAmt decimal(18,6) DEFAULT 0,
  JDiscRate decimal(18,6) DEFAULT 0, JDiscedAmt decimal(18,6) DEFAULT 0, JHandleID int DEFAULT 0, JInputrID int DEFAULT 0,
  JMemo varchar(300) DEFAULT '');
CREATE TABLE TSaveCardSaleCollGrid (JID integer PRIMARY KEY, JBillID int DEFAULT 0, JSettlementID int DEFAULT 0,
  JCollectAmt decimal(18,6) DEFAULT 0);

-- Offline data downloaded from the server: goods stock by auxiliary attributes, customers' goods prices.
CREATE TABLE TAuxGoodsStock (JID integer PRIMARY KEY, JGoodsID int DEFAULT 0, JDeptID int DEFAULT 0, JStockID int DEFAULT 0,
  JAuxAttID1 int DEFAULT 0, JAuxAttID2 int DEFAULT 0, JStockQty decimal(18,4) DEFAULT 0, JNowQty decimal(18,4) DEFAULT 0,
  JEnsendQty decimal(18,4) DEFAULT 0);
CREATE TABLE TSupClientGoodsPrice (JID integer PRIMARY KEY, JSupClientID int DEFAULT 0, JGoodsID int DEFAULT 0,
  JMultiUnitID int DEFAULT 0, JDefaultPrice decimal(18,6) DEFAULT 0, JDefaultTaxPrice decimal(18,6) DEFAULT 0);
