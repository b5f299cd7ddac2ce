Option Strict Off
Option Explicit On

Partial Public Class AccountSet

#Region "各模块单据编号设定SQL(更新、新表)"
    Private Sub PAfterCreate2010_6_20100620()
        Dim sql As String = ""

        '-------固定资产----------------
        sql = "if exists(select * from sysobjects where name = 'TFixAssetClass') drop table TFixAssetClass"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetClass " & _
                "( " & _
                	"JID         INT IDENTITY(1, 1) PRIMARY KEY, " & _
                	"JClassCode  VARCHAR(30) DEFAULT '', " & _
                	"JClassName  VARCHAR(30) DEFAULT '', " & _
                	"JParentID   INT DEFAULT 0, " & _
                	"JFunctionID INT DEFAULT 0, " & _
                    "JDontDeprec INT DEFAULT 0 " & _
                ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAsset') drop table TFixAsset"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAsset " & _
              "( " & _
                    "JID                 INT IDENTITY(1, 1) PRIMARY KEY, " & _
                    "JCardCode           VARCHAR(30) DEFAULT '', " & _
                    "JAssetCode          VARCHAR(30) UNIQUE DEFAULT '', " & _
                    "JBarCode            VARCHAR(30) DEFAULT '', " & _
                	"JAssetName          VARCHAR(60) DEFAULT '', " & _
                	"JModel              VARCHAR(60) DEFAULT '', " & _
                	"JDeptID             INT DEFAULT 0, " & _
                	"JFixClassID         INT DEFAULT 0, " & _
                	"JProductPlace       VARCHAR(30) DEFAULT '', " & _
                	"JFixAccID           INT DEFAULT 0, " & _
                	"JDepreciationAccID  INT DEFAULT 0, " & _
                	"JLiquidateAccID     INT DEFAULT 0, " & _
                	"JManufacturer       VARCHAR(60) DEFAULT '', " & _
                	"JAddID              INT DEFAULT 0, " & _
                	"JUseStateID         INT DEFAULT 0, " & _
                	"JDepositary         VARCHAR(60) DEFAULT '', " & _
                	"JDepreciationMethod INT DEFAULT 0, " & _
                	"JDepreciationType   INT DEFAULT 0, " & _
                	"JOpenAmt            DECIMAL(18, 4) DEFAULT 0, " & _
                	"JDepreciationAmt    DECIMAL(18, 4) DEFAULT 0, " & _
                	"JNetAmt             DECIMAL(18, 4) DEFAULT 0, " & _
                	"JSalvageRate        DECIMAL(18, 6) DEFAULT 0, " & _
                	"JSalvageValue       DECIMAL(18, 4) DEFAULT 0, " & _
                	"JUseableMonth       DECIMAL(18, 4) DEFAULT 0, " & _
                	"JUsedMonth          DECIMAL(18, 4) DEFAULT 0, " & _
                	"JWorkUnit           VARCHAR(30) DEFAULT '', " & _
                	"JMonthDeprecRate    DECIMAL(18, 6) DEFAULT 0, " & _
                	"JMonthDeprecAmt     DECIMAL(18, 6) DEFAULT 0, " & _
                	"JInAccDate          DATETIME, " & _
                	"JIsCleanup          INT DEFAULT 0, " & _
                    "JAddType            INT DEFAULT 0, " & _
                    "JAccJID             INT DEFAULT 0 " & _
              ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAssetDept') drop table TFixAssetDept"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetDept " & _
              "( " & _
                	"JID            INT IDENTITY(1, 1) PRIMARY KEY, " & _
                    "JFixAssetID    INT DEFAULT 0 FOREIGN KEY REFERENCES TFixAsset(JID) ON DELETE CASCADE, " & _
                	"JDeptID        INT DEFAULT 0, " & _
                	"JPersentRate   DECIMAL(18, 6) DEFAULT 0, " & _
                	"JExpensesAccID INT DEFAULT 0 " & _
              ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAssetChangeBill') drop table TFixAssetChangeBill"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetChangeBill " & _
              "( " & _
                	"JID                 INT IDENTITY(1, 1) PRIMARY KEY, " & _
                	"JDeptID             INT DEFAULT 0, " & _
                	"JBillCode           VARCHAR(20) DEFAULT '', " & _
                	"JBillDate           DATETIME, " & _
                	"JFixAssetID         INT DEFAULT 0, " & _
                	"JChangeType         INT DEFAULT 0, " & _
                	"JChangeReason       VARCHAR(200) DEFAULT '', " & _
                	"JHandleID           INT DEFAULT 0, " & _
                	"JOldOpenAmt         DECIMAL(18, 4) DEFAULT 0, " & _
                	"JNewOpenAmt         DECIMAL(18, 4) DEFAULT 0, " & _
                	"JOldSalvageRate     DECIMAL(18, 6) DEFAULT 0, " & _
                	"JNewSalvageRate     DECIMAL(18, 6) DEFAULT 0, " & _
                	"JOldSalvageValue    DECIMAL(18, 4) DEFAULT 0, " & _
                	"JNewSalvageValue    DECIMAL(18, 4) DEFAULT 0, " & _
                	"JOldDepreciationAmt DECIMAL(18, 4) DEFAULT 0, " & _
                	"JNewDepreciationAmt DECIMAL(18, 4) DEFAULT 0, " & _
                	"JOldDeprecMethod    INT DEFAULT 0, " & _
                	"JNewDeprecMethod    INT DEFAULT 0, " & _
                	"JUseableMonth       INT DEFAULT 0, " & _
                	"JUsedMonth          INT DEFAULT 0, " & _
                	"JWorkUnit           VARCHAR(30) DEFAULT '', " & _
                	"JOldUseableMonth    INT DEFAULT 0, " & _
                	"JNewUseableMonth    INT DEFAULT 0, " & _
                	"JOldUseStateID      INT DEFAULT 0, " & _
                	"JNewUseStateID      INT DEFAULT 0, " & _
                	"JInputrID           INT DEFAULT 0, " & _
                	"JUseID              INT DEFAULT 0, " & _
                	"JAccJID             INT DEFAULT 0 " & _
                ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAssetChangeDeptGrid') drop table TFixAssetChangeDeptGrid"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetChangeDeptGrid " & _
              "( " & _
                	"JID             INT IDENTITY(1, 1) PRIMARY KEY, " & _
                	"JBillID         INT DEFAULT 0 FOREIGN KEY REFERENCES TFixAssetChangeBill(JID) ON DELETE CASCADE, " & _
                	"JDeptID         INT DEFAULT 0, " & _
                	"JPersentRate    DECIMAL(18, 6) DEFAULT 0, " & _
                	"JExpensesAccID  INT DEFAULT 0, " & _
                	"JOldNewID       INT DEFAULT 0 " & _
                ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAssetDecrease') drop table TFixAssetDecrease"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetDecrease " & _
              "( " & _
                	"JID                 INT IDENTITY(1, 1) PRIMARY KEY, " & _
                	"JDeptID             INT DEFAULT 0, " & _
                	"JFixAssetID         INT DEFAULT 0, " & _
                	"JBillDate           DATETIME, " & _
                	"JDecreaseID	        INT DEFAULT 0, " & _
                	"JOldOpenAmt         DECIMAL(18,4) DEFAULT 0, " & _
                	"JOldDepreciationAmt DECIMAL(18,4) DEFAULT 0, " & _
                	"JReceiveAmt         DECIMAL(18, 6) DEFAULT 0, " & _
                	"JExpensesAmt        DECIMAL(18, 6) DEFAULT 0, " & _
                	"JChangeReason       VARCHAR(200) DEFAULT '', " & _
                	"JInputrID           INT DEFAULT 0, " & _
                	"JUseID              INT DEFAULT 0, " & _
                	"JAccJID             INT DEFAULT 0 " & _
                ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAssetWorkload') drop table TFixAssetWorkload"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetWorkload " & _
              "( " & _
                  	"JID          INT IDENTITY(1, 1) PRIMARY KEY, " & _
                  	"JDeptID      INT DEFAULT 0, " & _
                  	"JYear        INT DEFAULT 0, " & _
                  	"JMonth       INT DEFAULT 0, " & _
                  	"JFixAssetID  INT DEFAULT 0, " & _
                  	"JWorkloadQty DECIMAL(18, 6) DEFAULT 0, " & _
                  	"JInputrID    INT DEFAULT 0, " & _
                  	"JAccrual     INT DEFAULT 0 " & _
                  ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TDepreciation') drop table TDepreciation"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TDepreciation " & _
              "( " & _
                  	"JID                INT IDENTITY(1, 1) PRIMARY KEY, " & _
                  	"JYear              INT DEFAULT 0, " & _
                  	"JMonth             INT DEFAULT 0, " & _
                  	"JFixAssetID        INT DEFAULT 0, " & _
                  	"JDeptID            INT DEFAULT 0, " & _
                  	"JDepreciationAmt   DECIMAL(18, 4) DEFAULT 0, " & _
                  	"JDepreciationAccID INT DEFAULT 0, " & _
                  	"JAuxDeptID         INT DEFAULT 0, " & _
                  	"JAccJID            INT DEFAULT 0 " & _
                  ") "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAssetAcc') drop table TFixAssetAcc"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetAcc( " & _
                "  	JID                    INT IDENTITY(1,1) PRIMARY KEY," & _
                "  	JYear                  INT DEFAULT 0," & _
                "  	JMonth                 INT DEFAULT 0," & _
                "  	JDeptID                INT DEFAULT 0," & _
                "  	JFixAssetID            INT DEFAULT 0," & _
                "  	JFixAssetOpenAmt       DECIMAL(18,4) DEFAULT 0," & _
                "  	JFixAssetCurrentInAmt  DECIMAL(18,4) DEFAULT 0," & _
                "  	JFixAssetCurrentOutAmt DECIMAL(18,4) DEFAULT 0," & _
                "  	JFixAssetEndAmt        DECIMAL(18,4) DEFAULT 0," & _
                "  	JDeprecOpenAmt         DECIMAL(18,4) DEFAULT 0," & _
                "  	JDeprecCurrentInAmt    DECIMAL(18,4) DEFAULT 0," & _
                "  	JDeprecCurrentOutAmt   DECIMAL(18,4) DEFAULT 0," & _
                "  	JDeprecEndAmt          DECIMAL(18,4) DEFAULT 0," & _
                "  	JMonthDeprecRate       DECIMAL(18,6)  DEFAULT 0," & _
                "  	JMonthDeprecAmt        DECIMAL(18,4) DEFAULT 0" & _
                "  ) "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'TFixAssetAccHist') drop table TFixAssetAccHist"
        PRunTransCmd(sql)

        sql = "CREATE TABLE TFixAssetAccHist( " & _
                     "  	JID INT IDENTITY(1,1) PRIMARY KEY, " & _
                     "  	JYear                  INT DEFAULT 0, " & _
                     "  	JMonth                 INT DEFAULT 0, " & _
                     "  	JDeptID                INT DEFAULT 0, " & _
                     "  	JFixAssetID            INT DEFAULT 0, " & _
                     "	JFixAssetOpenAmt       DECIMAL(18,4) DEFAULT 0, " & _
                     "	JFixAssetCurrentInAmt  DECIMAL(18,4) DEFAULT 0, " & _
                     "	JFixAssetCurrentOutAmt DECIMAL(18,4) DEFAULT 0, " & _
                     "	JFixAssetEndAmt        DECIMAL(18,4) DEFAULT 0, " & _
                     "	JDeprecOpenAmt         DECIMAL(18,4) DEFAULT 0, " & _
                     "	JDeprecCurrentInAmt    DECIMAL(18,4) DEFAULT 0, " & _
                     "	JDeprecCurrentOutAmt   DECIMAL(18,4) DEFAULT 0, " & _
                     "	JDeprecEndAmt          DECIMAL(18,4) DEFAULT 0, " & _
                     "	JMonthDeprecRate       DECIMAL(18,6) DEFAULT 0, " & _
                     "	JMonthDeprecAmt        DECIMAL(18,4) DEFAULT 0 " & _
                     " ) "
        PRunTransCmd(sql)

        sql = "INSERT TUserFunc " & _
              "	SELECT 1, 1702, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1702, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 1703, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1703, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 1704, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1704, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 1705, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1705, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 30773, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 30773, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 30165, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 30166, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 30167, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 30168, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 61846, 35050 " & _
              "	UNION ALL " & _
              "		SELECT 1, 61846, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 61846, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 61847, 35050 " & _
              "	UNION ALL " & _
              "	    SELECT 1, 61847, 35051 " & _
              "	    UNION ALL " & _
              "	    SELECT 1, 61847, 35060 "
        PRunTransCmd(sql)

        sql = "INSERT TUserGroupFunc " & _
              "	SELECT 1, 1702, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1702, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1702, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 1703, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1703, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1703, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 1704, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1704, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1704, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 1705, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 1705, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35040 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 1705, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 30773, 35010 " & _
              "	UNION ALL " & _
              "		SELECT 1, 30773, 35020 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35030 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35050 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35051 " & _
              "		UNION ALL " & _
              "		SELECT 1, 30773, 35060 " & _
              "		UNION ALL " & _
              "	SELECT 1, 30165, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 30166, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 30167, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 30168, 35010 " & _
              "	UNION ALL " & _
              "	SELECT 1, 61846, 35050 " & _
              "	UNION ALL " & _
              "	    SELECT 1, 61846, 35051 " & _
              "	    UNION ALL " & _
              "	    SELECT 1, 61846, 35060 " & _
              "	    UNION ALL " & _
              "	SELECT 1, 61847, 35050 " & _
              "    UNION ALL " & _
              "	    SELECT 1, 61847, 35051 " & _
              "	    UNION ALL " & _
              "	    SELECT 1, 61847, 35060 "
        PRunTransCmd(sql)

        sql = "INSERT TFixAssetClass " & _
              "	SELECT '001', '土地', 0, 30165, 0 " & _
              "	UNION ALL " & _
              "		SELECT '002', '建筑类', 0, 30165, 0 " & _
              "		UNION ALL " & _
              "		SELECT '003', '机器设备类', 0, 30165, 0 " & _
              "		UNION ALL " & _
              "		SELECT '004', '运输设备类', 0, 30165, 0 " & _
              "		UNION ALL " & _
              "		SELECT '005', '电子设备机器及其它', 0, 30165, 0 " & _
              "		UNION ALL " & _
              "	SELECT '001', '直接购入', 0, 30166, 0 " & _
              "	UNION ALL " & _
              "		SELECT '002', '投资者投入', 0, 30166, 0 " & _
              "		UNION ALL " & _
              "		SELECT '003', '捐赠', 0, 30166, 0 " & _
              "		UNION ALL " & _
              "		SELECT '004', '盘盈', 0, 30166, 0 " & _
              "		UNION ALL " & _
              "		SELECT '005', '在建工程投入', 0, 30166, 0 " & _
              "		UNION ALL " & _
              "		SELECT '006', '融资租入', 0, 30166, 0 " & _
              "		UNION ALL " & _
              "	SELECT '001', '出售', 0, 30167, 0 " & _
              "	UNION ALL " & _
              "		SELECT '002', '盘亏', 0, 30167, 0 " & _
              "		UNION ALL " & _
              "		SELECT '003', '投资转出', 0, 30167, 0 " & _
              "		UNION ALL " & _
              "		SELECT '004', '捐赠转出', 0, 30167, 0 " & _
              "		UNION ALL " & _
              "		SELECT '005', '报废', 0, 30167, 0 " & _
              "		UNION ALL " & _
              "		SELECT '006', '毁损', 0, 30167, 0 " & _
              "		UNION ALL " & _
              "		SELECT '007', '融资租出', 0, 30167, 0 " & _
              "		UNION ALL " & _
              "	SELECT '001', '使用中', 0, 30168, 0 " & _
              "	UNION ALL " & _
              "		SELECT '002', '未使用', 0, 30168, 1 " & _
              "		UNION ALL " & _
              "		SELECT '003', '不需用', 0, 30168, 1 "
        PRunTransCmd(sql)

        sql = "INSERT TBodyCol " & _
              "	SELECT 30773, 10, 'JAssetCode', '资产编号', '资产编号', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 20, 'JAssetName', '资产名称', '资产名称', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 30, 'JBarCode', '条码编号', '条码编号', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 40, 'JCardCode', '卡片编号', '卡片编号', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 50, 'JModel', '规格型号', '规格型号', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 60, 'JFixAssetDeptName', '所属机构', '所属机构', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 70, 'JFixAssetClassName', '资产分类', '资产分类', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 80, 'JProductPlace', '产地', '产地', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 90, 'JFixAccName', '资产科目', '资产科目', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 100, 'JDepreciationAccName', '折旧科目', '折旧科目', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 110, 'JliquidateAccName', '清理科目', '清理科目', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 120, 'JManufacturer', '制造商', '制造商', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 130, 'JAddName', '增加方式', '增加方式', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 140, 'JUseStateName', '使用状态', '使用状态', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 150, 'JDepositary', '存放处', '存放处', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 160, 'JDepreciationMethodName', '折旧方法', '折旧方法', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 170, 'JDepreciationTypeName', '计提类型', '计提类型', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 180, 'JOpenAmt', '原值', '原值', 128, 1, 1, 7, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 190, 'JDepreciationAmt', '折旧额', '折旧额', 128, 1, 1, 7, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 200, 'JNetAmt', '净值', '净值', 128, 1, 1, 7, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 210, 'JSalvageRate', '预计净残值率', '预计净残值率', 128, 1, 1, 7, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 220, 'JSalvageValue', '预计净残值', '预计净残值', 128, 1, 1, 7, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 230, 'JUseableMonth', '预计使用月份/预计工作总量', '预计使用月份/预计工作总量', 128, 1, 1, 7, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 240, 'JUsedMonth', '已计提月份/累计工作量', '已计提月份/累计工作量', 128, 1, 1, 7, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 250, 'JInAccDate', '入账日期', '入账日期', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 260, 'JIsCleanupName', '是否清理', '是否清理', 128, 1, 1, 1, 128 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 270, 'JAddType', '资产类型', '资产类型', 128, 1, 1, 1, 128 " & _
              "	UNION AlL " & _
              "	SELECT 3077366, 10, 'JClassName', '使用部门名称', '使用部门名称', 60, 1, 1, 1, 60 " & _
              "	UNION ALL " & _
              "	SELECT 3077366, 20, 'JPersentRate', '占用比例(%)', '占用比例(%)', 30, 1, 1, 7, 30 " & _
              "	UNION ALL " & _
              "	SELECT 3077366, 30, 'JAccName', '对应科目名称', '对应科目名称', 60, 1, 1, 1, 60 " & _
              "	UNION ALL " & _
              "	SELECT 1704, 10, 'JAssetCode', '资产编号', '资产编号', 100, 1, 1, 1, 100 " & _
              "	UNION ALL " & _
              "	SELECT 1704, 20, 'JAssetName', '固定资产', '固定资产', 177, 1, 1, 1, 177 " & _
              "	UNION ALL " & _
              "	SELECT 1704, 30, 'JUseableMonth', '工作总量', '工作总量', 100, 1, 1, 1, 100 " & _
              "	UNION ALL " & _
              "	SELECT 1704, 40, 'JUsedMonth', '期初累计工作量', '期初累计工作量', 100, 1, 1, 1, 100 " & _
              "	UNION ALL " & _
              "	SELECT 1704, 50, 'JPrevWorkloadQty', '上期工作量', '上期工作量', 96, 1, 1, 1, 100 " & _
              "	UNION ALL " & _
              "	SELECT 1704, 60, 'JWorkloadQty', '本期工作量', '本期工作量', 96, 1, 1, 1, 100 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 30, 'JDeptName', '所属机构', '所属机构', 30, 1, 1, 1, 30 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 40, 'JFixAssetCode', '固定资产编号', '固定资产编号', 25, 1, 1, 1, 25 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 50, 'JFixAssetName', '固定资产名称', '固定资产名称', 25, 1, 1, 1, 25 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 60, 'JFixAssetClass', '固定资产类别', '固定资产类别', 25, 1, 1, 1, 25 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 70, 'JFixAssetOpenAmt', '期初余额', '期初余额', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 80, 'JFixAssetCurrentInAmt', '本期增加', '本期增加', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 90, 'JFixAssetCurrentOutAmt', '本期减少', '本期减少', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 100, 'JFixAssetEndAmt', '期末余额', '期末余额', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 110, 'JDeprecOpenAmt', '期初余额', '期初余额', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 120, 'JDeprecCurrentInAmt', '本期增加', '本期增加', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 130, 'JDeprecCurrentOutAmt', '本期减少', '本期减少', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 140, 'JDeprecEndAmt', '期末余额', '期末余额', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 150, 'JDepreciationAmt', '计提折旧金额', '计提折旧金额', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 160, 'JNetOpenAmt', '期初', '期初', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 170, 'JNetEndAmt', '期末', '期末', 20, 1, 1, 1, 20 " & _
              "	UNION ALL " & _
              "	SELECT 61847, 10, 'JDeptName', '所属机构', '所属机构', 30, 1, 1, 1, 30    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 20, 'JFixAssetCode', '固定资产编号', '固定资产编号', 25, 1, 1, 1, 25    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 30, 'JFixAssetName', '固定资产名称', '固定资产名称', 25, 1, 1, 1, 25    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 40, 'JFixAssetClassName', '固定资产类别', '固定资产类别', 25, 1, 1, 1, 25    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 50, 'JModel', '规格', '规格', 30, 1, 1, 1, 30    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 60, 'JSummary', '摘要', '摘要', 30, 1, 1, 1, 30    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 70, 'JInstruction', '说明', '说明', 30, 1, 1, 1, 30    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 80, 'JBillDate', '单据日期', '单据日期', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 90, 'JFixassetInAmt', '增加', '增加', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 100, 'JFixassetOutAmt', '减少', '减少', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 110, 'JFixAssetEnd', '余额', '余额', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 120, 'JDeprecInAmt', '增加', '增加', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 130, 'JDeprecOutAmt', '减少', '减少', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 140, 'JDeprecEnd', '余额', '余额', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 150, 'JDepreciation', '计提折旧', '计提折旧', 20, 1, 1, 1, 20    " & _
              "	UNION ALL   " & _
              "	 SELECT 61847, 160, 'JNetAmt', '净值', '净值', 20, 1, 1, 1, 20 "
        PRunTransCmd(sql)

        sql = "INSERT INTO TopBottom " & _
              "	SELECT 1703, 0, '固定资产减少', '固定资产减少', 90, 10, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 10, '单据日期', '单据日期', 30, 30, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 20, '记账机构', '记账机构', 120, 30, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 30, '固定资产', '固定资产', 30, 40, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 40, '减少方式', '减少方式', 120, 40, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 50, '清理收入', '清理收入', 30, 50, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 60, '清理费用', '清理费用', 120, 50, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 70, '清理原因', '清理原因', 30, 60, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 1703, 80, '制单人', '制单人', 120, 80, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 0, '固定资产卡片', '固定资产卡片', 90, 10, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 10, '固定资产编号', '固定资产编号：', 15, 20, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 20, '固定资产名称', '固定资产名称：', 15, 25, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 30, '资产卡片编号', '资产卡片编号：', 15, 30, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 40, '固定资产条码', '固定资产条码：', 15, 35, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 50, '固定资产分类', '固定资产分类：', 15, 40, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 60, '固定资产科目', '固定资产科目：', 15, 45, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 70, '累计折旧科目', '累计折旧科目：', 15, 50, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 80, '资产清理科目', '资产清理科目：', 15, 55, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 90, '　　记账机构', '　　记账机构：', 110, 20, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 100, '　　增加方式', '　　增加方式：', 110, 25, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 110, '　　使用状态', '　　使用状态：', 110, 30, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 120, '　　　制造商', '　　　制造商：', 110, 35, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 130, '　　　　产地', '　　　　产地：', 110, 40, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 140, '　　规格型号', '　　规格型号：', 110, 45, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 150, '　　　存放处', '　　　存放处：', 110, 50, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 160, '　　入账日期', '　　入账日期：', 110, 55, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 170, '　　折旧方法', '　　折旧方法：', 15, 65, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 180, '　　计提类型', '　　计提类型：', 15, 70, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 190, '　　　　原值', '　　　　原值：', 15, 75, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 200, '　累计折旧额', '　累计折旧额：', 15, 80, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 210, '　　　　净值', '　　　　净值：', 15, 85, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 220, '　预计净残值', '　预计净残值：', 110, 65, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 230, '预计净残值率', '预计净残值率：', 110, 70, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 240, '预计使用月份', '预计使用月份：', 110, 75, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 250, '预计工作总量', '预计工作总量：', 110, 75, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 260, '　已计提月份', '　已计提月份：', 110, 80, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 270, '　累计工作量', '　累计工作量：', 110, 80, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 280, '　工作量单位', '　工作量单位：', 110, 85, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 290, '　　月折旧额', '　　月折旧额：', 110, 85, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 300, '　　月折旧率', '　　月折旧率：', 110, 90, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 310, '使用部门', '使用部门：', 20, 100, 0, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 320, '操作员', '操作员：', 20, 150, 1, 1, '' " & _
              "	UNION ALL " & _
              "	SELECT 30773, 330, '打印时间', '打印时间：', 110, 150, 1, 1, 'JPrintTime' "
        PRunTransCmd(sql)

        sql = "INSERT INTO TBodyLocation " & _
              "	SELECT 1703, 15, 36, 8, 8, 1, 1, 0, 1, '本页小计', '合计', 0, 0, 1, 1, 0 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 20, 105, 8, 5, 0, 1, 0, 0, '本页小计', '合　　计',0 , 0, 0, 0, 0 "
        PRunTransCmd(sql)

        sql = "INSERT INTO TPageSetup " & _
              "	SELECT 1704, 'A4', 0, 150, 150, 200, 200 " & _
              "	UNION ALL " & _
              "	SELECT 30773, 'A4', 0, 150, 150, 200, 200 " & _
              "	UNION ALL " & _
              "	SELECT 61846, 'A4', 1, 150, 150, 200, 200 " & _
              "	UNION ALL " & _
              "	SELECT 61847, 'A4', 1, 150, 150, 200, 200 "
        PRunTransCmd(sql)


        sql = "if exists(select * from sysobjects where name = 'VFixAssetDept') drop view VFixAssetDept"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VFixAssetDept " & _
                "AS " & _
                "SELECT TDepartment.JClassName, " & _
                		"TFixAssetDept.JID, " & _
                		"TFixAssetDept.JFixAssetID, " & _
                		"TFixAssetDept.JDeptID, " & _
                		"TFixAssetDept.JPersentRate, " & _
                		"TFixAssetDept.JExpensesAccID, " & _
                		"TAccount.JAccName " & _
                	"FROM TFixAssetDept " & _
                		"LEFT OUTER JOIN TAccount ON TFixAssetDept.JExpensesAccID = TAccount.JID " & _
                		"LEFT OUTER JOIN TDepartment ON TFixAssetDept.JDeptID = TDepartment.JID "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'VFixAsset') drop view VFixAsset"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VFixAsset " & _
                "AS " & _
                "SELECT TFixAsset.JID, " & _
                		"TFixAsset.JCardCode, " & _
                		"TFixAsset.JAssetCode, " & _
                		"TFixAsset.JBarCode, " & _
                		"TFixAsset.JAssetName, " & _
                		"TFixAsset.JModel, " & _
                		"TFixAsset.JDeptID, " & _
                		"TDepartment.JClassName AS JFixAssetDeptName, " & _
                		"TFixAsset.JFixClassID, " & _
                		"TFixAssetClass_2.JClassName AS JFixAssetClassName, " & _
                		"TFixAsset.JProductPlace, " & _
                		"TFixAsset.JFixAccID, " & _
                		"TAccount.JAccName AS JFixAccName, " & _
                		"TFixAsset.JDepreciationAccID, " & _
                		"TAccount_1.JAccName AS JDepreciationAccName, " & _
                		"TFixAsset.JliquidateAccID, " & _
                		"TAccount_2.JAccName AS JliquidateAccName, " & _
                		"TFixAsset.JManufacturer, " & _
                		"TFixAsset.JAddID, " & _
                		"TFixAssetClass_1.JClassName AS JAddName, " & _
                		"TFixAsset.JUseStateID, " & _
                		"TFixAssetClass.JClassName AS JUseStateName, " & _
                		"TFixAsset.JDepositary, " & _
                		"TFixAsset.JDepreciationMethod, " & _
                		"CASE TFixAsset.JDepreciationMethod " & _
                			"WHEN 0 THEN '不计提折旧' " & _
                			"WHEN 1 THEN '年限平均法' " & _
                			"WHEN 2 THEN '工作量法' " & _
                			"WHEN 3 THEN '双倍余额递减法' " & _
                			"WHEN 4 THEN '年数总和法' " & _
                		"END AS JDepreciationMethodName, " & _
                		"TFixAsset.JDepreciationType, " & _
                		"CASE TFixAsset.JDepreciationType " & _
                			"WHEN 0 THEN '按原值和预计使用期间计提折旧' " & _
                			"WHEN 1 THEN '按净值和剩余使用期间计提折旧' " & _
                		"END AS JDepreciationTypeName, " & _
                		"TFixAsset.JOpenAmt, " & _
                		"TFixAsset.JDepreciationAmt, " & _
                		"TFixAsset.JNetAmt, " & _
                		"TFixAsset.JSalvageRate, " & _
                		"TFixAsset.JSalvageValue, " & _
                		"TFixAsset.JUseableMonth, " & _
                		"TFixAsset.JUsedMonth, " & _
                		"TFixAsset.JWorkUnit, " & _
                		"TFixAsset.JMonthDeprecRate, " & _
                		"TFixAsset.JMonthDeprecAmt, " & _
                		"TFixAsset.JInAccDate, " & _
                		"TFixAsset.JAddType, " & _
                		"CASE TFixAsset.JAddType " & _
                			"WHEN 0 THEN '原始资产' " & _
                			"WHEN 1 THEN '本期增加' " & _
                			"WHEN 2 THEN '原始资产' " & _
                		"END AS JAddTypeName, " & _
                		"ISNULL(TFixAsset.JIsCleanup, 0) AS JIsCleanup, " & _
                		"Case TFixAsset.JIsCleanup " & _
                			"WHEN 0 THEN '未清理' " & _
                			"WHEN 1 THEN '已清理' " & _
                		"END AS JIsCleanupName " & _
                	"FROM TFixAsset " & _
                		"LEFT OUTER JOIN TAccount " & _
                		     "ON TFixAsset.JFixAccID = TAccount.JID " & _
                		"LEFT OUTER JOIN TAccount TAccount_1 " & _
                		     "ON TFixAsset.JDepreciationAccID = TAccount_1.JID " & _
                		"LEFT OUTER JOIN TAccount TAccount_2 " & _
                		     "ON TFixAsset.JliquidateAccID = TAccount_2.JID " & _
                		"LEFT OUTER JOIN TFixAssetClass TFixAssetClass_2 " & _
                		     "ON TFixAsset.JFixClassID = TFixAssetClass_2.JID " & _
                		"LEFT OUTER JOIN TFixAssetClass TFixAssetClass_1 " & _
                		     "ON TFixAsset.JAddID = TFixAssetClass_1.JID " & _
                		"LEFT OUTER JOIN TFixAssetClass " & _
                		     "ON TFixAsset.JUseStateID = TFixAssetClass.JID " & _
                		"LEFT OUTER JOIN TDepartment " & _
                		     "ON TFixAsset.JDeptID = TDepartment.JID "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'VFixAssetDecrease') drop view VFixAssetDecrease"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VFixAssetDecrease " & _
              "AS " & _
              "SELECT TFixAssetDecrease.JID, " & _
              "       TFixAssetDecrease.JDeptID, " & _
              "       TDepartment.JClassName AS JDeptName, " & _
              "       TFixAssetDecrease.JFixAssetID, " & _
              "       TFixAsset.JAssetName AS JFixAssetName, " & _
              "       TFixAssetDecrease.JBillDate, " & _
              "       TFixAssetDecrease.JDecreaseID, " & _
              "       TFixAssetClass.JClassName AS JDecreaseName, " & _
              "       TFixAssetDecrease.JReceiveAmt, " & _
              "       TFixAssetDecrease.JExpensesAmt, " & _
              "       TFixAssetDecrease.JChangeReason, " & _
              "       TFixAssetDecrease.JInputrID, " & _
              "       TUser.JUserName, " & _
              "       TFixAssetDecrease.JUseID, " & _
              "       CASE  " & _
              "			WHEN TFixAssetDecrease.JUseID >= 0 THEN '正常' " & _
              "			WHEN TFixAssetDecrease.JUseID = -1 THEN '作废'" & _
              "       END AS JUse " & _
              "FROM   TFixAssetDecrease " & _
              "	LEFT OUTER JOIN TUser " & _
              "	     ON  TFixAssetDecrease.JInputrID = TUser.JID " & _
              "	LEFT OUTER JOIN TDepartment " & _
              "	     ON  TFixAssetDecrease.JDeptID = TDepartment.JID " & _
              "	LEFT OUTER JOIN TFixAssetClass " & _
              "	     ON  TFixAssetDecrease.JDecreaseID = TFixAssetClass.JID " & _
              "	LEFT OUTER JOIN TFixAsset " & _
              "	     ON  TFixAssetDecrease.JFixAssetID = TFixAsset.JID "
        PRunTransCmd(sql)


        sql = "if exists(select * from sysobjects where name = 'VFixAssetChangeBill') drop view VFixAssetChangeBill"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VFixAssetChangeBill " & _
              "AS " & _
              "SELECT TFixAssetChangeBill.JID, " & _
              "       TFixAssetChangeBill.JDeptID, " & _
              "       TDepartment.JClassName AS JDeptName, " & _
              "       TFixAssetChangeBill.JBillCode, " & _
              "       TFixAssetChangeBill.JBillDate, " & _
              "       TFixAssetChangeBill.JFixAssetID, " & _
              "       TFixAsset.JAssetName, " & _
              "       TFixAssetChangeBill.JChangeType, " & _
              "       CASE TFixAssetChangeBill.JChangeType " & _
              "			WHEN 0 THEN '原值变动' " & _
              "			WHEN 1 THEN '折旧方法调整' " & _
              "			WHEN 2 THEN '预计使用月份调整' " & _
              "			WHEN 3 THEN '累计折旧调整' " & _
              "			WHEN 4 THEN '净残值(率)调整' " & _
              "			WHEN 5 THEN '工作总量调整' " & _
              "			WHEN 6 THEN '使用状态变动' " & _
              "			WHEN 7 THEN '部门转移'" & _
              "       END AS JChangeTypeName, " & _
              "       TFixAssetChangeBill.JChangeReason, " & _
              "       TFixAssetChangeBill.JHandleID, " & _
              "       TEmployee.JEmpName, " & _
              "       TFixAssetChangeBill.JOldOpenAmt, " & _
              "       TFixAssetChangeBill.JNewOpenAmt, " & _
              "       TFixAssetChangeBill.JOldSalvageRate, " & _
              "       TFixAssetChangeBill.JNewSalvageRate, " & _
              "       TFixAssetChangeBill.JOldSalvageValue, " & _
              "       TFixAssetChangeBill.JNewSalvageValue, " & _
              "       TFixAssetChangeBill.JOldDepreciationAmt, " & _
              "       TFixAssetChangeBill.JNewDepreciationAmt, " & _
              "       TFixAssetChangeBill.JOldDeprecMethod, " & _
              "       TFixAssetClass.JClassName AS JOldMethodName, " & _
              "       TFixAssetChangeBill.JNewDeprecMethod, " & _
              "       TFixAssetClass_1.JClassName AS JNewMethodName, " & _
              "       TFixAssetChangeBill.JUseableMonth, " & _
              "       TFixAssetChangeBill.JUsedMonth, " & _
              "       TFixAssetChangeBill.JWorkUnit, " & _
              "       TFixAssetChangeBill.JOldUseableMonth, " & _
              "       TFixAssetChangeBill.JNewUseableMonth, " & _
              "       TFixAssetChangeBill.JOldUseStateID, " & _
              "       TFixAssetClass_2.JClassName AS JOldStateName, " & _
              "       TFixAssetChangeBill.JNewUseStateID, " & _
              "       TFixAssetClass_3.JClassName AS JNewStateName, " & _
              "       TFixAssetChangeBill.JInputrID, " & _
              "       TUser.JUserName, " & _
              "       TFixAssetChangeBill.JUseID, " & _
              "       CASE " & _
              "			WHEN TFixAssetChangeBill.JUseID >= 0 THEN '正常' " & _
              "			WHEN TFixAssetChangeBill.JUseID = -1 THEN '作废'" & _
              "       END AS JUseName " & _
              "FROM   TFixAssetChangeBill " & _
              "	LEFT OUTER JOIN TDepartment " & _
              "	     ON  TFixAssetChangeBill.JDeptID = TDepartment.JID " & _
              "	LEFT OUTER JOIN TFixAsset " & _
              "	     ON  TFixAssetChangeBill.JFixAssetID = TFixAsset.JID " & _
              "	LEFT OUTER JOIN TFixAssetClass " & _
              "	     ON  TFixAssetChangeBill.JOldDeprecMethod = TFixAssetClass.JID " & _
              "	LEFT OUTER JOIN TFixAssetClass TFixAssetClass_1 " & _
              "	     ON  TFixAssetChangeBill.JNewDeprecMethod = TFixAssetClass_1.JID " & _
              "	LEFT OUTER JOIN TFixAssetClass TFixAssetClass_2 " & _
              "	     ON  TFixAssetChangeBill.JOldUseStateID = TFixAssetClass_2.JID " & _
              "	LEFT OUTER JOIN TFixAssetClass TFixAssetClass_3 " & _
              "	     ON  TFixAssetChangeBill.JNewUseStateID = TFixAssetClass_3.JID " & _
              "	LEFT OUTER JOIN TEmployee " & _
              "	     ON  TFixAssetChangeBill.JHandleID = TEmployee.JID " & _
              "	LEFT OUTER JOIN TUser " & _
              "	     ON  TFixAssetChangeBill.JInputrID = TUser.JID "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'VFixAssetChangeDeptGrid') drop view VFixAssetChangeDeptGrid"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VFixAssetChangeDeptGrid " & _
              "AS " & _
              "SELECT TDepartment.JClassName, " & _
              "       TFixAssetChangeDeptGrid.JID, " & _
              "       TFixAssetChangeDeptGrid.JBillID, " & _
              "        TFixAssetChangeDeptGrid.JDeptID, " & _
              "       TFixAssetChangeDeptGrid.JPersentRate, " & _
              "        TFixAssetChangeDeptGrid.JExpensesAccID, " & _
              "       TAccount.JAccName, " & _
              "       TFixAssetChangeDeptGrid.JOldNewID, " & _
              "       CASE TFixAssetChangeDeptGrid.JOldNewID " & _
              "            WHEN 0 THEN '旧部门' " & _
              "            WHEN 1 THEN '新部门' " & _
              "       END AS JOldNew " & _
              "FROM TFixAssetChangeDeptGrid " & _
              "	LEFT OUTER JOIN TDepartment " & _
              "	     ON  TFixAssetChangeDeptGrid.JDeptID = TDepartment.JID " & _
              "	LEFT OUTER JOIN TAccount " & _
              "	     ON  TFixAssetChangeDeptGrid.JExpensesAccID = TAccount.JID "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'VDepreciation') drop view VDepreciation"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VDepreciation " & _
              "AS " & _
              "SELECT YEAR(VFA.JInAccDate) JYear, " & _
              "       MONTH(VFA.JInAccDate) JMonth, " & _
              "       VFA.JID JFixAssetID, " & _
              "       VFA.JAssetCode, " & _
              "       VFA.JAssetName, " & _
              "       VFA.JDeptID, " & _
              "       VFA.JFixAssetDeptName JDeptName, " & _
              "       (VFA.JMonthDeprecAmt * (VFAD.JPersentRate / 100)) JDepreciationAmt, " & _
              "       VFAD.JExpensesAccID JDepreciationAccID, " & _
              "       VFAD.JAccName JDepreciationAccName, " & _
              "       VFAD.JDeptID JAuxDeptID, " & _
              "       VFAD.JClassName JUseDeptName, " & _
              "       0 JAccJID " & _
              "FROM   VFixAsset VFA " & _
              "    LEFT OUTER JOIN VFixAssetDept VFAD " & _
              "         ON  VFAD.JFixAssetID = VFA.JID " & _
              "WHERE VFA.JIsCleanup = 0 " & _
              "      AND VFA.JDepreciationMethod > 0 " & _
              "      AND VFA.JAddType IN (0, 2) "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'VDeprecBrowse') drop view VDeprecBrowse"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VDeprecBrowse " & _
              "AS " & _
              "SELECT TDeprec.JID, " & _
              "       TDeprec.JYear, " & _
              "       TDeprec.JMonth, " & _
              "       TDeprec.JFixAssetID, " & _
              "       TFA.JAssetCode, " & _
              "       TFA.JAssetName, " & _
              "       TDeprec.JDeptID, " & _
              "       TDept.JClassName JDeptName, " & _
              "       TDeprec.JAuxDeptID, " & _
              "       TDept1.JClassName JUseDeptName, " & _
              "       TDeprec.JDepreciationAccID, " & _
              "       TA.JAccName JDepreciationAccName, " & _
              "       TDeprec.JDepreciationAmt, " & _
              "       TDeprec.JAccJID " & _
              "FROM   TDepreciation TDeprec " & _
              "	LEFT OUTER JOIN TAccount TA " & _
              "	     ON  TDeprec.JDepreciationAccID = TA.JID " & _
              "	LEFT OUTER JOIN TDepartment TDept " & _
              "	     ON  TDeprec.JDeptID = TDept.JID " & _
              "	LEFT OUTER JOIN TDepartment TDept1 " & _
              "	     ON  TDeprec.JAuxDeptID = TDept1.JID " & _
              "	LEFT OUTER JOIN TFixAsset TFA " & _
              "	     ON  TDeprec.JFixAssetID = TFA.JID "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'VAssetChangeBrowse') drop view VAssetChangeBrowse"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VAssetChangeBrowse " & _
              "AS " & _
              "SELECT JID, " & _
              "       JAssetName, " & _
              "       JID AS JFixAssetID, " & _
              "       JDeptID, " & _
              "       JFixAssetDeptName AS JDeptName, " & _
              "       JInAccDate AS JDateTime, " & _
              "       1 AS JDataTypeID, " & _
              "       '新增固定资产' AS JDataType, " & _
              "       '' AS JDataDescription " & _
              "FROM   VFixAsset " & _
              "WHERE  JAddType = 1 " & _
              "UNION ALL " & _
              "SELECT JID, " & _
              "       JFixAssetName, " & _
              "       JFixAssetID, " & _
              "       JDeptID, " & _
              "       JDeptName, " & _
              "       JBillDate, " & _
              "       -1 AS JDataTypeID, " & _
              "       '固定资产清理' AS JDataType, " & _
              "       '' AS JDataDescription " & _
              "FROM   VFixAssetDecrease " & _
              "WHERE  JUseID >= 0 " & _
              "UNION ALL " & _
              "SELECT JID, " & _
              "       JAssetName, " & _
              "       JFixAssetID, " & _
              "       JDeptID, " & _
              "       JDeptName, " & _
              "       JBillDate, " & _
              "       0 AS JDataTypeID, " & _
              "       '固定资产变动' AS JDataType, " & _
              "       '' AS JDataDescription " & _
              "FROM   VFixAssetChangeBill " & _
              "WHERE  JUseID >= 0 "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'CFixAssetWorkload') drop proc CFixAssetWorkload"
        PRunTransCmd(sql)

        sql = "CREATE PROC CFixAssetWorkload " & _
              "	@department INT, " & _
              "	@curYear INT, " & _
              "	@curMonth INT " & _
              "AS " & _
              "DECLARE @preYear INT " & _
              "DECLARE @preMonth INT " & _
              " " & _
              "SET  @preYear = @curYear " & _
              "SET  @preMonth = @curMonth - 1 " & _
              " " & _
              "IF @curMonth = 1 " & _
              "BEGIN " & _
              "	SET @preYear = @curYear - 1 " & _
              "	SET @preMonth = 12 " & _
              "END " & _
              " " & _
              "SELECT TFixAssetWorkload.JID, " & _
              "       TFixAsset.JDeptID, " & _
              "       TDepartment.JClassName, " & _
              "       @curYear AS JYear, " & _
              "       @curMonth AS JMonth, " & _
              "       TFixAsset.JID AS JFixAssetID, " & _
              "       TFixAsset.JAssetCode, " & _
              "       TFixAsset.JAssetName, " & _
              "       TFixAsset.JUseableMonth, " & _
              "       TFixAsset.JUsedMonth, " & _
              "       ISNULL(preTFixAssetWorkload.JWorkloadQty, 0) AS JPrevWorkloadQty, " & _
              "       ISNULL(TFixAssetWorkload.JWorkloadQty, 0) AS JWorkloadQty, " & _
              "       TFixAssetWorkload.JInputrID, " & _
              "       ISNULL(TFixAssetWorkload.JAccrual, 0) AS JAccrual " & _
              "FROM   TFixAsset " & _
              "       LEFT OUTER JOIN TDepartment " & _
              "            ON TFixAsset.JDeptID = TDepartment.JID " & _
              "       LEFT OUTER JOIN (SELECT JFixAssetID, " & _
              "	 		                   JWorkloadQty " & _
              "			 	        FROM   TFixAssetWorkload " & _
              "				        WHERE  JYear = @preYear " & _
              "				               AND JMonth = @preMonth " & _
              "       ) AS preTFixAssetWorkload " & _
              "	        ON preTFixAssetWorkload.JFixAssetID = TFixAsset.JID " & _
              "       LEFT OUTER JOIN (SELECT JID, " & _
              "                               JFixAssetID, " & _
              "                               JWorkloadQty, " & _
              "                               JInputrID, " & _
              "                               JAccrual " & _
              "	                    FROM   TFixAssetWorkload " & _
              "				        WHERE  JYear = @curYear " & _
              "				  	           AND JMonth = @curMonth " & _
              "       ) AS TFixAssetWorkload " & _
              "	        ON TFixAssetWorkload.JFixAssetID = TFixAsset.JID " & _
              "WHERE JAddType IN (0, 2) " & _
              "      AND TFixAsset.JDeptID = @department " & _
              "      AND JDepreciationMethod = 2 " & _
              "      AND JIsCleanup = 0 "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'CWorkloadBrowser') drop proc CWorkloadBrowser"
        PRunTransCmd(sql)

        sql = "CREATE PROC CWorkloadBrowser " & _
              "	@department INT, " & _
              "	@curYear INT, " & _
              "	@curMonth INT " & _
              "AS " & _
              "DECLARE @preYear   INT " & _
              "DECLARE @preMonth  INT " & _
              " " & _
              "SET @preYear = @curYear " & _
              "SET @preMonth = @curMonth - 1 " & _
              " " & _
              "IF @curMonth = 1 " & _
              "BEGIN " & _
              "    SET @preYear = @curYear - 1 " & _
              "    SET @preMonth = 12 " & _
              "END " & _
              " " & _
              "SELECT TFixAssetWorkload.JID, " & _
              "       TFixAssetWorkload.JDeptID, " & _
              "       VFixAsset.JFixAssetDeptName, " & _
              "       TFixAssetWorkload.JYear, " & _
              "       TFixAssetWorkload.JMonth, " & _
              "       TFixAssetWorkload.JFixAssetID, " & _
              "       VFixAsset.JAssetCode, " & _
              "       VFixAsset.JAssetName, " & _
              "       VFixAsset.JUseableMonth, " & _
              "       VFixAsset.JUsedMonth, " & _
              "       ISNULL(TPreWorkload.JWorkloadQty, 0) AS JPreWorkloadQty, " & _
              "       ISNULL(TFixAssetWorkload.JWorkloadQty, 0) AS JWorkloadQty, " & _
              "       TFixAssetWorkload.JInputrID, " & _
              "       ISNULL(TFixAssetWorkload.JAccrual, 0) AS JAccrual " & _
              "FROM   TFixAssetWorkload " & _
              "       LEFT OUTER JOIN VFixAsset " & _
              "            ON  TFixAssetWorkload.JFixAssetID = VFixAsset.JID " & _
              "       LEFT OUTER JOIN ( " & _
              "                SELECT JFixAssetID, " & _
              "                       JWorkloadQty " & _
              "                FROM   TFixAssetWorkload " & _
              "                WHERE  JYear = @preYear " & _
              "                       AND JMonth = @preMonth " & _
              "       ) AS TPreWorkload " & _
              "            ON  TFixAssetWorkload.JFixAssetID = TPreWorkload.JFixAssetID " & _
              "WHERE  TFixAssetWorkload.JDeptID = @department " & _
              "       AND JYear = @curYear " & _
              "       AND JMonth = @curMonth "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'CFixAssetAccountAcc') drop proc CFixAssetAccountAcc"
        PRunTransCmd(sql)

        sql = "CREATE PROC CFixAssetAccountAcc          " & _
            "    @BeginYM INT,          " & _
            "    @EndYM INT  " & _
            "AS   " & _
            " SELECT JYear,        " & _
            "       JMonth,        		" & _
            "       JDeptID,        " & _
            "       JFixAssetID,       " & _
            "       JFixAssetOpenAmt,        " & _
            "       JFixAssetCurrentInAmt,        " & _
            "       JFixAssetCurrentOutAmt,        " & _
            "       JFixAssetEndAmt,        " & _
            "       JDeprecOpenAmt,        " & _
            "       JDeprecCurrentInAmt,        " & _
            "       JDeprecCurrentOutAmt,        " & _
            "       JDeprecEndAmt,        " & _
            "       JMonthDeprecRate,        " & _
            "       JMonthDeprecAmt " & _
            "FROM   TFixAssetAccHist " & _
            "WHERE  (JYear * 100 + JMonth)     >= @BeginYM " & _
            "       AND (JYear * 100 + JMonth) <= @EndYM " & _
            "UNION ALL " & _
            " SELECT JYear,        " & _
            "       JMonth,        " & _
            "       aa.JDeptID,         		" & _
            "       JFixAssetID,         		" & _
            "       JFixAssetOpenAmt       = SUM(JFixAssetOpenAmt),         		" & _
            "       JFixAssetCurrentInAmt  = SUM(JFixAssetCurrentInAmt),         		" & _
            "       JFixAssetCurrentOutAmt = SUM(JFixAssetCurrentOutAmt),         		" & _
            "       JFixAssetEndAmt        = SUM(JFixAssetEndAmt),         		" & _
            "       JDeprecOpenAmt         = SUM(JDeprecOpenAmt),         		" & _
            "       JDeprecCurrentInAmt    = SUM(JDeprecCurrentInAmt),         		" & _
            "       JDeprecCurrentOutAmt   = SUM(JDeprecCurrentOutAmt),         		" & _
            "       JDeprecEndAmt          = SUM(JDeprecEndAmt),         		 " & _
            "       JMonthDeprecRate,        		" & _
            "       JMonthDeprecAmt         		 " & _
            "FROM   ( " & _
            "           SELECT JYear, " & _
            "                  JMonth, " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt, " & _
            "                  JFixAssetCurrentInAmt, " & _
            "                  JFixAssetCurrentOutAmt, " & _
            "                  JFixAssetEndAmt, " & _
            "                  JDeprecOpenAmt, " & _
            "                  JDeprecCurrentInAmt, " & _
            "                  JDeprecCurrentOutAmt, " & _
            "                  JDeprecEndAmt " & _
            "           FROM   TFixAssetAcc " & _
            "           WHERE  (JYear * 100 + JMonth)     >= @BeginYM " & _
            "                  AND (JYear * 100 + JMonth) <= @EndYM " & _
            "           UNION ALL " & _
            " " & _
            "           SELECT JYear                  = YEAR(JInAccDate), " & _
            "                  JMonth                 = MONTH(JInAccDate), " & _
            "                  JDeptID, " & _
            "                  JFixAssetID            = JID, " & _
            "                  JFixAssetOpenAmt       = 0.0, " & _
            "                  JFixAssetCurrentInAmt  = JOpenAmt, " & _
            "                  JFixAssetCurrentOutAmt = 0.0, " & _
            "                  JFixAssetEndAmt        = 0.0, " & _
            "                  JDeprecOpenAmt         = 0.0, " & _
            "                  JDeprecCurrentInAmt    = JDepreciationAmt, " & _
            "                  JDeprecCurrentOutAmt   = 0.0, " & _
            "                  JDeprecEndAmt          = 0.0 " & _
            "           FROM   TFixAsset " & _
            "           WHERE  JAddType       = 1 " & _
            "                  AND JIsCleanup = 0 " & _
            "                  AND (YEAR(JInAccDate) * 100 + MONTH(JInAccDate)) >= @BeginYM " & _
            "                  AND (YEAR(JInAccDate) * 100 + MONTH(JInAccDate)) <= @EndYM " & _
            "           UNION ALL " & _
            " " & _
            "           SELECT JYear                  = YEAR(JBillDate), " & _
            "                  JMonth                 = MONTH(JBillDate), " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt       = 0.0, " & _
            "                  JFixAssetCurrentInAmt  = JNewOpenAmt - JOldOpenAmt, " & _
            "                  JFixAssetCurrentOutAmt = 0.0, " & _
            "                  JFixAssetEndAmt        = 0.0, " & _
            "                  JDeprecOpenAmt         = 0.0, " & _
            "                  JDeprecCurrentInAmt    = JNewDepreciationAmt - JOldDepreciationAmt, " & _
            "                  JDeprecCurrentOutAmt   = 0.0, " & _
            "                  JDeprecEndAmt          = 0.0 " & _
            "           FROM   TFixAssetChangeBill " & _
            "           WHERE  JChangeType                                    IN (0, 3) " & _
            "                  AND JUseID                                     >= 0 " & _
            "                  AND (YEAR(JBillDate) * 100 + MONTH(JBillDate)) >= @BeginYM " & _
            "                  AND (YEAR(JBillDate) * 100 + MONTH(JBillDate)) <= @EndYM " & _
            "				   " & _
            "		  UNION ALL   " & _
            "		  SELECT JYear, " & _
            "                  JMonth, " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt       = 0.0, " & _
            "                  JFixAssetCurrentInAmt  = 0.0, " & _
            "                  JFixAssetCurrentOutAmt = 0.0, " & _
            "                  JFixAssetEndAmt        = 0.0, " & _
            "                  JDeprecOpenAmt         = 0.0, " & _
            "                  JDeprecCurrentInAmt    = JDepreciationAmt, " & _
            "                  JDeprecCurrentOutAmt   = 0.0, " & _
            "                  JDeprecEndAmt          = 0.0   " & _
            "		  FROM   (  " & _
            "					  SELECT JYear,         " & _
            "						 JMonth,         " & _
            "						 JDeptID, " & _
            "						 JFixAssetID, " & _
            "						 JDepreciationAmt = SUM(JDepreciationAmt) " & _
            "					  FROM   TDepreciation " & _
            "				      WHERE  (JYear * 100 + JMonth)     >= @BeginYM " & _
            "				          AND (JYear * 100 + JMonth) <= @EndYM " & _
            "						" & _
            "				  GROUP BY          " & _
            "					  JYear,          " & _
            "					  JMonth,          " & _
            "					  JDeptID,          " & _
            "					  JFixAssetID      " & _
            "			  ) AS a   " & _
            "	 UNION ALL    " & _
            "           SELECT JYear                  = YEAR(JBillDate), " & _
            "                  JMonth                 = MONTH(JBillDate), " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt       = 0, " & _
            "                  JFixAssetCurrentInAmt  = 0, " & _
            "                  JFixAssetCurrentOutAmt = JOldOpenAmt, " & _
            "                  JFixAssetEndAmt        = 0, " & _
            "                  JDeprecOpenAmt         = 0, " & _
            "                  JDeprecCurrentInAmt    = 0, " & _
            "                  JDeprecCurrentOutAmt   = JOldDepreciationAmt, " & _
            "                  JDeprecEndAmt          = 0 " & _
            "           FROM   TFixAssetDecrease " & _
            "           WHERE  (YEAR(JBillDate) * 100 + MONTH(JBillDate))     >= @BeginYM " & _
            "                  AND (YEAR(JBillDate) * 100 + MONTH(JBillDate)) <= @EndYM " & _
            "                  AND JUseID >= 0 " & _
            "       ) AS aa " & _
            "       LEFT OUTER JOIN TFixAsset " & _
            "            ON  TFixAsset.JID = aa.JFixAssetID " & _
            "GROUP BY " & _
            "       JYear, " & _
            "       JMonth, " & _
            "       aa.JDeptID, " & _
            "       JFixAssetID, " & _
            "       JMonthDeprecRate, " & _
            "       JMonthDeprecAmt "
        PRunTransCmd(sql)

        sql = "if exists(select * from sysobjects where name = 'CFixAssetAccReport') drop proc CFixAssetAccReport"
        PRunTransCmd(sql)

        sql = "CREATE PROC CFixAssetAccReport @BeginYM   VARCHAR(20), @EndYM     VARCHAR(20), @Condition VARCHAR(300) AS EXEC(' CREATE TABLE #datasource ( 	JYear                   INT, 	JMonth                  INT, 	JDeptID                 INT, 	JFixAssetID             INT, 	JFixAssetOpenAmt        DECIMAL(18, 4), 	JFixAssetCurrentInAmt   DECIMAL(18, 4), 	JFixAssetCurrentOutAmt  DECIMAL(18, 4), 	JFixAssetEndAmt         DECIMAL(18, 4), 	JDeprecOpenAmt          DECIMAL(18, 4), 	JDeprecCurrentInAmt     DECIMAL(18, 4), 	JDeprecCurrentOutAmt    DECIMAL(18, 4), 	JDeprecEndAmt           DECIMAL(18, 4), 	JMonthDeprecRate        DECIMAL(18, 4), 	JMonthDeprecAmt         DECIMAL(18, 4) ) INSERT INTO #datasource EXEC CFixAssetAccountAcc   " & _
          "    @BeginYM = ' + @BeginYM + ',   " & _
          "    @EndYM = ' + @EndYM + ' SELECT JDeptID = ds.JDeptID, " & _
          "       JDeptName = TDept.JClassName, " & _
          "       JFixAssetID = ds.JFixAssetID, " & _
          "       JFixAssetCode = TFA.JAssetCode, " & _
          "       JFixAssetName = TFA.JAssetName, " & _
          "       JFixAssetClass = TFAC.JClassName, " & _
          "       JFixAssetOpenAmt = SUM(ds.JFixAssetOpenAmt), " & _
          "       JFixAssetCurrentInAmt = SUM(ds.JFixAssetCurrentInAmt), " & _
          "       JFixAssetCurrentOutAmt = SUM(ds.JFixAssetCurrentOutAmt), " & _
          "       JFixAssetEndAmt = SUM(ds.JFixAssetOpenAmt + ds.JFixAssetCurrentInAmt " & _
          "           - ds.JFixAssetCurrentOutAmt), " & _
          "       JDeprecOpenAmt = SUM(ds.JDeprecOpenAmt), " & _
          "       JDeprecCurrentInAmt = SUM(ds.JDeprecCurrentInAmt), " & _
          "       JDeprecCurrentOutAmt = SUM(ds.JDeprecCurrentOutAmt), " & _
          "       JDeprecEndAmt = SUM(ds.JDeprecOpenAmt + ds.JDeprecCurrentInAmt " & _
          "           - ds.JDeprecCurrentOutAmt), " & _
          "       JDepreciationAmt = ISNULL(SUM(TD.JDepreciationAmt), 0), " & _
          "       JNetOpenAmt = SUM(ds.JFixAssetOpenAmt - ds.JDeprecOpenAmt), " & _
          "       JNetEndAmt = SUM((ds.JFixAssetOpenAmt + ds.JFixAssetCurrentInAmt " & _
          "           - ds.JFixAssetCurrentOutAmt) - (ds.JDeprecOpenAmt + ds.JDeprecCurrentInAmt " & _
          "           - ds.JDeprecCurrentOutAmt)) " & _
          "FROM   #datasource ds " & _
          "       LEFT OUTER JOIN (SELECT JFixID = TA.JID, " & _
          "                               TA.JCardCode, " & _
          "                               TA.JAssetCode, " & _
          "                               TA.JBarCode, " & _
          "                               TA.JAssetName, " & _
          "                               TA.JModel, " & _
          "                               JDptID = TA.JDeptID, " & _
          "                               JFixClsID = TA.JFixClassID, " & _
          "                               TA.JProductPlace, " & _
          "                               TA.JFixAccID, " & _
          "                               TA.JDepreciationAccID, " & _
          "                               TA.JManufacturer, " & _
          "                               TA.JAddID, " & _
          "                               JUseStID = TA.JUseStateID, " & _
          "                               TA.JDepositary, " & _
          "                               JDeprecMth = TA.JDepreciationMethod, " & _
          "                               TA.JDepreciationType, " & _
          "                               TA.JOpenAmt, " & _
          "                               TA.JDepreciationAmt, " & _
          "                               TA.JNetAmt, " & _
          "                               TA.JSalvageRate, " & _
          "                               TA.JSalvageValue, " & _
          "                               TA.JUseableMonth, " & _
          "                               TA.JUsedMonth, " & _
          "                               TA.JWorkUnit, " & _
          "                               TA.JMonthDeprecRate, " & _
          "                               TA.JMonthDeprecAmt, " & _
          "                               TA.JInAccDate, " & _
          "                               TA.JIsCleanup, " & _
          "                               TA.JAddType, " & _
          "                               TA.JAccJID, " & _
          "                               TA.JliquidateAccID, " & _
          "                               JUseDeptID = TAD.JDeptID " & _
          "                        FROM   TFixAsset TA " & _
          "                               LEFT OUTER JOIN TFixAssetDept TAD " & _
          "                                    ON  TA.JID = TAD.JFixAssetID " & _
          "       ) TFA " & _
          "            ON  JFixID = ds.JFixAssetID " & _
          "       LEFT OUTER JOIN TDepartment TDept " & _
          "            ON  TDept.JID = ds.JDeptID " & _
          "       LEFT OUTER JOIN TFixAssetClass TFAC " & _
          "            ON  TFAC.JID = TFA.JFixClsID " & _
          "       LEFT OUTER JOIN TDepreciation TD " & _
          "            ON  TD.JFixAssetID = ds.JFixAssetID ' + @Condition + '" & _
          " GROUP BY " & _
          "       ds.JFixAssetID, " & _
          "       TFA.JAssetCode, " & _
          "       TFA.JAssetName, " & _
          "       TFAC.JClassName, " & _
          "       ds.JDeptID, " & _
          "       TDept.JClassName ') "
        PRunTransCmd(sql)
        sql = "if exists(select * from sysobjects where name = 'VFixAssetDetailReport') drop view VFixAssetDetailReport"
        PRunTransCmd(sql)

        sql = "CREATE VIEW VFixAssetDetailReport " & _
                "AS    " & _
                "SELECT JFixAssetID, " & _
                "       JDeptID = TFixAsset.JDeptID, " & _
                "       JDeptName = TDepartment.JClassName, " & _
                "       JFixAssetCode = TFixAsset.JAssetCode, " & _
                "       JFixAssetName = TFixAsset.JAssetName, " & _
                "       JFixAssetClassID = TFixAsset.JFixClassID, " & _
                "       JFixAssetClassName = TFixAssetClass.JClassName, " & _
                "       JModel = TFixAsset.JModel, " & _
                "       JSummary = VFixAssetDetailReport.JSummary, " & _
                "       JInstruction = VFixAssetDetailReport.JInstruction, " & _
                "       JBillDate = VFixAssetDetailReport.JBillDate, " & _
                "       JFixAssetInAmt = SUM(VFixAssetDetailReport.JFixAssetInAmt), " & _
                "       JFixAssetOutAmt = SUM(VFixAssetDetailReport.JFixAssetOutAmt), " & _
                "       JFixAssetEnd = SUM(VFixAssetDetailReport.JFixAssetEndAmt), " & _
                "       JDeprecInAmt = SUM(VFixAssetDetailReport.JDeprecInAmt), " & _
                "       JDeprecOutAmt = SUM(VFixAssetDetailReport.JDeprecOutAmt), " & _
                "       JDeprecEnd = SUM(VFixAssetDetailReport.JDeprecEndAmt), " & _
                "       JDepreciation = SUM(VFixAssetDetailReport.JDepreciation), " & _
                "       JNetAmt = SUM(VFixAssetDetailReport.JNetAmt) " & _
                "FROM   ( " & _
                "SELECT JFixAssetID = TFixAsset.JID, " & _
                "       JSummary = '期初', " & _
                "       JInstruction = '', " & _
                "       JBillDate = ISNULL(CAST(TFAA.JYear AS VARCHAR(10)) + '-' + " & _
                "           CAST(TFAA.JMonth AS VARCHAR(10)) + '-28 00:00:00', TFixAsset.JInAccDate), " & _
                "       JFixAssetInAmt = 0.0, " & _
                "       JFixAssetOutAmt = 0.0, " & _
                "       JFixAssetEndAmt = ISNULL(TFAA.JFixAssetOpenAmt, 0.0), " & _
                "       JDeprecInAmt = 0.0, " & _
                "       JDeprecOutAmt = 0.0, " & _
                "       JDeprecEndAmt = ISNULL(TFAA.JDeprecOpenAmt, 0.0), " & _
                "       JDepreciation = 0.0, " & _
                "       JNetAmt = ISNULL(TFAA.JFixAssetOpenAmt - TFAA.JDeprecOpenAmt, 0.0) " & _
                "FROM   TFixAsset " & _
                "       LEFT OUTER JOIN ( " & _
                "                           SELECT * " & _
                "                           FROM   TFixAssetAcc " & _
                "                           UNION ALL " & _
                "                           SELECT * " & _
                "                           FROM   TFixAssetAccHist " & _
                "                       ) TFAA                  " & _
                "                ON TFAA.JFixAssetID = TFixAsset.JID " & _
                "UNION ALL " & _
                "SELECT JFixAssetID = TD.JFixAssetID, " & _
                "       JSummary = CAST(TD.JYear AS VARCHAR(10)) + '年' + " & _
                "           CAST(TD.JMonth AS VARCHAR(10)) + '月计提折旧', " & _
                "       JInstruction = '', " & _
                "       JBillDate = CAST(TD.JYear AS VARCHAR(10)) + '-' + CAST(TD.JMonth AS VARCHAR(10)) " & _
                "           + '-28 01:00:00', " & _
                "       JFixAssetInAmt = 0.0, " & _
                "       JFixAssetOutAmt = 0.0, " & _
                "       JFixAssetEndAmt = TFAA.JFixAssetOpenAmt, " & _
                "       JDeprecInAmt = TD.JDepreciationAmt, " & _
                "       JDeprecOutAmt = 0.0, " & _
                "       JDeprecEndAmt = TFAA.JDeprecOpenAmt + TD.JDepreciationAmt, " & _
                "       JDepreciation = TD.JDepreciationAmt, " & _
                "       JNetAmt = TFAA.JFixAssetOpenAmt - (TFAA.JDeprecOpenAmt + TD.JDepreciationAmt) " & _
                "FROM   TDepreciation TD " & _
                "       LEFT OUTER JOIN ( " & _
                "                           SELECT * " & _
                "                           FROM   TFixAssetAcc " & _
                "                           UNION ALL " & _
                "                           SELECT * " & _
                "                           FROM   TFixAssetAccHist  " & _
                "                       ) TFAA " & _
                "            ON  TFAA.JFixAssetID = TD.JFixAssetID " & _
                "                AND TFAA.JYear = TD.JYear " & _
                "                AND TFAA.JMonth = TD.JMonth " & _
                "UNION ALL " & _
                "SELECT JFixAssetID = JFixAssetID, " & _
                "       JSummary = CASE JChangeType " & _
                "                       WHEN 0 THEN CASE " & _
                "                                        WHEN JOldOpenAmt > JNewOpenAmt THEN '原值调减' " & _
                "                                        ELSE '原值调增' " & _
                "                                   END " & _
                "                       WHEN 3 THEN CASE " & _
                "                                        WHEN JOldDepreciationAmt > JNewDepreciationAmt THEN '累计折旧调减' " & _
                "                                        ELSE '累计折旧调增' " & _
                "                                   END " & _
                "                  END, " & _
                "       JInstruction = CASE JChangeType " & _
                "                           WHEN 0 THEN '调前原值' + SUBSTRING(CAST(JOldOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JOldOpenAmt AS VARCHAR(20))) - 2) + ', 调后原值' + SUBSTRING(CAST(JNewOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JNewOpenAmt AS VARCHAR(20))) - 2) " & _
                "                           WHEN 3 THEN '调前累计折旧' + SUBSTRING(CAST(JOldDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JOldDepreciationAmt AS VARCHAR(20))) - 2) + ', 调后累计折旧' + SUBSTRING(CAST(JNewDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JNewDepreciationAmt AS VARCHAR(20))) - 2) " & _
                "                      END, " & _
                "       JBillDate = JBillDate, " & _
                "       JFixAssetInAmt = CASE " & _
                "                             WHEN JNewOpenAmt > JOldOpenAmt THEN JNewOpenAmt - JOldOpenAmt " & _
                "                             ELSE 0.0 " & _
                "                        END, " & _
                "       JFixAssetOutAmt = CASE " & _
                "                              WHEN JOldOpenAmt > JNewOpenAmt THEN JOldOpenAmt - JNewOpenAmt " & _
                "                              ELSE 0.0 " & _
                "                         END, " & _
                "       JFixAssetEnd = JNewOpenAmt, " & _
                "       JDeprecInAmt = CASE " & _
                "                           WHEN JNewDepreciationAmt > JOldDepreciationAmt THEN JNewDepreciationAmt - JOldDepreciationAmt " & _
                "                           ELSE 0.0 " & _
                "                      END, " & _
                "       JDeprecOutAmt = CASE " & _
                "                            WHEN JOldDepreciationAmt > JNewDepreciationAmt THEN JOldDepreciationAmt - JNewDepreciationAmt " & _
                "                            ELSE 0.0 " & _
                "                       END, " & _
                "       JDeprecEndAmt = JNewDepreciationAmt, " & _
                "       JDepreciation = 0.0, " & _
                "       JNetAmt = JNewOpenAmt - JNewDepreciationAmt " & _
                "FROM   TFixAssetChangeBill " & _
                "WHERE  JChangeType IN (0, 3) " & _
                "       AND JUseID >= 0 " & _
                "UNION ALL " & _
                "SELECT JFixAssetID = JFixAssetID, " & _
                "       JSummary = '资产减少', " & _
                "       JInstruction = '原值' + SUBSTRING(CAST(JOldOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JOldOpenAmt AS VARCHAR(20))) - 2) + ', 累计折旧' + SUBSTRING(CAST(JOldDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JOldDepreciationAmt AS VARCHAR(20))) - 2), " & _
                "       JBillDate = JBillDate, " & _
                "       JFixAssetInAmt = 0.0, " & _
                "       JFixAssetOutAmt = JOldOpenAmt, " & _
                "       JFixAssetEnd = 0.0, " & _
                "       JDeprecInAmt = 0.0, " & _
                "       JDeprecOutAmt = JOldDepreciationAmt, " & _
                "       JDeprecEndAmt = 0.0, " & _
                "       JDepreciation = 0.0, " & _
                "       JNetAmt = 0.0 " & _
                "FROM   TFixAssetDecrease " & _
                "WHERE  JUseID >= 0 " & _
                "UNION ALL " & _
                "SELECT JFixAsset = JID, " & _
                "       JSummary = '新增资产', " & _
                "       JInstruction = '原值' + SUBSTRING(CAST(JOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JOpenAmt AS VARCHAR(20))) - 2) + ', 累计折旧' + SUBSTRING(CAST(JDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JDepreciationAmt AS VARCHAR(20))) - 2), " & _
                "       JBillDate = JInAccDate, " & _
                "       JFixAssetInAmt = JOpenAmt, " & _
                "       JFixAssetOutAmt = 0.0, " & _
                "       JFixAssetEndAmt = JOpenAmt, " & _
                "       JDeprecInAmt = JDepreciationAmt, " & _
                "       JDeprecOutAmt = 0.0, " & _
                "       JDeprecEndAmt = JDepreciationAmt, " & _
                "       JDepreciation = 0.0, " & _
                "       JNetAmt = JOpenAmt - JDepreciationAmt " & _
                "FROM   TFixAsset " & _
                "WHERE  JAddType = 1 " & _
                "       AND JIsCleanup = 0 " & _
                ") VFixAssetDetailReport " & _
                "LEFT OUTER JOIN TFixAsset " & _
                "     ON  TFixAsset.JID = VFixAssetDetailReport.JFixAssetID " & _
                "LEFT OUTER JOIN TDepartment " & _
                "     ON  TDepartment.JID = TFixAsset.JDeptID " & _
                "LEFT OUTER JOIN TFixAssetClass " & _
                "     ON  TFixAssetClass.JID = TFixAsset.JFixClassID " & _
                "GROUP BY " & _
                "          JFixAssetID, " & _
                "          VFixAssetDetailReport.JBillDate, " & _
                "          TFixAsset.JDeptID, " & _
                "          TDepartment.JClassName, " & _
                "          TFixAsset.JAssetCode, " & _
                "          TFixAsset.JAssetName, " & _
                "          TFixAsset.JFixClassID, " & _
                "          TFixAssetClass.JClassName, " & _
                "          TFixAsset.JModel, " & _
                "          VFixAssetDetailReport.JSummary, " & _
                "          VFixAssetDetailReport.JInstruction "
        PRunTransCmd(sql)

#Region "100+1促销"
        sql = "INSERT tuserfunc " & _
             "SELECT 1, 1410, 35010            " & _
             "UNION ALL          " & _
             "SELECT 1, 1410, 35020             " & _
             "UNION ALL          " & _
             "SELECT 1, 1410, 35030             " & _
             "UNION ALL          " & _
             "SELECT 1, 1410, 35040             " & _
             "UNION ALL          " & _
             "SELECT 1, 1410, 35050             " & _
             "UNION ALL          " & _
             "SELECT 1, 1410, 35060             " & _
             "UNION ALL          " & _
             "SELECT 1, 1411, 35010             " & _
             "UNION ALL          " & _
             "SELECT 1, 1411, 35020             " & _
             "UNION ALL          " & _
             "SELECT 1, 1411, 35030             " & _
             "UNION ALL          " & _
             "SELECT 1, 1411, 35040             " & _
             "UNION ALL          " & _
             "SELECT 1, 1411, 35050             " & _
             "UNION ALL          " & _
             "SELECT 1, 1411, 35060 "
        PRunTransCmd(sql)
        sql = "INSERT INTO TUserGroupFunc " & _
            "SELECT 1, 1410, 35010             " & _
            "UNION ALL          " & _
            "SELECT 1, 1410, 35020             " & _
            "UNION ALL          " & _
            "SELECT 1, 1410, 35030             " & _
            "UNION ALL          " & _
            "SELECT 1, 1410, 35040             " & _
            "UNION ALL          " & _
            "SELECT 1, 1410, 35050             " & _
            "UNION ALL          " & _
            "SELECT 1, 1410, 35060             " & _
            "UNION ALL          " & _
            "SELECT 1, 1411, 35010             " & _
            "UNION ALL          " & _
            "SELECT 1, 1411, 35020             " & _
            "UNION ALL          " & _
            "SELECT 1, 1411, 35030             " & _
            "UNION ALL          " & _
            "SELECT 1, 1411, 35040             " & _
            "UNION ALL          " & _
            "SELECT 1, 1411, 35050             " & _
            "UNION ALL          " & _
            "SELECT 1, 1411, 35060 "
        PRunTransCmd(sql)
        sql = "INSERT TBillInfo " & _
             "SELECT 1410, '100+1促销单', 'BO', 0, '' " & _
             "UNION ALL " & _
             "SELECT 1411, '组合促销', 'BV', 0, '' "
        PRunTransCmd(sql)
        sql = "INSERT tbodycol " & _
             "SELECT 1410, 10, 'JGoodsCode', '货品编码', '货品编码', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1410, 20, 'JGoodsName', '货品名称', '货品名称', 60, 1, 1, 1, 60 " & _
             "UNION ALL " & _
             "SELECT 1410, 30, 'JUnit', '单位', '单位', 30, 1, 1, 1, 30 " & _
             "UNION ALL " & _
             "SELECT 1410, 40, 'JGridQty', '数量', '数量', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1410, 50, 'JPointSalePrice', '原价', '原价', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1410, 60, 'JGridPrice', '现价', '现价', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1410, 70, 'JMemo', '备注', '备注', 300, 1, 1, 1, 300 " & _
             "UNION ALL " & _
             "SELECT 1411, 10, 'JGroupCode', '组号', '组号', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1411, 20, 'JGoodsCode', '货品编码', '货品编码', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1411, 30, 'JGoodsName', '货品名称', '货品名称', 60, 1, 1, 1, 60 " & _
             "UNION ALL " & _
             "SELECT 1411, 40, 'JUnit', '单位', '单位', 30, 1, 1, 1, 30 " & _
             "UNION ALL " & _
             "SELECT 1411, 50, 'JGridQty', '数量', '数量', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1411, 60, 'JPointSalePrice', '原价', '原价', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1411, 70, 'JGridPrice', '单价', '单价', 40, 1, 1, 1, 40 " & _
             "UNION ALL " & _
             "SELECT 1411, 80, 'JMemo', '备注', '备注', 250, 1, 1, 1, 250 "
        PRunTransCmd(sql)
        sql = "CREATE TABLE T100Add1Bill( " & _
              "  JID int IDENTITY(1,1) PRIMARY KEY,   " & _
              " JDeptID INT DEFAULT 0, JUseDept VARCHAR(200) DEFAULT '', JBillCode varchar(20) DEFAULT 0, " & _
              "            JBillDate DATETIME, JBillType INT DEFAULT 0, JBeginDate DATETIME, JEndDate DATETIME, JBeginTime DATETIME, JEndTime DATETIME, " & _
              " JBuyAmt DECIMAL(18,4) DEFAULT 0, JQty DECIMAL(18,4) DEFAULT 0, JMemo VARCHAR(200) DEFAULT '', JHandleID INT DEFAULT 0, JChkrID INT DEFAULT 0, JInputrID INT DEFAULT 0, JUseID INT DEFAULT 0 " & _
              ") "
        PRunTransCmd(sql)
        sql = "CREATE TABLE T100Add1Grid( " & _
            "  JID int IDENTITY(1,1) PRIMARY KEY,   " & _
            " JBillID INT DEFAULT 0, JGroupCode VARCHAR(30) DEFAULT '', JGoodsID INT DEFAULT 0,   JGridQty decimal(18,6) DEFAULT 0, JPointSalePrice decimal(18,6) DEFAULT 0, JGridPrice decimal(18,6) DEFAULT 0, JMultiUnitID INT DEFAULT 0,  JTransRate decimal(18,6) DEFAULT 0, JMemo VARCHAR(100) DEFAULT '', JOrderID INT DEFAULT 0, JUseID INT DEFAULT 0 " & _
            ") "
        PRunTransCmd(sql)

        sql = "CREATE VIEW V100Add1Grid " & _
              "AS     " & _
              "SELECT g.JID,        " & _
              "       JBillID,        " & _
              "       JGroupCode,        " & _
              "       JGoodsID,        " & _
              "       JGoodsCode,        " & _
              "       JGoodsName,        " & _
              "       JUnit,        " & _
              "       JGridQty,        " & _
              "       g.JPointSalePrice,        " & _
              "       JGridPrice,        " & _
              "       JMultiUnitID,        " & _
              "       JTransRate,        " & _
              "       g.JMemo,        " & _
              "       JOrderID = ISNULL(g.JOrderID, 0),        " & _
              "       g.JUseID,        " & _
              "       JUseState = CASE                         " & _
              "                       WHEN g.JUseID = 0 THEN '正常'                         " & _
              "                       WHEN g.JUseID = -2 THEN '完成'                         " & _
              "                       WHEN g.JUseID = -1 THEN '作废'                    " & _
              "                   END " & _
              "FROM T100Add1Grid g      " & _
              "     LEFT OUTER JOIN TGoods           " & _
              "          ON  g.JGoodsID = TGoods.JID "
        PRunTransCmd(sql)
        sql = "CREATE VIEW V100Add1Bill " & _
                  "AS " & _
                  "SELECT JID = ISNULL(b.JID, 0),        " & _
                  "JDeptID = ISNULL(b.JDeptID, 0),        " & _
                  "JDeptName = ISNULL(d.JClassName, ''),        " & _
                  "JBillCode,        " & _
                  "JBillDate,        " & _
                  "JBillType,        " & _
                  "JBeginDate,        " & _
                  "JEndDate,        " & _
                  "JBeginTime,        " & _
                  "JEndTime,        " & _
                  "JBuyAmt,        " & _
                  "JQty,        " & _
                  "JMemo = ISNULL(b.JMemo, ''),        " & _
                  "JHandleID,        " & _
                  "JHandleName = ISNULL(e.JEmpName, ''),        " & _
                  "JInputrID,        " & _
                  "JInputrName = ISNULL(u1.JUserName, ''),        " & _
                  "JChkrID,        " & _
                  "JChkrName = ISNULL(u2.JUserName, ''),        " & _
                  "JUseID = ISNULL(b.JUseID, 0),        " & _
                  "JUseState = CASE                         " & _
                  "WHEN ISNULL(b.JUseID, 0) = -1 THEN '作废'                         " & _
                  "WHEN ISNULL(b.JUseID, 0) = -2 THEN '完成'                         " & _
                  "WHEN ISNULL(b.JUseID, 0) >= 0 THEN '正常'                    " & _
                  "END " & _
              "FROM T100Add1Bill b      " & _
                  "	LEFT OUTER JOIN TEmployee e           " & _
                  "	     ON  e.JID = b.JHandleID      " & _
                  "	LEFT OUTER JOIN TUser u1           " & _
                  "	     ON  u1.JID = b.JInputrID      " & _
                  "	LEFT OUTER JOIN TUser u2           " & _
                  "	     ON  u2.JID = b.JChkrID      " & _
                  "	LEFT OUTER JOIN TDepartment d           " & _
                  "	     ON  d.JID = b.JDeptID "
        PRunTransCmd(sql)

        PInsTBillNumberForNextYear(1410)
        PInsTBillNumberForNextYear(1411)

#End Region
        sql = "ALTER TABLE TPerSalePresentgrid ADD JPresentPrice DECIMAL (18,6)  "
        PRunTransCmd(sql)
        sql = "UPDATE TPerSalePresentgrid SET JPresentPrice=0 "
        PRunTransCmd(sql)

        sql = "alter View VPerSalePresentGrid " & _
            "    as select " & _
            "    g.JID, " & _
            "  g.JBillID, " & _
            "  g.JGoodsID, " & _
            "  JBarCode=case g.JMultiUnitID when 0 then TGoods.JBarCode else TMultiUnit.JBarCode end, " & _
            "  TGoods.JGoodsCode, " & _
            "  TGoods.JGoodsName, " & _
            "  TGoods.JModel, " & _
            "  JUnit=case g.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " & _
            "  g.JPresentQty,g.JPresentPrice, " & _
            " g.JMultiUnitID  " & _
            "From TPerSalePresentGrid g"

        sql = sql & " LEFT OUTER JOIN TGoods on g.JGoodsID= TGoods.JID  " & _
            " LEFT OUTER JOIN TMultiUnit on g.JMultiUnitID= TMultiUnit.JID "
        PRunTransCmd(sql)

        sql = "INSERT INTO TBodyCol SELECT 61901, 350, 'JSalePromoName', '促销方式', '', 20, 1, 1, 0, 100 "
        PRunTransCmd(sql)

        sql = "ALTER PROC CPosBillList2 " & _
         "    @sMachineCode VARCHAR(100) = 'a1', " & _
         "    @Fields VARCHAR(1000) = ' * ', " & _
         "    @GroupFields VARCHAR(1000) = '', " & _
         "    @Con VARCHAR(1000) = '', " & _
         "    @DateCon VARCHAR(1000) = '' " & _
         "AS  " & _
         "SET NOCOUNT ON " & _
         " " & _
         "DECLARE @sql         VARCHAR(5000) " & _
         "DECLARE @sIntoTable  VARCHAR(100) " & _
         " " & _
         "SET @sIntoTable = 'tmp' + @sMachineCode + 'PosBill' " & _
         " " & _
         "EXEC ( " & _
         "         'if exists(select * from sysobjects where name =''' + @sIntoTable + ''') " & _
         "drop table ' + @sIntoTable " & _
         "     ) " & _
         "SET @sql = 'select a.JID, JBillDate, JBillCode = JSequenceID, TStock.JDeptID, " & _
         "JDeptCode=TDepartment.JClassCode, " & _
         "JDeptName=TDepartment.JClassName, " & _
         "JStockID, JStockCode=TStock.JClassCode, JStockName=TStock.JClassName, " & _
         "JMachineID, g.JClassID, JClassCode = isnull(TBasicSort.JClassCode, ''''), " & _
         "JClassName = isnull(TBasicSort.JClassName, ''''), " & _
         "a.JGoodsID, g.JGoodsCode, g.JGoodsName, g.JModel, JMultiUnitID,  " & _
         "JUnit = CASE JMultiUnitID WHEN 0 THEN g.JUnit ELSE TMultiUnit.JUnit END,  " & _
         "JAuxAttID1 = isnull(JAuxAttID1, 0), " & _
         "JAuxAttCode1 = isnull(TGoodsAuxAtt1.JClassCode, ''''),  " & _
         "JAuxAttName1 = isnull(TGoodsAuxAtt1.JClassName, ''''),  " & _
         "JAuxAttID2 = isnull(JAuxAttID2, 0),  JAuxAttCode2 = isnull(TGoodsAuxAtt2.JClassCode, ''''), " & _
         " " & _
         "JAuxAttName2 = isnull(TGoodsAuxAtt2.JClassName, ''''),  a.JPointSalePrice,  " & _
         "JGridQty,JProductCode, " & _
         " " & _
         "JGridPrice = CASE JGridQty WHEN 0 THEN 0.0 ELSE round(JGridAmt / JGridQty, 2) END, " & _
         " " & _
         "JGridAmt = CASE JGridQty WHEN 0 THEN 0.0 ELSE JGridAmt END, " & _
         " " & _
         "a.JInputrID, JUserCode, JUserName, a.JCustomID,  " & _
         "JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''), " & _
         " " & _
         "JCustomName= ISNULL(TMemberCard.JEmpName, ''''),  a.JHandleID, " & _
         "JHandleCode= " & _
         "ISNULL(TEmployee.JEmpCode, ''''),  JHandleName=ISNULL(TEmployee.JEmpName, ''''), " & _
         " " & _
         "g.JSupplyType, " & _
         "JTeamCode, a.JMemo, JSaleType, " & _
         " " & _
         "a.JSupClientID,  JSupClientCode = case a.JSupClientID when 0 then '''' else " & _
         " " & _
         "TSupClient.JSupClientCode end, " & _
         " " & _
         "JSupClientName = case " & _
         "a.JSupClientID when 0 then '''' else TSupClient.JSupClientName end,  JGridType, " & _
         " " & _
         "JGridTypeName = CASE JGridType WHEN 3001 THEN ''收据''  WHEN 3002 THEN ''发票''  " & _
         " " & _
         "ELSE '''' END,  JCRCID, JBillAmt, JWithdrawID, " & _
         "JSaleMethodName = " & _
         "CASE JWithdrawID WHEN 0 THEN ''销售'' WHEN 1 THEN ''退货'' ELSE '''' END,  " & _
         "a.JPriceAttID, JPriceAttName = CASE a.JPriceAttID WHEN 0 THEN ''原价'' " & _
         " " & _
         "WHEN 1 THEN ''分类特价'' WHEN 2 THEN ''促销价'' WHEN 3 THEN ''会员价'' WHEN 4 " & _
         " " & _
         "THEN ''会员折扣'' WHEN 5 THEN ''买一送一(主)'' WHEN 6 THEN ''买一送一(送)'' " & _
         " " & _
         "WHEN 7 THEN ''电子秤商品'' WHEN 9 THEN ''改单价'' WHEN 10 THEN ''货品分类折扣'' " & _
         " " & _
         "WHEN 11 THEN ''开始赠送'' WHEN 12 THEN ''改单价'' WHEN 13 THEN ''100+1促销'' when 14 then ''组合促销'' END into " & _
         " " & _
         "' + @sIntoTable + ' from  (SELECT b.JID, JMachineID, JStockID, JInputrID, " & _
         "JSequenceID, JBillDate, JCustomID, JBillAmt, " & _
         "g.JHandleID, JMemo, " & _
         " " & _
         "JGridType, JTeamCode, JCommissionRate, " & _
         "b.JSupClientID, JWithdrawID, JClientName, JClientAddress, " & _
         " " & _
         "JTakeMethod, JAccBillID, JSaleType, JWeather, " & _
         " " & _
         "JHighestTemp, JLowestTemp, JGoodsID, JGridQty, JGridAmt, JPointSalePrice, " & _
         " " & _
         "JAuxAttID1, JAuxAttID2, JMultiUnitID, JTaxRate, JCRCID, JProductCode, " & _
         " " & _
         "JSettlementID, JSaveCardID, JCreditCardNO, JPriceAttID, JTransRate " & _
         " " & _
         "from TPosBill b " & _
         " " & _
         "left outer join TPosGrid g on  b.JID=g.JBillID ' + @DateCon + '  union all " & _
         " " & _
         "SELECT b.JBillID as JID, JMachineID, JStockID, JInputrID, " & _
         "JSequenceID, JBillDate, JCustomID, JBillAmt, " & _
         "g.JHandleID, JMemo, " & _
         " " & _
         "JGridType, JTeamCode, JCommissionRate, " & _
         "b.JSupClientID, JWithdrawID, JClientName, JClientAddress, " & _
         " " & _
         "JTakeMethod, JAccBillID, JSaleType, JWeather, " & _
         " " & _
         "JHighestTemp, JLowestTemp, JGoodsID, JGridQty, JGridAmt, JPointSalePrice, " & _
         " " & _
         "JAuxAttID1, JAuxAttID2, JMultiUnitID, JTaxRate, JCRCID, JProductCode, " & _
         " " & _
         "JSettlementID, JSaveCardID, JCreditCardNO, JPriceAttID, JTransRate " & _
         " " & _
         "from TPosBillHist b " & _
         " " & _
         "left outer join TPosGridHist g on  b.JBillID=g.JBillID ' + @DateCon + ' ) as a " & _
         " " & _
         "left outer join TStock on  a.JStockID =TStock.JID " & _
         " " & _
         "left outer join TDepartment on  TDepartment.JID =TStock.JDeptID " & _
         " " & _
         "left outer join TGoods g on  g.JID=a.JGoodsID " & _
         " " & _
         "left outer join TBasicSort on  TBasicSort.JID=g.JClassID " & _
         " " & _
         "left outer join TUser on  TUser.JID=a.JInputrID " & _
         " " & _
         "left outer join TMemberCard on  TMemberCard.JID=a.JCustomID " & _
         " " & _
         "left outer join TEmployee on  TEmployee.JID=a.JHandleID " & _
         " " & _
         "LEFT OUTER JOIN TMultiUnit ON  TMultiUnit.JID = a.JMultiUnitID " & _
         " " & _
         "LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON  TGoodsAuxAtt1.JID = " & _
         " " & _
         "a.JAuxAttID1 " & _
         "LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON  TGoodsAuxAtt2.JID = " & _
         "a.JAuxAttID2 " & _
         " " & _
         "LEFT OUTER JOIN TSupClient as TSupClient ON  TSupClient.JID =" & _
         " " & _
         "a.JSupClientID '  " & _
         "EXEC (@sql) " & _
         " " & _
         "SET @sql = 'Select ' + @Fields + ' from ' + @sIntoTable + ' ' + @Con + ' ' + @GroupFields " & _
         " " & _
         "SET @sql = @sql + ' if exists(select * from sysobjects where name =''' + @sIntoTable + ''') " & _
         "drop table ' + @sIntoTable " & _
         " " & _
         "EXEC (@sql)  "
        PRunTransCmd(sql)

    End Sub
#End Region
End Class
