' Rebuilds the TPurchSaleMethod table from scratch and seeds it with four fixed rows, sending each
' SQL statement separately through PRunTransCmd.
Partial Public Class AccountSet

#Region "Create_200_2010_2010_5_20120510"
	Private Sub PAfterCreate2010_4_20100430()
		Dim vSQL As String = ""

		' Dropping any existing table first lets the routine run again, but every row already
		' stored in that table is lost.
		vSQL = "if exists(select * from sysobjects where name ='TPurchSaleMethod') drop table TPurchSaleMethod "
		PRunTransCmd(vSQL)
		vSQL = "CREATE TABLE TPurchSaleMethod " & _
			   "           (JID int identity(1,1) , " & _
			   "           JClassCode VARCHAR(30) DEFAULT '' unique, " & _
			   "           JClassName VARCHAR(60) DEFAULT '', " & _
			   "                  JInOutType int DEFAULT 0, " & _
			   "           JPreSetID int DEFAULT 0, " & _
			   "           JParentID int DEFAULT 0, " & _
			   "               PRIMARY KEY(JID))   "
		PRunTransCmd(vSQL)

		' Turning IDENTITY_INSERT on lets the inserts below supply their own JID values (4001,
		' 4002, 5001, 5002) instead of generated ones.
		vSQL = "SET IDENTITY_INSERT dbo.TPurchSaleMethod on "
		PRunTransCmd(vSQL)
		vSQL = "INSERT INTO TPurchSaleMethod (jid,jclasscode,jclassname,jinouttype,jpresetid,jparentid) " & _
			   "VALUES(4001,'001','一般采购',1,1,0)   "
		PRunTransCmd(vSQL)
		vSQL = "INSERT INTO TPurchSaleMethod (jid,jclasscode,jclassname,jinouttype,jpresetid,jparentid) " & _
			   "VALUES(4002,'002','直拨采购',1,1,0)  "
		PRunTransCmd(vSQL)
		vSQL = "INSERT INTO TPurchSaleMethod  (jid,jclasscode,jclassname,jinouttype,jpresetid,jparentid) " & _
			   "VALUES(5001,'003','一般销售',2,1,0) "
		PRunTransCmd(vSQL)
		vSQL = "INSERT INTO TPurchSaleMethod  (jid,jclasscode,jclassname,jinouttype,jpresetid,jparentid) " & _
			   "VALUES(5002,'004','直拨销售',2,1,0)   "
		PRunTransCmd(vSQL)
		' Once this is off, SQL Server generates JID values again, starting above the highest
		' explicit value, so the next generated row gets 5003.
		vSQL = "SET IDENTITY_INSERT dbo.TPurchSaleMethod off "
		PRunTransCmd(vSQL)

	End Sub
#End Region

End Class
