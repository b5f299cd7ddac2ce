' Brings the database schema and its configuration rows forward through four private schema-change
' steps. Each step sends raw SQL through PRunTransCmd and checks for existing objects through
' PSelectDSWithTrans, so every statement uses whatever transaction those helpers hold. The steps
' build an invoice grid table, add many columns to TMemberCard, create the card issue bill and
' grid tables with their views, and seed grid layout, print layout, permission and bill-type rows.
' Most structural changes are guarded by existence checks, but the updates that fill in values
' after each added column run on every call. The third step reads a TMemberCard column and a table
' that the second step creates, so the second step has to run first.
Partial Public Class AccountSet

    ''' <summary>
    ''' Rebuilds TInvoiceGrid only when the probe finds no rows. It then rewrites the grid column
    ''' layouts for function ids 1114 and 1214 and drops two invoice views, which this routine does
    ''' not recreate.
    ''' </summary>
    Private Sub PAfterCreate7_4_20071206()
        Dim s As String
        Dim bl As Boolean


        ' The If branch is empty, so a TInvoiceGrid that holds at least one row is left alone.
        ' When the top 1 query returns zero rows, the table is dropped if present and recreated,
        ' which discards nothing because it was empty.
        If Not PSelectDSWithTrans("TInvoiceGrid", " top 1 *  ", "").Tables(0).Rows.Count = 0 Then
        Else
            bl = PSelectDSWithTrans("sysobjects", " where name = 'TInvoiceGrid'").Tables(0).Rows.Count > 0
            If bl Then
                s = "drop TABLE TInvoiceGrid"
                Me.PRunTransCmd(s)
            End If

            ' JID is an identity primary key. The amount columns are decimal(18,6) defaulting to 0
            ' and the text columns default to empty strings, so inserts that omit them get zero or
            ' empty values rather than NULL. JSheetBillDate is the exception and stays NULL.
            s = "CREATE TABLE TInvoiceGrid ( " & _
            "	JID int IDENTITY (1, 1) NOT NULL PRIMARY KEY, " & _
            "	JBillID int default 0 ,         " & _
            "JSheetBillDate datetime null, " & _
            "	JNoTaxAmt decimal(18, 6) default 0 , " & _
            "	JTaxAmt decimal(18, 6) default 0 ,         " & _
            "JGridAmt decimal(18, 6) default 0 , " & _
            "	JDescAmt decimal(18, 6) default 0 ,         " & _
            "JTotalAmt decimal(18, 6) default 0 ,         " & _
            "JSheetNumber varchar (60) default '' , " & _
            "	JMemo varchar (200) default '' ,         " & _
            "JOrderID int default 0 ,              " & _
            "JUseID int default 0          )  "
            Me.PRunTransCmd(s)

        End If
        ' Deleting the 1114 layout rows first lets the insert batch below run on every call
        ' without duplicating rows.
        s = "delete tbodycol where JFunctionid=1114 "
        Me.PRunTransCmd(s)

        ' All eight inserts go in one batch through one PRunTransCmd call. Each row pairs the
        ' function id with an ordering value that steps by 10, a TInvoiceGrid column name, two
        ' captions and positional numbers. With no column list, the value order must match
        ' TBodyCol's column order.
        s = "insert into TBodyCol values(1114,10,'JSheetBillDate','发票日期','发票日期',100,1,1,1) " & _
            "insert into TBodyCol values(1114,20,'JNoTaxAmt','不含税金额','不含税金额',25,1,1,1) " & _
            "insert into TBodyCol values(1114,30,'JTaxAmt','税额','税额',251,1,1,1) " & _
            "insert into TBodyCol values(1114,40,'JGridAmt','价税合计','价税合计',25,1,1,4) " & _
            "insert into TBodyCol values(1114,50,'JDescAmt','商折','商折',25,1,1,1) " & _
            "insert into TBodyCol values(1114,60,'JTotalAmt','总合计','总合计',25,1,1,1) " & _
            "insert into TBodyCol values(1114,70,'JSheetNumber','发票号','发票号',25,1,1,1) " & _
            "insert into TBodyCol values(1114,80,'JMemo','备注','备注',40,1,1,1) "

        Me.PRunTransCmd(s)

        ' Uses the same delete-then-insert pattern as 1114 with identical rows keyed by 1214, so
        ' both layouts start out the same.
        s = "delete tbodycol where JFunctionid=1214 "
        Me.PRunTransCmd(s)

        s = "insert into TBodyCol values(1214,10,'JSheetBillDate','发票日期','发票日期',100,1,1,1) " & _
            "insert into TBodyCol values(1214,20,'JNoTaxAmt','不含税金额','不含税金额',25,1,1,1) " & _
            "insert into TBodyCol values(1214,30,'JTaxAmt','税额','税额',251,1,1,1) " & _
            "insert into TBodyCol values(1214,40,'JGridAmt','价税合计','价税合计',25,1,1,4) " & _
            "insert into TBodyCol values(1214,50,'JDescAmt','商折','商折',25,1,1,1) " & _
            "insert into TBodyCol values(1214,60,'JTotalAmt','总合计','总合计',25,1,1,1) " & _
            "insert into TBodyCol values(1214,70,'JSheetNumber','发票号','发票号',25,1,1,1) " & _
            "insert into TBodyCol values(1214,80,'JMemo','备注','备注',40,1,1,1) "

        Me.PRunTransCmd(s)

        ' Each view is dropped only if sysobjects lists it, because DROP VIEW on a missing object
        ' raises an error.
        bl = PSelectDSWithTrans("sysobjects", " where name = 'VInvoiceGrid'").Tables(0).Rows.Count > 0

        If bl Then
            s = " Drop View VInvoiceGrid"
            Me.PRunTransCmd(s)
        End If

        bl = PSelectDSWithTrans("sysobjects", " where name = 'VInvoiceRegGrid'").Tables(0).Rows.Count > 0

        If bl Then
            s = " Drop View VInvoiceRegGrid"
            Me.PRunTransCmd(s)
        End If
    End Sub


    ''' <summary>
    ''' Adds balance, status, audit and validity columns to TMemberCard and sets each one on every
    ''' existing row. It then creates the card issue bill and grid tables with a grid view, adds a
    ''' settlement row and column, sets a card type on TSaveBill, and passes function values to the
    ''' user and group helpers.
    ''' </summary>
    Private Sub PAfterCreate7_4_20071216()
        Dim s As String

        ' Widens jempname without any existence check, so it runs on every call and needs
        ' TMemberCard and that column to exist.
        s = "alter table tmembercard alter column jempname varchar(60) "
        Me.PRunTransCmd(s)

       
        ' The outer test skips everything when TMemberCard is missing, and the inner syscolumns
        ' test skips the ALTER when the column already exists, so repeating the statement does
        ' nothing. Every column addition below uses the same guard shape.
        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOpenQty' and id = (Select id From sysobjects  " & _
                        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JOpenQty decimal(18,4) DEFAULT 0 "

        Me.PRunTransCmd(s)
        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOpenFillAmt' and id = (Select id From sysobjects  " & _
                        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JOpenFillAmt decimal(18,4) DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JInFillQty' and id = (Select id From sysobjects  " & _
                        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JInFillQty decimal(18,4) DEFAULT 0 "

        Me.PRunTransCmd(s)
        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JInFillAmt' and id = (Select id From sysobjects  " & _
                        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JInFillAmt decimal(18,4) DEFAULT 0 "

        Me.PRunTransCmd(s)
        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOutFillQty' and id = (Select id From sysobjects  " & _
                        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JOutFillQty decimal(18,4) DEFAULT 0 "

        Me.PRunTransCmd(s)
        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOutFillAmt' and id = (Select id From sysobjects  " & _
                        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JOutFillAmt decimal(18,4) DEFAULT 0 "

        Me.PRunTransCmd(s)
        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JEndFillAmt' and id = (Select id From sysobjects  " & _
                        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JEndFillAmt decimal(18,4) DEFAULT 0 "

        Me.PRunTransCmd(s)

        ' On SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL, so
        ' this update sets all seven balance columns to 0. Because it runs unconditionally, a
        ' repeat call also resets any balances already stored.
        s = "update TMemberCard set JOpenQty=0,JOpenFillAmt=0,JInFillQty=0,JInFillAmt=0, " & _
                    "                   JOutFillQty=0,JOutFillAmt=0,JEndFillAmt=0 "
        Me.PRunTransCmd(s)

        ' Unlike its neighbours, this statement has no outer TMemberCard existence test. Existing
        ' rows get NULL here, which the last routine later turns into 0.
        s = "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JFillID' and id = (Select id From sysobjects  " & _
          " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JFillID bit DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
            " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPassword' and id = (Select id From sysobjects  " & _
                " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JPassword varchar(20) DEFAULT '' "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JPassword='' "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
          " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBuildDate' and id = (Select id From sysobjects  " & _
                      " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JBuildDate datetime DEFAULT 0 "

        Me.PRunTransCmd(s)

        ' Each added column is followed by an update that gives every card the same fixed literal,
        ' so values written between calls are overwritten the next time this routine runs.
        s = "update TMemberCard set JBuildDate='2005-01-01' "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
        " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBuildBatchCode' and id = (Select id From sysobjects  " & _
        " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JBuildBatchCode varchar(60) DEFAULT '' "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JBuildBatchCode='' "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
        " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JInputrID' and id = (Select id From sysobjects  " & _
                " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JInputrID int DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JInputrID=0 "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
        " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JChkrID' and id = (Select id From sysobjects  " & _
                " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JChkrID int DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JChkrID=0 "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
        " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JChkDate' and id = (Select id From sysobjects  " & _
               " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JChkDate datetime DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JChkDate='2005-01-01' "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
        " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JStateID' and id = (Select id From sysobjects  " & _
               " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JStateID int DEFAULT 0 "

        Me.PRunTransCmd(s)
        ' JStateID is derived from jnouse: 0 gives 3 and 1 gives -1. Rows with any other jnouse
        ' value, including NULL, keep their existing JStateID, which is NULL right after the
        ' column is added.
        s = "update TMemberCard set JStateID=3 where jnouse=0"
        Me.PRunTransCmd(s)
        s = "update TMemberCard set JStateID=-1 where jnouse=1"

        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
       " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCardType' and id = (Select id From sysobjects  " & _
                " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JCardType int DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JCardType=0 "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
       " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBeginDate' and id = (Select id From sysobjects  " & _
                " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JBeginDate datetime DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JBeginDate='2005-01-01' "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
       " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JEndDate' and id = (Select id From sysobjects  " & _
                " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JEndDate datetime DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JEndDate='2009-12-31' "
        Me.PRunTransCmd(s)

        ' No existence check precedes this CREATE TABLE or the one after it, so both expect their
        ' tables to be absent. JBillDate and JChkrDate have no default and stay NULL unless set.
        s = "CREATE TABLE TMemberCardIssueBill (  " & _
                " JID int IDENTITY (1, 1) PRIMARY KEY,  " & _
                " JBillDate datetime, " & _
                " JBillCode  varchar(20) default ''," & _
                " JBillType int default 0," & _
                " JDeptID int default 0," & _
                " JSecondDeptID int default 0," & _
                " JInOutType int default 0," & _
                " JOutMethod int default 0," & _
                " JHandleID int default 0," & _
                " JInputrID int default 0," & _
                " JChkrID int default 0," & _
                " JChkrDate datetime, " & _
                " JMemo varchar (200) default '',     " & _
                " JUseID int default 0 )   "

        Me.PRunTransCmd(s)

        ' JCardID is matched against TMemberCard.JID by the view below, and no foreign key
        ' constrains either id column.
        s = "CREATE TABLE TMemberCardIssueGrid (  " & _
                " JID int IDENTITY (1, 1) PRIMARY KEY,  " & _
                " JBillID int default 0," & _
                " JCardID int default 0," & _
                " JMemo varchar (200) default '' ,     " & _
                " JUseID int default 0 )   "

        Me.PRunTransCmd(s)

        ' This view needs the TMemberCardIssueGrid table created just above. JCardCode comes from
        ' the card's JEmpCode, and the left outer join keeps grid rows whose JCardID matches no
        ' card, with JCardCode then NULL.
        s = "create view VMemberCardIssueGrid  " & _
                "      as select  TMemberCardIssueGrid.JID, TMemberCardIssueGrid.JBillID, TMemberCardIssueGrid.JCardID," & _
                " JCardCode =TMemberCard.JEmpCode, TMemberCardIssueGrid.JMemo, TMemberCardIssueGrid.JUseID" & _
                " from TMemberCardIssueGrid  " & _
                "         left outer join TMemberCard on TMemberCardIssueGrid.JCardID=TMemberCard.JID "

        Me.PRunTransCmd(s)

        ' Builds the new JClassCode from the longest existing code plus '1': if the longest code
        ' is '02', the new row gets '021'. When several codes share that length, top 1 without
        ' ORDER BY picks any one of them. If TPosSettlement is empty, the subquery and the
        ' concatenation are both NULL. The insert has no guard, so each call adds another row.
        s = "insert TPosSettlement SELECT (select top 1 JClassCode from TPosSettlement where len(jclasscode)=(select max(len(jclasscode)) from TPosSettlement))+'1','会员卡',0,5"
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TPosSettlement')  " & _
          " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' and id = (Select id From sysobjects  " & _
              " where name ='TPosSettlement')) ALTER TABLE TPosSettlement ADD JOrderID int DEFAULT 0 "

        Me.PRunTransCmd(s)

        ' JOrderID copies each row's JID, including the row just inserted, so the initial order
        ' follows identity order.
        s = "update TPosSettlement set JOrderID=JID"
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TSaveBill')  " & _
          " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCardType' and id = (Select id From sysobjects  " & _
              " where name ='TSaveBill')) ALTER TABLE TSaveBill ADD JCardType int DEFAULT 0 "

        Me.PRunTransCmd(s)
        ' Every TSaveBill row is set to card type 1 on each call, even though the column default
        ' is 0.
        s = "update TSaveBill set JCardType=1  "
        Me.PRunTransCmd(s)

        ' iArr1, iArr2 and iArr3 are read as parallel arrays, index by index. Here the single
        ' entry pairs 1 with 30672 and 35010. The arrays are reassigned before every helper call,
        ' so each call sees only the values set just above it.
        iArr1 = New Integer() {1}
        iArr2 = New Integer() {30672}
        iArr3 = New Integer() {35010}

        Me.PInsUserFuncValue(Me.iArr1, Me.iArr2, Me.iArr3)

        ' The group variant gets two entries with the same 30672 and 35010, one for 1 and one for
        ' 2.
        iArr1 = New Integer() {1, 2}
        iArr2 = New Integer() {30672, 30672}
        iArr3 = New Integer() {35010, 35010}

        Me.PInsUserGroupFuncValue(Me.iArr1, Me.iArr2, Me.iArr3)


    End Sub
    ''' <summary>
    ''' Registers id 1902 through the permission helpers, TBillInfo and PInsTBillNumber. It also
    ''' adds more TMemberCard columns with their values, extends the 31201 grid layout and recreates
    ''' the issue bill browse view.
    ''' </summary>
    Private Sub PAfterCreate7_4_20071221()
        Dim s As String
        ' All seven entries use 1 and 1902 and differ only in the third value, from 35010 to
        ' 35060. The three arrays must stay the same length.
        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 1}
        iArr2 = New Integer() {1902, 1902, 1902, 1902, 1902, 1902, 1902}
        iArr3 = New Integer() {35010, 35020, 35030, 35040, 35050, 35051, 35060}

        Me.PInsUserFuncValue(Me.iArr1, Me.iArr2, Me.iArr3)

        ' There are fourteen entries. The first seven pair 1 with the values above and the last
        ' seven repeat them for 2, so index 7 is (2, 1902, 35010).
        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2}
        iArr2 = New Integer() {1902, 1902, 1902, 1902, 1902, 1902, 1902, 1902, 1902, 1902, 1902, 1902, 1902, 1902}
        iArr3 = New Integer() {35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010, 35020, 35030, 35040, 35050, 35051, 35060}

        Me.PInsUserGroupFuncValue(Me.iArr1, Me.iArr2, Me.iArr3)

        ' The TBillInfo row is inserted only if JID 1902 is absent. PInsTBillNumber is then called
        ' with the same 1902.
        s = " if not Exists (select * from TBillInfo where JID =1902) insert into TBillInfo values(1902,'会员卡领用/返还','ME',0) "
        PRunTransCmd(s)
        Me.PInsTBillNumber(1902)
        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
     " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBuildDeptID' and id = (Select id From sysobjects  " & _
     " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JBuildDeptID int DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JBuildDeptID=1 "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
     " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBuildUserID' and id = (Select id From sysobjects  " & _
     " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JBuildUserID int DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JBuildUserID=0 "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
     " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSendOutDate' and id = (Select id From sysobjects  " & _
     " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JSendOutDate datetime DEFAULT 0 "

        Me.PRunTransCmd(s)

        ' JSendOutDate is copied from JBuildDate, which the previous routine added and set, so
        ' that column must already exist when this runs.
        s = "update TMemberCard set JSendOutDate=JBuildDate "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
             " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JHandleID' and id = (Select id From sysobjects  " & _
             " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JHandleID int DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JHandleID=0 "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
     " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMemo' and id = (Select id From sysobjects  " & _
     " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JMemo varchar(200) DEFAULT 0 "

        Me.PRunTransCmd(s)

        ' JMemo is added with DEFAULT 0, and this update replaces the value on every row with an
        ' empty string.
        s = "update TMemberCard set JMemo='' "
        Me.PRunTransCmd(s)

        s = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSupClientID' and id = (Select id From sysobjects  " & _
    " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JSupClientID int DEFAULT 0 "

        Me.PRunTransCmd(s)

        s = "update TMemberCard set JSupClientID=0 "
        Me.PRunTransCmd(s)

        ' Renames the 31201 layout field JUseState to JStateName before the four balance columns
        ' are appended at orders 150 to 180.
        s = "update tbodycol set jfieldname='JStateName' where jfunctionid=31201 and jfieldname='JUseState' "
        PRunTransCmd(s)
        ' No delete or existence check comes before these four inserts, so each call adds them
        ' again.
        s = "insert into TBodycol values(31201,150,'JOpenFillAmt','初始金额','初始金额',90,1,1,1)" & _
        " insert into TBodycol values(31201,160,'JInFillAmt','充值金额','充值金额',90,1,1,1)" & _
        " insert into TBodycol values(31201,170,'JOutFillAmt','消费金额','消费金额',90,1,1,1)" & _
        " insert into TBodycol values(31201,180,'JEndFillAmt','期末金额','期末金额',90,1,1,1) "


        Me.PRunTransCmd(s)

        ' CREATE VIEW fails if the view already exists, so it is dropped first whenever sysobjects
        ' lists it. This lets the definition below be replaced on every call.
        If Not PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardIssueBillBrow'").Tables(0).Rows.Count = 0 Then
            s = " Drop View VMemberCardIssueBillBrow"
            Me.PRunTransCmd(s)
        End If

        ' This view needs TMemberCardIssueBill from the previous routine. TDepartment and TUser
        ' are each joined twice under aliases, one join per id column. Every joined code or name
        ' is wrapped in isnull, so a missing match yields an empty string instead of dropping the
        ' row. JOutMethod 0 or 1 and JInOutType 1 or 2 map to fixed captions, and any other value
        ' maps to an empty string. A negative JUseID gives JUseState a fixed caption.
        s = "Create  View VMemberCardIssueBillBrow  as select   " & _
            " TMemberCardIssueBill.JID, JBillDate,JBillCode,JBillType," & _
            " TMemberCardIssueBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), JDeptName=isnull(TDepartment.JClassName,'')," & _
            " JSecondDeptID,JSecondDeptCode=isnull(TDepartment2.JClassCode,''), JSecondDeptName=isnull(TDepartment2.JClassName,'')," & _
            " JOutMethod,JOutMethodName=case JOutMethod  when 0 then '到机构' when 1 then '到个人' else '' end ," & _
            " JInOutType,JInOutTypeName=case JInOutType  when 1 then '发放' when 2 then '返还' else '' end ," & _
            " JHandleID,JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,'')," & _
            " JInputrID ,JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,'')," & _
            " JChkrID,JChkrCode=isnull(TUser2.JUserCode,''),JChkrName=isnull(TUser2.JUserName,'')," & _
            " JChkrDate, TMemberCardIssueBill.JMemo, TMemberCardIssueBill.JUseID, JUseState=case when TMemberCardIssueBill.JUseID <0 then '作废' else '' end " & _
            " from TMemberCardIssueBill" & _
            " left outer join TDepartment on TDepartment.JID=TMemberCardIssueBill.JDeptID" & _
            " left outer join TDepartment as TDepartment2 on TDepartment2.JID=TMemberCardIssueBill.JSecondDeptID" & _
            " left outer join TEmployee on TEmployee.JID=TMemberCardIssueBill.JHandleID" & _
            " left outer join TUser on TUser.JID=TMemberCardIssueBill.JInputrID" & _
            " left outer join TUser as TUser2 on TUser2.JID=TMemberCardIssueBill.JChkrID "
        Me.PRunTransCmd(s)
    End Sub

    ''' <summary>
    ''' Seeds print and grid layout rows for function id 1902, one block per table, then replaces
    ''' NULL JFillID values with 0.
    ''' </summary>
    Private Sub PAfterCreate7_4_20071225()
        Dim s As String
        Dim bl As Boolean

        ' Testing for zero rows makes each block a one-time seed: once any row for 1902 exists in
        ' that table, the block is skipped, even if other rows are missing.
        bl = PSelectDSWithTrans("TBodyLocation", " where JFunctionID =1902").Tables(0).Rows.Count = 0
        If bl Then

            s = "insert into TBodyLocation values(1902,18,45,8,6,1,1,0,0,'本页小计','合    计',0)  "
            Me.PRunTransCmd(s)
        End If

        bl = PSelectDSWithTrans("topbottom", " where JFunctionID =1902").Tables(0).Rows.Count = 0
        If bl Then

            ' Seventeen rows go in one batch, ordered 0 to 150. Only the final row names a field,
            ' JPrintTime. The rows from order 100 onward carry 0 in the eighth position, where the
            ' earlier rows carry 1.
            s = "insert into topbottom values(1902,0,'会员卡发放/返还','会员卡发放/返还',90,10,0,1,'')  " & _
                " insert into topbottom values(1902,10,'出入库类型','出入库类型:',20,25,0,1,'')  " & _
                " insert into topbottom values(1902,20,'日期','日期:',85,25,0,1,'')  " & _
                " insert into topbottom values(1902,30,'单据编号','单据编号:',135,25,0,1,'') " & _
                " insert into topbottom values(1902,40,'发放/接收机构','发放/接收机构:',20,31,0,1,'')" & _
                " insert into topbottom values(1902,45,'发放/返还类型','发放/返还类型:',80,31,0,1,'')" & _
                " insert into topbottom values(1902,50,'领用/退还机构','领用/退还机构:',135,31,0,1,'')" & _
                " insert into topbottom values(1902,60,'领用/退还人','领用/退还人:',20,37,0,1,'')" & _
                " insert into topbottom values(1902,70,'制单人','制单人:',20,117,0,1,'')  " & _
                " insert into topbottom values(1902,80,'审核人','审核人:',75,117,0,1,'')  " & _
                " insert into topbottom values(1902,90,'备注','备注:',20,123,0,1,'')  " & _
                " insert into topbottom values(1902,100,'自定义1','自定义文本1',20,135,0,0,'')  " & _
                " insert into topbottom values(1902,110,'自定义2','自定义文本2',20,135,0,0,'')  " & _
                " insert into topbottom values(1902,120,'自定义3','自定义文本3',20,135,0,0,'')  " & _
                " insert into topbottom values(1902,130,'自定义4','自定义文本4',20,135,0,0,'')  " & _
                " insert into topbottom values(1902,140,'自定义5','自定义文本5',20,135,0,0,'')  " & _
                " insert into topbottom values(1902,150,'打印时间','打印时间:',90,10,0,0,'JPrintTime') "

            Me.PRunTransCmd(s)
        End If

        bl = PSelectDSWithTrans("tbodyCol", " where JFunctionID =1902").Tables(0).Rows.Count = 0
        If bl Then

            ' The issue grid layout lists JCardCode, which the grid view takes from the card's
            ' JEmpCode, followed by JMemo.
            s = "insert into tbodyCol values(1902,10,'JCardCode','会员卡号','会员卡号',40,1,1,1)  " & _
            " insert into tbodyCol values(1902,20,'JMemo','备注','备注',40,1,1,1)   "
            Me.PRunTransCmd(s)
        End If

        bl = PSelectDSWithTrans("TBottomMemo", " where JFunctionID =1902").Tables(0).Rows.Count = 0
        If bl Then

            ' Copies function 1101's bottom memo rows to 1902 column by column. If 1101 has none,
            ' nothing is inserted and the next call tries again.
            s = "insert into TBottomMemo select 1902,JNameNumber,JText,JxLocation,JyLocation,Jwidth,JIsMove,JIsPrint  from TBottomMemo where JFunctionID=1101 "
            Me.PRunTransCmd(s)
        End If
        ' JFillID was added earlier without filling existing rows, which left them NULL. This
        ' update sets those rows to 0 and leaves cards that already hold a value untouched.
        s = "update tmembercard set JFillID =0 where JFillID is null "

        Me.PRunTransCmd(s)

    End Sub
End Class
