' Works out which numeric function IDs the current user and installation may open, and reshapes a
' menu tree held in a DataSet. The constructor builds a deny list in iFalseArray through ordered
' PSetMenuFalse and PSetMenuTrue calls, so a later call overrides an earlier one for the same ID.
' It bases this on the registration code, iVerID, client parameters and the fourth line of
' AStationPara.dat, then loads the user's TUserFunc rows into oPowerDS. PPassByPopedom checks the
' deny list, then PVisibleByPopedom against oPowerDS, then PBehindPopedom. The menu methods walk
' JID/JParentID rows in the DataSet's first table to delete, keep, reparent or rename nodes.
Option Strict Off
Imports System.io
Public Class PopedomControl
    ''' <summary>
    ''' Deny list of boxed Integer IDs; IndexOf and Remove match by value, and PSetMenuFalse never
    ''' adds an ID twice.
    ''' </summary>
    Dim iFalseArray As New ArrayList
    Public oPowerDS As DataSet
    Dim oPowerRow() As DataRow
    ''' <summary>
    ''' Filter fragments appended to DataTable.Select expressions: sPepdom needs operation 35010,
    ''' sPepdomParent accepts any of the five listed operations.
    ''' </summary>
    Dim sPepdom As String = " and JOperationID = 35010"
    Dim sPepdomParent As String = " and (JOperationID = 35010 or JOperationID = 35020 or JOperationID = 35030 or " & _
    "JOperationID = 35040 or JOperationID = 35060)"
    Dim ClientPara As ClientDataManage.ClientPara
    Dim SystemPara As SystemShare.SystemPara
    ''' <summary>
    ''' Shared, so every instance reads and the constructor overwrites the one reference taken from
    ''' UISupportForm.
    ''' </summary>
    <CLSCompliant(False)> Public Shared objClientData As ClientDataManage.ClientData
#Region "权限处理"

    Public Sub New()
        objClientData = ClientShare.UISupportForm.objClientData
        iFalseArray.Clear()
        ' Runs first so that the registration-code cases and the checks below can override its
        ' choices.
        PDispCtrlByProfession()
        ' Keys on the last character of the registration code, e.g. a code ending in "3" hides the
        ' version and allot items.
        Select Case Right(SystemShare.AboutSoftWare.iUserRegCode, 1)
            Case "3" '禁用寄售赠送的部分
                PDispCtrlByVer(False)
                PDispAllotMenuItem(False)
                PDispCtrlByERP(False)
            Case "5"
                PDispCtrlByVer(True)
                PDispCtrlByERP(False)
            Case "6"
                PSetMenuFalse("85014")
            Case "8"
                PDispCtrlByERP(True)
        End Select
        PHideItemByFirstIn()
        PHideItemBy5NetWork()
        PHideCtrlByProfession()
       
        ' Throws out of the constructor if AStationPara.dat cannot be opened, since PVersionMenu
        ' has no Try.
        PVersionMenu()
        If Not ClientDataManage.ClientPara.bUseSaveCard Then PSetMenuFalse("85014")
        If SystemShare.SystemPara.bLocalTry Then
            PSetMenuTrue("80004,80006")
        End If
        If ClientDataManage.ClientPara.iCurrency = 0 Then
            PSetMenuFalse("30184")
        End If
        If SystemShare.SystemPara.iVerID = 90 Then
            PSetMenuTrue("30170")
        Else
            PSetMenuFalse("30170")
        End If
        '20060901
        If (SystemShare.SystemPara.iVerID = 30 Or SystemShare.SystemPara.iVerID = 90) And Not ClientDataManage.ClientPara.bOutProduct Then
            PSetMenuTrue("1215,121599")
        Else
            PSetMenuFalse("1215,121599")
        End If
        '20070118ver3美容不用核算方法
        If SystemShare.SystemPara.iVerID = 10 Then
            PSetMenuFalse("1216,121699")
        ElseIf (ClientDataManage.ClientPara.iCostMethodID <> 0) Then
            PSetMenuFalse("1216,121699")
        End If

        If SystemShare.SystemPara.iVerID = 10 Then
            Call PSetMenuTrue("30622,30192, 30194, 30624, 30626,30910,30198")
        Else
            Call PSetMenuFalse("30622,30192, 30194, 30624, 30626,30910,30198")
        End If
        If ClientDataManage.ClientPara.iRole = 1 Then
            PSetMenuFalse("86010")
        ElseIf ClientDataManage.ClientPara.iRole = 2 Then '总经理不需要走核算
            PSetMenuFalse("85015")
        End If
        ' Comes after every PSetMenuTrue in the constructor, so 1310 and 131099 always end up
        ' hidden.
        PSetMenuFalse("1310,131099")
        PMemuVisibleBySpecialUserCode()
        oPowerDS = New DataSet
        ' Must be loaded before PPassByPopedom is called, because PVisibleByPopedom reads
        ' Tables(0) of this DataSet.
        oPowerDS = objClientData.PSelect("TUserFunc", " Where JUserID =" & ClientDataManage.ClientPara.iUserID)
    End Sub
    ''' <summary>
    ''' Hides 1313 and 131399 for everyone; 61406, 62001 and 61407 stay open only for the three
    ''' listed registration codes, and 61530 only for one.
    ''' </summary>
    Private Sub PMemuVisibleBySpecialUserCode()
        PSetMenuFalse("1313,131399")
        If SystemShare.AboutSoftWare.iUserRegCode <> "1000013268" And _
           SystemShare.AboutSoftWare.iUserRegCode <> "1000089368" And _
           SystemShare.AboutSoftWare.iUserRegCode <> "1000130868" Then
            PSetMenuFalse("61406,62001,61407")
        End If
        If SystemShare.AboutSoftWare.iUserRegCode <> "1006216743" Then PSetMenuFalse("61530")
    End Sub

    ''' <summary>
    ''' Discards the first three lines of the station file and branches on the fourth. If the file
    ''' has fewer lines, ReadLine returns Nothing and the Case Else branch applies.
    ''' </summary>
    Public Sub PVersionMenu()
        Dim sr As New StreamReader(Application.StartupPath & "\AStationPara.dat")
        sr.ReadLine()
        sr.ReadLine()
        sr.ReadLine()
        Dim line = sr.ReadLine()
        sr.Close()
        Select Case line
            Case "1"
                PSetMenuFalse("80014, 80012, 80010")
            Case Else '查找版本的序列号
                If SystemShare.SystemPara.bNetUse Then
                    PSetMenuFalse("80012, 80010")
                Else
                    PSetMenuFalse("80014")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' An ID passes only if it is not denied, has matching permission rows (or a fixed True case)
    ''' and clears the back-end check. For example, 85002 not in the deny list returns True from
    ''' both checks. An exception is caught and the function ends with the Boolean default, False.
    ''' </summary>
    Public Function PPassByPopedom(ByVal iFunctionID As Integer) As Boolean
        Try
            Dim bResult As Boolean = False
            If Not iFalseArray.IndexOf(iFunctionID) >= 0 Then
                If PVisibleByPopedom(iFunctionID) Then
                    If PBehindPopedom(iFunctionID) Then
                        bResult = True
                    End If
                End If
            End If
            Return bResult
        Catch exp As Exception
            exp.ToString()
        End Try
    End Function
    ''' <summary>
    ''' Checks only the deny list, without consulting oPowerDS or the back-end rule.
    ''' </summary>
    Public Function PTreePassByPopedom(ByVal iFunctionID As Integer) As Boolean
        Try
            Dim bResult As Boolean = False
            If Not iFalseArray.IndexOf(iFunctionID) >= 0 Then
                bResult = True
            End If
            Return bResult
        Catch exp As Exception
            exp.ToString()
        End Try
    End Function
    ''' <summary>
    ''' Re-enables 85015 before toggling the long list, so a later hide is needed to turn it off
    ''' again.
    ''' </summary>
    Private Sub PDispCtrlByVer(ByVal bDisp As Boolean)
        Dim sMeun As String = "85016,20016,20017,33201,30091,30093,30094,85020,30130,30135,85037," & _
            "1307,1309,1308,1311,131199,130999,130799,1310,131099,61991,61219,61607,61217,61222,61313,61223,61224," & _
            "61821,61807,61851,61304,61305,61306,61312,85039,30750,80011,80107,1513,1514,151399,151499,1114,111499," & _
            "1214,121499,30095,30096,30097,30098,1216,121699,1304,130499,30092,20042,20016,20019"

        PSetMenuTrue("85015")
        If bDisp Then
            PSetMenuTrue(sMeun)
        Else
            PSetMenuFalse(sMeun)
        End If
        '广告版去掉的功能,OA客户端
        If Right(SystemShare.AboutSoftWare.iUserRegCode, 1) = 3 Then
            PSetMenuTrue("61607,61217,61222,61807,61323,61324")
            PSetMenuFalse("61105,61211,61215,61214,61212,61213,61216,61220,61221," & _
                "85027,31301")
        End If
    End Sub
    '针对内销的屏蔽
    Private Sub PDispCtrlByERP(ByVal bDisp As Boolean)

    End Sub
    
    ''' <summary>
    ''' Splits on commas and converts each piece with CInt. A piece that fails conversion raises an
    ''' exception that is caught, so the pieces before it are already added and the rest are
    ''' skipped.
    ''' </summary>
    Public Sub PSetMenuFalse(ByVal sFuncID As String)
        Try
            Dim sFunData() As String = Split(sFuncID, ",")
            For i As Integer = 0 To sFunData.Length - 1
                If Not iFalseArray.IndexOf(CInt(sFunData(i))) >= 0 Then
                    iFalseArray.Add(CInt(sFunData(i)))
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Removes each listed ID; one Remove is enough because PSetMenuFalse keeps the list free of
    ''' duplicates. A bad piece stops the loop the same way.
    ''' </summary>
    Public Sub PSetMenuTrue(ByVal sFuncID As String)
        Try
            Dim sFunData() As String = Split(sFuncID, ",")
            For i As Integer = 0 To sFunData.Length - 1
                If Not iFalseArray.IndexOf(CInt(sFunData(i))) < 0 Then
                    iFalseArray.Remove(CInt(sFunData(i)))
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
   
    ''' <summary>
    ''' Shows or hides the same seven allot-related IDs together.
    ''' </summary>
    Private Sub PDispAllotMenuItem(ByVal bDisp As Boolean)
        '这里屏蔽调拨下的项
        If bDisp Then
            PSetMenuTrue("30091,30092,30093,1304,130499,85019,85037")
        Else
            PSetMenuFalse("30091,30092,30093,1304,130499,85019,85037")
        End If
    End Sub

    ''' <summary>
    ''' Cost method 1 hides six further items.
    ''' </summary>
    Private Sub PHideItemByFirstIn()
        If ClientDataManage.ClientPara.iCostMethodID = 1 Then
            PSetMenuFalse("61802,61806,85031,61228,61836,61837")
        End If
    End Sub
    Private Sub PHideItemBy5NetWork()
        ' The string registration code is compared with a numeric literal under Option Strict Off.
        If SystemShare.AboutSoftWare.iUserRegCode = 1009956943 Then
            PSetMenuFalse("30052,85015,61809,61811,61810,61812,61303,61308,20004,33400,20040,85043")
        End If
    End Sub
    Private Sub PHideCtrlByProfession()
        ' Version group is iVerID divided by 10 and truncated, e.g. iVerID 90 gives 9 and 35 gives
        ' 3.
        Dim i As Double = Int(SystemShare.SystemPara.iVerID / 10)
        If i = 6 Then
            PSetMenuFalse("61313,1307,130799,61223,61224,1951,195199,30180,61823," & _
                          "61316,61317,61318,61319,61320,61321,61322,86020")
        ElseIf i = 3 Or i = 9 Then
            ' Mid from position Length yields the last character. When it is 5, 86020 stays
            ' visible; otherwise it is hidden with the rest.
            If Mid(SystemShare.AboutSoftWare.iUserRegCode, SystemShare.AboutSoftWare.iUserRegCode.Length) = 5 Then
                PSetMenuFalse("1310,131099,61313,1307,130799,61223,61224,20040,1951,195199,30180," & _
                 "61316,61317,61318,61319,61320,61321,61322,61325")
            Else
                PSetMenuFalse("1310,131099,61313,1307,130799,61223,61224,20040,1951,195199,30180," & _
                "61316,61317,61318,61319,61320,61321,61322,61325,86020")
            End If
        ElseIf i = 4 Or i = 11 Then
            If Mid(SystemShare.AboutSoftWare.iUserRegCode, SystemShare.AboutSoftWare.iUserRegCode.Length) = 5 Then
                PSetMenuFalse("61316,61317,61319,61320,61321,61322,61325")
            Else
                PSetMenuFalse("61316,61317,61319,61320,61321,61322,61325,86020")
            End If
        ElseIf i = 7 Then
            PSetMenuFalse("1310,131099,61313,1307,130799,30750,20021,85039," & _
                          "61305,61306,61223,61224,1951,195199,30180," & _
                "61316,61317,61318,61319,61320,61321,61322,61325,86020")
        ElseIf i = 5 Then
            PSetMenuFalse("31310,131099,61313,1307,130799,61223,61224," & _
             "61316,61317,61318,61319,61320,61321,61322,61325,86020")
        ElseIf i = 8 Then
            PSetMenuFalse("1310,131099,61313,1307,130799,61223,61224,1951,195199,30180," & _
                "61316,61317,61318,61319,61320,61321,61322,61325,86020")
        ElseIf i = 1 Then
            ' Version group 1 has its own list, including 850516 and several 30xxx items.
            PSetMenuFalse("1310,131099,1307,130799,61821,61325,86020,850516,61223,61224,61825,61826,61827" & _
                          ",30902,30602,31010,30210,30301,33201")
        End If
    End Sub
    ''' <summary>
    ''' Starts by hiding a base set for every version, then re-enables parts of it per version group
    ''' and cost method.
    ''' </summary>
    Private Sub PDispCtrlByProfession()
        PSetMenuFalse("30011,30031,30630,3100,61819,85030,64001,64002,64004,33100,61913,20020,61822")
        If ClientDataManage.ClientPara.iCostMethodID = 1 Then
            PSetMenuFalse("30011,30031,30630,33100," & _
                  "61819,85030,64001,64002,64004,33100,61913,20020,61822")
        End If
        Dim i As Double = Int(SystemShare.SystemPara.iVerID / 10)
        If i = 6 Then
            PSetMenuTrue("30011,30031,61819,30630,61913")
            PSetMenuFalse("33100,1110,1210,111099,121099,31220,30170,20016,20043,20045,20046,30602")
        ElseIf i = 3 Or i = 9 Then
            PSetMenuTrue("20020,85030")
            If ClientDataManage.ClientPara.bOutProduct Then
                PSetMenuTrue("64002")
                PSetMenuFalse("64001,64004")
            Else
                PSetMenuTrue("64001,64002,64004")
                PSetMenuFalse("33100")
            End If
            ' Inside the 3-or-9 branch this recomputes the group, so only group 3 loses 30170.
            If Int(SystemShare.SystemPara.iVerID / 10) = 3 Then PSetMenuFalse("30170") '3版没有预售
        ElseIf i = 4 Or i = 7 Or i = 8 Or i = 11 Then
            ' Cost method 0 shows 33100, method 1 hides it, and any other value leaves it as set
            ' above.
            If ClientDataManage.ClientPara.iCostMethodID = 0 Then
                PSetMenuTrue("33100")
            ElseIf ClientDataManage.ClientPara.iCostMethodID = 1 Then
                PSetMenuFalse("33100")
            End If
            PSetMenuFalse("30170")
            PSetMenuTrue("30011")
        ElseIf i = 5 Then
            PSetMenuTrue("61822")
            PSetMenuFalse("30170")
            PSetMenuTrue("30011")
        End If
    End Sub
#End Region

#Region "对话框权限"
    ''' <summary>
    ''' Decides whether the permission table grants an ID; some IDs return True without a lookup. VB
    ''' takes only the first matching Case. Because 1000 To 1999 is listed first, 1951 goes to the
    ''' table lookup, while 195199 and 30180 reach the fixed True at the later case.
    ''' </summary>
    Private Function PVisibleByPopedom(ByVal iFuncID As Integer) As Boolean
        ' When bUseQC or bUsePresent is off, these IDs are refused before any other rule.
        Select Case iFuncID
            Case 1951, 195199, 30180
                If Not ClientDataManage.ClientPara.bUseQC Then Return False
            Case 31207
                If Not ClientDataManage.ClientPara.bUsePresent Then Return False
        End Select
        Select Case iFuncID
            Case 1000 To 1999, 31204, 30170, 31207, 30182, 20042
                ' 1408 takes the empty case and goes straight to the lookup; 20042 needs a
                ' registration code ending in 5 or 8.
                Select Case iFuncID
                    Case 1408
                    Case 20042
                        Dim sTemp As String = Right(SystemShare.AboutSoftWare.iUserRegCode, 1)
                        Select Case sTemp
                            Case "5", "8"
                            Case Else : Return False
                        End Select
                End Select
                ' For user 7 and function 1203 the filter reads "JUserID ='7' and JFunctionID =
                ' 1203 and JOperationID = 35010".
                oPowerRow = oPowerDS.Tables(0).Select("JUserID ='" + ClientDataManage.ClientPara.iUserID.ToString + _
                                                      "' and JFunctionID = " + iFuncID.ToString + sPepdom)
            Case 85002, 85044, 85046, 85053, 85047
                Return True
            Case 61901
                ' 61901 is granted only through operation 35060.
                oPowerRow = oPowerDS.Tables(0).Select("JUserID ='" + ClientDataManage.ClientPara.iUserID.ToString + _
                                                      "' and JFunctionID = " + iFuncID.ToString + " and JOperationID=35060")
            Case 85001, 85003, 85005, 85007, 85010, 85012, 85015, 85060, 85021, 85050, 85032, 85041, 85051, 85095, _
                85048, 86010, 86020, 85057, 85058, 85092
                Return True
            Case 85004, 85006, 85008, 85009, 85011, 85013, 85014, 85016, 85017, 85018, 85019, 85020, 85052, 85022, _
                85023, 85024, 85025, 85026, 85099, 85027, 85028, 85029, 85030, 85031, 85033, 85034, 85035, 85036, _
                85037, 85038, 85039, 85040, 85042, 85054, 85056, 80007, 85056, 85089, 85049, 85055, 86021, 850512, _
                850513, 850514, 850515, 850516, 850517, 31208
                Return True
            Case 85043, 30180, 1951, 195199 : Return True
            Case 100000 To 1000000
                ' Six-digit IDs are checked against their parent ID, found by dropping the last
                ' two digits, e.g. 121599 is looked up as 1215.
                oPowerRow = oPowerDS.Tables(0).Select("JUserID ='" + ClientDataManage.ClientPara.iUserID.ToString + _
                                                    "' and JFunctionID = " + Mid(iFuncID, 1, Len(iFuncID.ToString) - 2) + _
                                                    sPepdomParent + sPepdomParent)
            Case Else
                oPowerRow = oPowerDS.Tables(0).Select("JUserID ='" + ClientDataManage.ClientPara.iUserID.ToString + _
                                                    "' and JFunctionID = " + iFuncID.ToString + sPepdomParent)
        End Select
        ' Every branch that reaches here has just assigned oPowerRow, so the count reflects this
        ' call's lookup.
        If oPowerRow.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "后台权限"
    ''' <summary>
    ''' Only 80007 is restricted: it passes when iJStateID is negative, and otherwise the False
    ''' assigned to the function name is returned at End Function.
    ''' </summary>
    Private Function PBehindPopedom(ByVal iFuncID As Integer) As Boolean
        Select Case iFuncID
            Case 80007
                If ClientDataManage.ClientPara.iJStateID < 0 Then
                    PBehindPopedom = True
                    Return PBehindPopedom
                Else
                    PBehindPopedom = False
                End If
            Case Else
                PBehindPopedom = True
                Return PBehindPopedom
        End Select
    End Function
#End Region

#Region "菜单处理"
    ''' <summary>
    ''' Counts the root plus its descendants during PSelectMenuCount, then is reset and reused as
    ''' the write index into iJID.
    ''' </summary>
    Private iNumber As Integer      '统计需要几个JID，及实际个数
    Private iJID() As Integer
    ''' <summary>
    ''' Prunes the subtree under iFuncID down to the IDs in iAllNumber. The order matters: count,
    ''' then size the array, then collect, then delete.
    ''' </summary>
    Public Sub PSaveMeun(ByVal iFuncID As Integer, ByVal iAllNumber() As Integer, ByVal oDS As DataSet)
        iNumber = 0
        PSelectMenuCount(iFuncID, oDS)
        PDimiJID()
        PSelectMenuXml(iFuncID, oDS)
        PDeleteDSMenu(iAllNumber, oDS)
    End Sub
    ''' <summary>
    ''' Recursive count that includes the root itself, e.g. a root with three descendants leaves
    ''' iNumber at 4.
    ''' </summary>
    Private Sub PSelectMenuCount(ByVal iFunID As Integer, ByVal oDS As DataSet)
        iNumber = iNumber + 1
        Dim dr() As DataRow = oDS.Tables(0).Select("JParentID=" & iFunID)
        If dr.Length > 0 Then
            For Each drRow As DataRow In dr
                PSelectMenuCount(drRow("JID"), oDS)
            Next
        End If
    End Sub
    Private Sub PDimiJID()
        ' VB's ReDim takes an upper bound, so four counted nodes give five slots. Only descendants
        ' are written, so the trailing slots stay 0 and are later looked up as JID=0.
        ReDim iJID(iNumber)
        iNumber = 0
    End Sub
    ''' <summary>
    ''' Collects descendants depth first in pre-order; the root ID itself is not stored.
    ''' </summary>
    Private Sub PSelectMenuXml(ByVal iFunID As Integer, ByVal oDS As DataSet)
        Dim dr() As DataRow = oDS.Tables(0).Select("JParentID=" & iFunID)
        If dr.Length > 0 Then
            For Each drRow As DataRow In dr
                iJID(iNumber) = drRow("JID")
                iNumber = iNumber + 1
                PSelectMenuXml(drRow("JID"), oDS)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the first row for each collected ID that is not in the keep list. A kept child of a
    ''' removed node stays in the table with its JParentID unchanged.
    ''' </summary>
    Private Sub PDeleteDSMenu(ByVal iFuncID() As Integer, ByVal oDS As DataSet)
        Dim bFound As Boolean
        For i As Integer = 0 To iJID.Length - 1
            For j As Integer = 0 To iFuncID.Length - 1
                If iFuncID(j) = iJID(i) Then bFound = True
            Next
            If Not bFound Then
                With oDS.Tables(0)
                    Dim drFind() As DataRow
                    drFind = .Select("JID=" + iJID(i).ToString)
                    If drFind.Length > 0 Then
                        ' In version 10, 130399 can exist under more than one parent, so only its
                        ' row under 85018 is removed.
                        If iJID(i) = 130399 And SystemShare.SystemPara.iVerID = 10 Then
                            drFind = .Select("JParentID=85018 and JID=" + iJID(i).ToString)
                            If drFind.Length > 0 Then
                                .Rows.Remove(drFind(0))
                            End If
                        Else
                            .Rows.Remove(drFind(0))
                        End If
                    End If
                End With
            End If
            ' bFound is declared outside the loop, so it must be reset or one match would spare
            ' every later ID.
            bFound = False
        Next
    End Sub
    ''' <summary>
    ''' Deletes each listed ID together with its whole subtree.
    ''' </summary>
    Public Sub PDeleteMeun(ByVal iFunID() As Integer, ByVal oDS As DataSet)
        For Each i As Integer In iFunID
            PDeleteMenuXml(i, oDS)
        Next
    End Sub
    ''' <summary>
    ''' Post-order walk: children are removed before the node itself. An ID with no row of its own
    ''' still has its children removed, and only the first row with a given JID goes per call.
    ''' </summary>
    Private Sub PDeleteMenuXml(ByVal iFunID As Integer, ByVal oDS As DataSet)
        Dim dr() As DataRow = oDS.Tables(0).Select("JParentID=" & iFunID)
        If dr.Length > 0 Then
            For Each drRow As DataRow In dr
                PDeleteMenuXml(drRow("JID"), oDS)
            Next
        End If
        dr = oDS.Tables(0).Select("JID=" & iFunID)
        If dr.Length > 0 Then
            oDS.Tables(0).Rows.Remove(dr(0))
        End If
    End Sub
    ''' <summary>
    ''' iJID and iParentID are parallel arrays, so iParentID needs at least as many entries; only
    ''' the first row with each JID is moved.
    ''' </summary>
    Public Sub PUpdateParentID(ByVal oDS As DataSet, ByVal iJID() As Integer, ByVal iParentID() As Integer)
        For i As Integer = 0 To iJID.Length - 1
            Dim drTableRowsArr As DataRow() = oDS.Tables(0).Select("JID=" & iJID(i))
            If drTableRowsArr.Length > 0 Then
                drTableRowsArr(0)("JParentID") = iParentID(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Renames only the first row whose JID matches; a missing ID is ignored.
    ''' </summary>
    Public Sub PMenuChange(ByVal iFunID As Integer, ByVal sNewName As String, ByVal oDS As DataSet)
        Dim drTableRowsArr As DataRow() = oDS.Tables(0).Select("JID=" & iFunID)
        If drTableRowsArr.Length > 0 Then
            drTableRowsArr(0)("JClassName") = sNewName
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Version group 1 gets a reshaped menu through reparenting, deletions, renames and a PSaveMeun
    ''' prune. Other versions only move one or two items, depending on the registration code's last
    ''' character.
    ''' </summary>
    Public Sub PSelectTreeMenuDS(ByVal oDS As DataSet)
        '美容功能简化
        If Int(SystemShare.SystemPara.iVerID / 10) = 1 Then
            '上班签到移到考勤记录中
            Dim iJID() As Integer = New Integer() {1303, 130399}
            Dim iNewParentID() As Integer = New Integer() {85015, 85018}
            ' Pairs by index: 1303 moves under 85015 and 130399 under 85018.
            PUpdateParentID(oDS, iJID, iNewParentID)
            ' Delete marks the row as deleted, so later Select calls no longer return it. Because
            ' PUpdateParentID moves only the first 130399 row, any other row with that JID keeps
            ' its parent.
            Dim drRow() As DataRow = oDS.Tables(0).Select("JID=130399 and JParentID=85018")
            If drRow.Length > 0 Then
                drRow(0).Delete()
            End If
            '打印凭证移到调拨中
            iJID = New Integer() {20018}
            iNewParentID = New Integer() {85015}
            PUpdateParentID(oDS, iJID, iNewParentID)
            ' Matches only a 20018 row still under 85060, which is one that PUpdateParentID did
            ' not move.
            drRow = oDS.Tables(0).Select("JID=20018 and JParentID=85060")
            If drRow.Length > 0 Then
                drRow(0).Delete()
            End If
            '应付管理---理发卡管理
            iJID = New Integer() {1501, 150199, 1502, 150299, 31203, 30050, 61323, 61324}
            iNewParentID = New Integer() {85003, 85004, 85005, 85006, 85013, 85013, 85025, 85025}
            PUpdateParentID(oDS, iJID, iNewParentID)
            '删除功能--必须开始在后台和服务上都删除
            Dim iFuncID() As Integer = New Integer() {85053, 86020, 85048, 86010, 1311, 131199, 85010, 85055, _
                85045, 30061, 140999, 1409, 30761, 190199, 30060, 1902, 190299, 61913, _
                30052, 1903, 20044, 85054, 150200, 61228, 61511, 61823, 61230, 61807, _
                 61908, 61901, 61902, 61903, 61904, 61910, 61911, 61914, 61918, 85060, _
                 61321, 61844, 80110, 1951, 30180, 30150, 61921}
            ' Each listed ID is removed with everything beneath it before the renames below.
            PDeleteMeun(iFuncID, oDS)

            PMenuChange(85013, "会员管理", oDS)
            PMenuChange(30620, "会员分类", oDS)
            PMenuChange(30672, "会员号码制作", oDS)
            PMenuChange(31201, "会员资料", oDS)
            PMenuChange(85014, "美容卡管理", oDS)
            PMenuChange(30622, "美容卡分类", oDS)
            PMenuChange(30660, "美容卡面值", oDS)
            PMenuChange(30670, "美容卡初始", oDS)
            PMenuChange(30760, "美容卡资料", oDS)
            PMenuChange(61915, "美容卡消费统计表", oDS)
            PMenuChange(61916, "美容卡消费明细表", oDS)
            PMenuChange(20001, "美容前台参数设置", oDS)
            PMenuChange(20015, "前台营业记录日结", oDS)
            PMenuChange(85015, "调拨(&I)", oDS)
            PMenuChange(61901, "营业记录单据", oDS)
            PMenuChange(190399, "美容卡换卡", oDS)
            iFuncID = New Integer() {120399, 110399, 130399, 20018, 1203, 1103, 1303, 85018}
            ' Under 85015 only the listed IDs survive; every other descendant row is removed.
            PSaveMeun(85015, iFuncID, oDS)

            iFuncID = New Integer() {85027, 61851, 61806, 61802, 85029, 85031}
            PDeleteMeun(iFuncID, oDS)
            '简版删除的功能
            iFuncID = New Integer() {30130, 30135, 85039, 20040, 85037, 80011, 30188, 30120, 30182, 1308, _
                    33501, 33601, 33400, 20004, 30901}
            PDeleteMeun(iFuncID, oDS)
        Else
        
            ' Codes ending in 3 move 61323 and 61324 under 85025; all others move 61924 under
            ' 86021.
            Select Case Right(SystemShare.AboutSoftWare.iUserRegCode, 1)
                Case "3"
                    Dim iJID() As Integer = New Integer() {61323, 61324}
                    Dim iNewParentID() As Integer = New Integer() {85025, 85025}
                    PUpdateParentID(oDS, iJID, iNewParentID)
                Case Else
                    Dim iJID() As Integer = New Integer() {61924}
                    Dim iNewParentID() As Integer = New Integer() {86021}
                    PUpdateParentID(oDS, iJID, iNewParentID)
            End Select
        End If
    End Sub

End Class
