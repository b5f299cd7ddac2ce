Imports System.Xml
Imports System.IO
Imports SystemShare
Imports System.Windows.Forms
Imports System.Threading
Imports System.Diagnostics
''' <summary>
''' Serves callers through ITransXml (as a MarshalByRefObject it can be reached across application
''' domains) with files and checks based on the startup folder: setup packages, named files,
''' XML-backed DataSets and Excel print templates under ExcelPrint, with request paths kept inside
''' their base folder by PIsUnderFolder. Login control runs through PReadClientVer2, which checks
''' the registration code and the station, then calls PCheckArray. PCheckArray records each admitted
''' station in shared state (iStationID slots when standalone, oUserStationDS rows when networked),
''' and PDecUser releases it. XML updates go PUpdateSrvXml → PReadXml → Merge → PWriteXmlFile, with
''' writes serialized by the bWait flag under oWaitLock. PMyFunc keeps an encoded day-and-counter
''' record in the system directory to decide whether the system may still run.
''' </summary>
Public Class TransXml
    Inherits MarshalByRefObject
    Implements ITransXml
    '----------------------------------------------------------
    'Name       :iDBID
    'Description:声明Private变量记录服务器系统所产生的错误
    '           类别编号
    '----------------------------------------------------------
    Private iDBID As Integer

    ''' <summary>
    ''' Shared by all instances: the standalone slot table of admitted station numbers, where 0
    ''' marks a free slot. Indices 0 to 100 (101 slots) cover every count below 102 that PCheckArray
    ''' walks.
    ''' </summary>
    Public Shared iStationID(100) As Integer '记录工作站编号
    ''' <summary>
    ''' Shared by all instances and created lazily by PCheckArray in networked mode. It holds one
    ''' row per admitted (JUnitID, JMachinCode) pair, and PDecUser removes the row again.
    ''' </summary>
    Public Shared oUserStationDS As DataSet '记录当前使用的用户数以及工作站号（联网过程中使用）
    Private oSystemLogic As New SystemShare.SystemLogic
    Private oServerLog As ServerLog

    Private SystemPara As SystemShare.SystemPara '记录系统设置变量
    Protected MiddleLayerPara As MiddleLayerPara
    ''' <summary>
    ''' Per-instance busy flag for PWriteXmlFile; it is tested and set under oWaitLock and cleared
    ''' when the write finishes.
    ''' </summary>
    Private bWait As Boolean = False
    Private ReadOnly oWaitLock As New Object

    Public Function PCloseRalraRix() As Integer Implements SystemShare.ITransXml.PCloseRalraRix
        ' Kills every running process with that exact name; the function returns the default 0
        ' because no value is assigned.
        Dim Ps() As Process = Process.GetProcessesByName("RalraRix")
        Dim P As Process
        For Each P In Ps
            P.Kill()
        Next

    End Function
    Public Function PShutDownWindows() As Integer Implements SystemShare.ITransXml.PShutDownWindows
        ' Delegates to ReBootWindows; the function itself returns the default 0.
        Dim oClsSysTemReBoot As New ReBootWindows

        oClsSysTemReBoot.PShutDownWindows()
    End Function
    Public Function PReadStreamFile(ByVal iClientID As Integer) As Byte()
        Dim oReturnValue() As Byte

        Try
            Dim sFileName As String
            ' iClientID 0 selects the client package and any other value selects the POS package,
            ' both from the startup folder.
            If iClientID = 0 Then '客户端
                sFileName = Application.StartupPath & "\" & "Clientsetup.exe"
            Else 'POS
                sFileName = Application.StartupPath & "\" & "POSsetup.exe"
            End If

            Dim reader As New System.IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read)

            ' The whole file is read into one array; CInt throws for files over Integer.MaxValue
            ' bytes, which lands in the Catch and returns Nothing.
            Dim byteMax As Integer = CInt(reader.Length)
            Dim inStream As New BinaryReader(reader)

            oReturnValue = inStream.ReadBytes(byteMax)

            inStream.Close()
            reader.Close()
        Catch ex As Exception
            ' On any failure the caller gets Nothing and iDBID holds -25022.
            iDBID = -25022
            oReturnValue = Nothing
            PExceptionHandle(ex)
        End Try
        Return oReturnValue

    End Function
    Public Function PDownloadByStream(ByVal sFileName As String) As Byte() Implements SystemShare.ITransXml.PDownloadByStream
        Dim oReturnValue() As Byte = Nothing
        Try
            ' sFileName is relative to the startup folder. A name such as "..\other.txt" resolves
            ' outside it, so PIsUnderFolder rejects it and Nothing is returned, as for a missing
            ' file; read errors are logged and also yield Nothing.
            Dim filename As String = Application.StartupPath & "\" & sFileName
            If PIsUnderFolder(Application.StartupPath, filename) AndAlso File.Exists(filename) Then
                Dim reader As New System.IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)

                Dim byteMax As Integer = CInt(reader.Length)
                Dim inStream As New BinaryReader(reader)

                oReturnValue = inStream.ReadBytes(byteMax)

                inStream.Close()
                reader.Close()
            End If


        Catch ex As Exception
            oSystemLogic.PWriteErrorString(ex.ToString)
        End Try

        Return oReturnValue
    End Function

    '按照用户帐套读取单位帐套信息
    Public Function PReadClientAccVer2(ByVal iDALPara() As Int32, _
                                              ByVal iAccountSetID As Int32) As Boolean Implements SystemShare.ITransXml.PReadClientAccVer2
        ' Element 2 of iDALPara carries the station number, which is compared with JMachineID
        ' below.
        Dim iUnitID As Int32 = iDALPara(2)
        Dim oTmpRow As DataRow
        Dim oTmpRow1() As DataRow

        ' The result is False only when the account set has station rows and none of them matches
        ' this station. No loaded table, or no rows for the account set, both allow access.
        If MiddleLayerPara.oPmtAccStation Is Nothing Then Return True

        oTmpRow1 = MiddleLayerPara.oPmtAccStation.Tables(0).Select("JAccountSetID = " & iAccountSetID)

        If oTmpRow1.Length = 0 Then Return True

        If oTmpRow1.Length <> 0 Then

            For Each oTmpRow In oTmpRow1
                If oTmpRow("JMachineID") = iUnitID Then
                    Return True
                End If
            Next
        End If

        Return (False)
    End Function

    '读取客户端版本号、更新文件、文件列表
    Public Function PReadClientVer2(ByVal iDALPara() As Int32, ByRef iRefWrongMsgID As Int32) As String Implements SystemShare.ITransXml.PReadClientVer2
        '根据取出的客户端版本号ID查询目标版本
        Dim oUpdateFile As String = Nothing
        Dim iClientID, iVerID, iVerResult As Int32
        Dim oRow12() As DataRow

        ' iDALPara layout used here and by PCheckArray: index 2 is the station number (0 is the
        ' administrator), 3 the version ID and 4 the registration code.
        iClientID = iDALPara(2)
        iVerID = iDALPara(3)
        iVerResult = iDALPara(4)

        ' Standalone mode requires the sent registration code to equal AboutSoftWare.iUserRegCode;
        ' networked mode does no check at this point.
        If SystemPara.bNetUse Then
            '******联网用户判断*********

        Else
            If iVerResult <> AboutSoftWare.iUserRegCode Then
                iRefWrongMsgID = 60187
                GoTo ppevar11
            End If
        End If

        ' The station must exist in oPmtStation when that table is loaded; when it is not loaded
        ' the check is skipped.
        If MiddleLayerPara.oPmtStation Is Nothing Then
        Else

            oRow12 = MiddleLayerPara.oPmtStation.Tables(0).Select("JMachineID = " & iClientID)   '获得工作站名称
            If oRow12.Length = 0 Then
                iRefWrongMsgID = 60471
                GoTo ppevar11
            End If
        End If

        ' Each failure sets its own message ID (60187, 60471, 60470) and returns Nothing. On
        ' success iRefWrongMsgID is left as the caller passed it and the literal version string is
        ' returned.
        If PCheckArray(iDALPara) = False Then
            iRefWrongMsgID = 60470
        Else
            If iVerID = 0 Or iVerID = 80013 Then
                oUpdateFile = "2011.03.20110316"
            Else
                oUpdateFile = "2011.03.20110316"
            End If
        End If

ppevar11:
        Return oUpdateFile
    End Function
    '工作站编号数量限制
    Public Function PCheckArray(ByVal iDALPara() As Int32) As Boolean
        ' The result starts as True, so every early Exit Function admits the station; the trial
        ' flags (iNetTryID > 0, bLocalTry) bypass all limits.
        PCheckArray = True

        If SystemShare.SystemPara.iNetTryID > 0 Then Exit Function
        If SystemShare.SystemPara.bLocalTry Then Exit Function

        '----------------------------------
        If SystemPara.bNetUse Then
            If iDALPara(2) = 0 Then Exit Function '如果是系统管理员则不必限制登录数
            ' Builds the shared registration table on the first networked call.
            If oUserStationDS Is Nothing Then
                oUserStationDS = New DataSet '记录历史在线用户
                Dim oDt As New DataTable
                oDt.Columns.Add("JUnitID", Type.GetType("System.Int32"))
                oDt.Columns.Add("JMachinCode", Type.GetType("System.Int32"))
                oUserStationDS.Tables.Add(oDt)
            End If
            ' Without licence data from ServerMangBasic.objNetUse the station is admitted
            ' unchecked.
            Dim oClonDS As DataSet = ServerMangBasic.objNetUse
            If oClonDS Is Nothing OrElse oClonDS.Tables.Count = 0 Then Exit Function
            Dim iCount As Int32 = 0
            '由注册号获得用户允许的最大登录数
            Dim oRowAry() As DataRow = oClonDS.Tables(0).Select("JUserNum =" & iDALPara(4))
            If oRowAry.Length > 0 Then
                iCount = oRowAry(0)("JUserCount")
            End If
            ' A limit of 102 or more is not enforced at all.
            If iCount < 102 Then
                '检验是否登记过，若没有，允许登记，但要判断登记的个数不能超过限制
                Dim oRowAry1() As DataRow = oUserStationDS.Tables(0).Select("JUnitID =" & iDALPara(4) & " and JMachinCode =" & iDALPara(2))
                ' Example: limit 3, and unit 5 already holds stations 11, 12 and 13. Station 12
                ' returns True here; station 14 finds 3 rows, 3 >= 3, and gets False. With only
                ' two rows, station 14 would be added and admitted.
                If oRowAry1.Length > 0 Then Exit Function '如果曾经登陆过
                Dim oRowCount() As DataRow = oUserStationDS.Tables(0).Select("JUnitID =" & iDALPara(4))
                If oRowCount.Length >= iCount Then
                    PCheckArray = False
                Else
                    Dim oNewRow As DataRow = oUserStationDS.Tables(0).NewRow()
                    oNewRow("JUnitID") = iDALPara(4)
                    oNewRow("JMachinCode") = iDALPara(2)
                    oUserStationDS.Tables(0).Rows.Add(oNewRow)
                End If
            End If

            Exit Function '检查完之后退出
        End If
        '------------------------------------------------------

        '单机环境,
        Dim iCount1 As Integer = SystemShare.ServerMangBasic.iUserCount '""数量"+1为工作站ID数量
        If iCount1 < 102 Then
            PCheckArray = False
            If iDALPara(2) = 0 Then Exit Function '如果是系统管理员则不必限制登录数
            Dim i As Integer
            ' Scans slots in order: a slot already holding this station admits it, otherwise the
            ' first 0 slot is claimed for it, and if every slot belongs to other stations the
            ' result stays False. Example: iCount1 2 with slots {7, 0}: station 7 matches slot 0,
            ' station 9 claims slot 1, and a later station 4 finds no free slot and is refused.
            For i = 0 To iCount1 - 1
                If iStationID(i) = iDALPara(2) Then
                    PCheckArray = True
                    Exit For
                Else
                    If iStationID(i) = 0 Then '---如"全局工作站ID数组"中在可用的index(idx)下的值为0，则表示此idx可用
                        iStationID(i) = iDALPara(2)
                        PCheckArray = True
                        Exit For
                    End If
                End If
            Next
        End If
    End Function
    '------------------------------------------------
    'Name       :Function PReadXml(sFileName As String) As DataSet
    'Parameters :sFileName,Path of xml file to read
    'ReturnValue:根据文件名称读取Xml数据文件，并返回相应的DataSet
    '------------------------------------------------
    Public Function PReadXml(ByVal sFileName As String) As DataSet Implements ITransXml.PReadXml
        Dim ReadDataSet As DataSet
        ReadDataSet = New DataSet


        Try
            ' The name is relative to the startup folder; a path resolving outside it throws and,
            ' like any read error, returns Nothing with iDBID -25007.
            Dim sPath As String = Application.StartupPath & "\" & sFileName
            If Not PIsUnderFolder(Application.StartupPath, sPath) Then Throw New UnauthorizedAccessException(sFileName)
            ' ReadSchema applies the inline schema that PWriteXmlFile writes, so column types
            ' survive the round trip.
            ReadDataSet.ReadXml(sPath, XmlReadMode.ReadSchema)
        Catch ex As Exception
            ReadDataSet = Nothing
            iDBID = -25007
            PExceptionHandle(ex)
        End Try

        Return ReadDataSet
    End Function

    '------------------------------------------------
    'Name       :Sub PWriteXml(ByVal sFileName As String,ByVal WtDataSet As DataSet)
    'Parameters :sFileName,Path of xml file to write
    '           :WtDataSet,DataSet which will write to xml file
    '------------------------------------------------
    Public Sub PWriteXml(ByVal sFileName As String, ByVal WtDataSet As DataSet) Implements ITransXml.PWriteXml
        ' The success result of PWriteXmlFile is discarded here.
        PWriteXmlFile(sFileName, WtDataSet)
    End Sub

    ' As PWriteXml, but returns False when the file could not be written.
    Private Function PWriteXmlFile(ByVal sFileName As String, ByVal WtDataSet As DataSet) As Boolean
        ' Waits in 100 ms steps until this instance's flag is free, then claims it inside the
        ' lock; only writes through the same TransXml instance are serialized this way.
        While True
            SyncLock oWaitLock
                If bWait = False Then
                    bWait = True
                    Exit While
                End If
            End SyncLock
            Thread.Sleep(100)
        End While

        Try
            Dim sPath As String = Application.StartupPath & "\" & sFileName
            If Not PIsUnderFolder(Application.StartupPath, sPath) Then Throw New UnauthorizedAccessException(sFileName)
            ' WriteSchema stores the schema inline, as the ReadSchema mode of PReadXml expects.
            ' Any failure, including a path outside the startup folder, returns False without
            ' setting iDBID.
            WtDataSet.WriteXml(sPath, XmlWriteMode.WriteSchema)
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Finally frees the flag on both success and failure, so a failed write does not block
            ' later ones.
            bWait = False
        End Try

    End Function

    '------------------------------------------------
    'Name          :Function PSelectFromSrvXml(ByVal sFileName As String,ByVal sCondition As String) As DataSet
    'Parameters    :sFileName:Path of xml file to read
    '              :sCondition ,Condition of Select.sCondition() may be null
    'ReturnValue   :if sCondition="",then return all records of Dataset.
    '               else return records according to sCondition.
    '------------------------------------------------
    Public Function PSelectFromSrvXml(ByVal sFileName As String, _
                                            ByVal sCondition As String) As DataSet Implements ITransXml.PSelectFromSrvXml
        Dim ReadDataSet As DataSet
        Dim SeleRow() As DataRow
        Dim retDataSet As DataSet
        ' An empty sCondition makes Select return every row. If the read fails, ReadDataSet is
        ' Nothing, so the Tables access throws and the Catch returns Nothing; the file must
        ' contain at least one table.
        Try
            '存取XML档
            ReadDataSet = PReadXml(sFileName)
            '选择
            SeleRow = ReadDataSet.Tables(0).Select(sCondition)
            ' Clone copies the schema only, then Merge adds the selected rows, giving a DataSet
            ' shaped like the file that holds just the matches.
            retDataSet = ReadDataSet.Clone
            retDataSet.Merge(SeleRow)

        Catch ex As Exception
            retDataSet = Nothing
            iDBID = -25007
            PExceptionHandle(ex)

        End Try
        Return retDataSet
    End Function

    '------------------------------------------------
    'Name          :function PUpdateSrvXml(ByVal sFileName as String,UpDataSet as DataSet) as boolean
    'Parameters    :sFilePath:Path of xml file to read
    '              :UpDataSet as DataSet which will be updated to xml file,may be null
    'ReturnValue   :True:sucessful; False:falied
    'Description:   update dataset to xml file
    '------------------------------------------------
    Public Function PUpdateSrvXml(ByVal sFileName As String, ByVal UpDataSet As DataSet) As Boolean Implements ITransXml.PUpdateSrvXml
        Dim ReadDataSet As DataSet
        PUpdateSrvXml = True
        ' Reads the whole file, merges the incoming rows and rewrites the whole file. Merge
        ' matches rows by primary key where the schema defines one; without a key, incoming rows
        ' are appended.
        Try
            '存取XML档
            ReadDataSet = PReadXml(sFileName)
            ReadDataSet.Merge(UpDataSet)
            ' The write result becomes the return value; a read or merge exception instead sets
            ' iDBID to -25007 and returns False.
            PUpdateSrvXml = PWriteXmlFile(sFileName, ReadDataSet)
        Catch ex As Exception
            PUpdateSrvXml = False
            iDBID = -25007
            PExceptionHandle(ex)
        End Try

    End Function

    Private Sub PExceptionHandle(ByVal ex As Exception)
    End Sub

    Private Shared Function PIsUnderFolder(ByVal sBaseDir As String, ByVal sPath As String) As Boolean
        ' Both paths are made absolute and the base gets a trailing separator, so a base of C:\App
        ' accepts C:\App\sub\x but not C:\AppData\x. The comparison ignores case.
        Dim sRoot As String = IO.Path.GetFullPath(sBaseDir)
        If Not sRoot.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then sRoot &= IO.Path.DirectorySeparatorChar.ToString()
        Return IO.Path.GetFullPath(sPath).StartsWith(sRoot, StringComparison.OrdinalIgnoreCase)
    End Function

    '------------------------------------------------
    'Name       :Function PGetTableIDDS() As Boolean
    'Description:Get dataset of searching table ID
    '------------------------------------------------
    Public Function PGetTableIDDS() As Boolean Implements SystemShare.ITransXml.PGetTableIDDS
        Dim oMiddleLayerPara As MiddleLayerPara
        ' Loads the shared table-ID DataSet through a new MiddleLayerPara only when it is not yet
        ' present; otherwise it reports success.
        If MiddleLayerPara.oTableIDDS Is Nothing Then
            oMiddleLayerPara = New MiddleLayerPara
            Return oMiddleLayerPara.PGetTableIDDS()
        Else
            Return True
        End If

    End Function
    '-------------------------判断系统是否过期------------------------------------------------
    Public Function PMyFunc() As Boolean
        Dim bReturnValue As Boolean
        Dim stime As String

        ' Assigning CInt(0) to a String stores "0", so the first counter written is "01".
        Dim sPasswordNumber As String = CInt(0)
        bReturnValue = False
        ' On first use the record file in the system directory is created empty; an empty first
        ' line then starts the count.
        If Not File.Exists(Environment.SystemDirectory & "\Winsysdt.dat") Then
            Dim fs As FileStream = File.Create(Environment.SystemDirectory & "\Winsysdt.dat")
            fs.Close()
        End If
        Dim sFilePath As String = Environment.SystemDirectory & "\Winsysdt.dat"
        Try
            Dim reader As New StreamReader(sFilePath)
            Dim sKey As String = reader.ReadLine()
            reader.Close()

            ' Only the day of month is compared, as two digits.
            stime = oSystemLogic.ToLenStr(Now.Day, 2, "0"c)
            ' First run: stores today's day plus counter 01, encoded by PSetPassNumber, and allows
            ' the run.
            If sKey = "" Then
                Dim sDay As String = stime
                sPasswordNumber = oSystemLogic.ToLenStr(CInt(sPasswordNumber + 1), 2, "0"c)
                Dim swriter As New StreamWriter(sFilePath)
                Dim sPassword As String = sDay + sPasswordNumber
                sPassword = SystemShare.sysFunction.PSetPassNumber(sPassword)
                swriter.Write(sPassword)
                swriter.Close()
                bReturnValue = True
            Else
                Dim sPassword As String
                ' The decoded text is read as two day digits followed by two counter digits.
                sPassword = SystemShare.sysFunction.PGetPassNumber(sKey)
                Dim sDay As String = Strings.Left(sPassword, 2)
                sPasswordNumber = Strings.Right(sPassword, 2)
                ' Once the counter reaches 15, running is allowed only on the same day of month as
                ' the last recorded one. Example: stored day 07 with counter 15 allows a run on
                ' day 7 but returns False on day 8.
                If sPasswordNumber >= CDec(15) Then
                    If CDec(sDay) = CDec(stime) Then
                        bReturnValue = True
                    End If
                Else
                    ' Below 15, a new day increments the counter and rewrites the record, while
                    ' the same day leaves it unchanged; either way the run is allowed. Example:
                    ' stored 0703 read on day 8 becomes 0804.
                    If CDec(sDay) = CDec(stime) Then
                    Else
                        sDay = stime
                        sPasswordNumber = oSystemLogic.ToLenStr(CInt(sPasswordNumber + 1), 2, "0"c)

                        Dim swriter As New StreamWriter(sFilePath)
                        Dim sPassword1 As String = sDay + sPasswordNumber
                        sPassword1 = SystemShare.sysFunction.PSetPassNumber(sPassword1)
                        swriter.Write(sPassword1)
                        swriter.Close()
                    End If
                    bReturnValue = True
                End If
            End If
        Catch ex As Exception
        End Try

        ' Any exception, such as an unwritable file or an undecodable record, is swallowed and
        ' yields False.
        Return bReturnValue
    End Function
    '判断是否联网模式
    Public Function PGetOnlineUseSign() As Boolean Implements SystemShare.ITransXml.PGetOnlineUseSign
        Return SystemPara.bNetUse

    End Function
    '判断文件的Version是否相等，并返回不同的文件名
    Public Function PCompFileVersion(ByVal sFileName() As String, _
                                           ByVal sVersion() As String) As String Implements SystemShare.ITransXml.PCompFileVersion
        Dim sErrFileName As String = ""
        Dim iCount As Integer
        ' sVersion must have at least as many elements as sFileName; the array from PFileVersion
        ' replaces the one sized here.
        Dim sCurrVersion(sFileName.Length) As String
        sCurrVersion = oSystemLogic.PFileVersion(sFileName)
        For iCount = 0 To sFileName.Length - 1
            ' Mismatched names are joined with commas and the trailing comma is removed. Example:
            ' {a.dll, b.dll} where only b.dll differs gives "b.dll"; all matching gives "".
            If sCurrVersion(iCount) <> sVersion(iCount) Then
                sErrFileName = sErrFileName & sFileName(iCount) & ","
            End If
        Next
        If sErrFileName.Length > 0 Then
            sErrFileName = Strings.Left(sErrFileName, sErrFileName.Length - 1)
        End If
        Return sErrFileName
    End Function

#Region " 获取打印模板列表 --根据功能编号(由客户端松耦合提供) "
    Public Function PGetExcelStyleList(ByVal FunctionID As Integer) As SystemShare.ExcelStyleFile() _
    Implements SystemShare.ITransXml.PGetExcelStyleList

        Dim styleDir As IO.DirectoryInfo
        Dim styleFiles() As IO.FileInfo
        ' Example: FunctionID 12 and iVerID 3 give the pattern "*_12_3*.xls", which matches
        ' Invoice_12_3.xls; with a three-letter extension, GetFiles also matches .xlsx names.
        Dim sfiles As String = "*_" & FunctionID & "_" & SystemShare.SystemPara.iVerID & "*.xls"
        Dim sReturnStyleFiles() As ExcelStyleFile = Nothing
        Dim sdir As String = Application.StartupPath & "\ExcelPrint"

        styleDir = Nothing
        styleFiles = Nothing

        Try
            If IO.Directory.Exists(sdir) = True Then
                styleDir = New IO.DirectoryInfo(sdir)
                If styleDir.GetFiles.Length > 0 Then
                    styleFiles = styleDir.GetFiles(sfiles)

                    ' Nothing is returned when the folder is missing or empty or no file matches;
                    ' errors are logged.
                    If styleFiles.Length > 0 Then '至少找到一份

                        ReDim sReturnStyleFiles(styleFiles.Length - 1)

                        For i As Integer = 0 To styleFiles.Length - 1
                            sReturnStyleFiles(i).FileName = styleFiles(i).Name
                            ' StyleName is the file name up to its first underscore, e.g.
                            ' "Invoice" from Invoice_12_3.xls; the pattern guarantees that an
                            ' underscore exists.
                            sReturnStyleFiles(i).StyleName = styleFiles(i).Name.Substring(0, styleFiles(i).Name.IndexOf("_"))
                        Next
                    End If

                End If
            End If
        Catch ex As Exception
            oSystemLogic.PWriteErrorString(ex.ToString)
        Finally
            If Not styleFiles Is Nothing Then styleFiles = Nothing '关闭文件引用
            sdir = String.Empty
            sfiles = String.Empty
        End Try


        Return sReturnStyleFiles
    End Function
#End Region

#Region " 上传打印模板 --传送 2 个 模板文件，其中含有 原发票模板 及 dbf模板 "
    Public Function PUploadExcelStyle(ByVal styles() As SystemShare.ExcelStyle) As Boolean _
    Implements SystemShare.ITransXml.PUploadExcelStyle

        Dim bret As Boolean = False

        Dim sdir As String = Application.StartupPath & "\ExcelPrint"
        Dim sFile As String = String.Empty

        Dim bexists As Boolean = False

        Dim fileadd As IO.FileAttributes

        Dim FStream As IO.FileStream = Nothing

        Try

            ' Creates ExcelPrint on the first upload.
            If Not IO.Directory.Exists(sdir) Then IO.Directory.CreateDirectory(sdir)

            '拷贝
            For i As Integer = 0 To styles.Length - 1
                ' Entries with empty names are skipped. A name escaping ExcelPrint throws and ends
                ' the loop with False; files written before it stay on disk.
                If Not String.IsNullOrEmpty(styles(i).Name) Then

                    sFile = sdir & "\" & styles(i).Name
                    If Not PIsUnderFolder(sdir, sFile) Then Throw New UnauthorizedAccessException(styles(i).Name)
                    bexists = False
                    ' Existing attributes such as ReadOnly are cleared so FileMode.Create can
                    ' overwrite the file, then restored after the write.
                    If IO.File.Exists(sFile) Then
                        bexists = True
                        fileadd = IO.File.GetAttributes(sFile)
                        IO.File.SetAttributes(sFile, IO.FileAttributes.Normal)
                    End If

                    FStream = New IO.FileStream(sFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Read)

                    FStream.Write(styles(i).File, 0, styles(i).File.Length)

                    FStream.Close()
                    FStream.Dispose()

                    If bexists Then IO.File.SetAttributes(sFile, fileadd)

                End If
            Next

            ' True only when every entry was processed without an exception.
            bret = True
        Catch ex As Exception
            oSystemLogic.PWriteErrorString(ex.ToString)
        Finally
            If Not FStream Is Nothing Then '关闭文件引用
                FStream.Close()
                FStream.Dispose()
            End If
            sdir = String.Empty
            sFile = String.Empty
        End Try
        Return bret
    End Function
#End Region

#Region " 下载打印模板 --如果客户端有多个打印模板，则传送多个模板数组 "
    Public Function PDownloadExcelStyle(ByVal stylenames() As String) As SystemShare.ExcelStyle() _
    Implements SystemShare.ITransXml.PDownloadExcelStyle

        ' The result has one slot per requested name; empty names leave their slot at its default
        ' value.
        Dim sretrun(stylenames.Length - 1) As ExcelStyle

        Dim sdir As String = Application.StartupPath & "\ExcelPrint"
        Dim sFile As String = String.Empty

        Dim FStream As IO.FileStream = Nothing
        Dim datacontent() As Byte = Nothing

        Try

            For i As Int32 = 0 To stylenames.Length - 1

                If Not String.IsNullOrEmpty(stylenames(i)) Then

                    sFile = sdir & "\" & stylenames(i)
                    ' A name escaping ExcelPrint, or a missing file, throws; the loop stops, the
                    ' error is logged and the partly filled array is still returned.
                    If Not PIsUnderFolder(sdir, sFile) Then Throw New UnauthorizedAccessException(stylenames(i))
                    FStream = New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)

                    ' The buffer is sized to the file length so the whole template is returned in
                    ' one array.
                    ReDim datacontent(FStream.Length - 1)

                    FStream.Read(datacontent, 0, FStream.Length)

                    sretrun(i).Name = stylenames(i)
                    sretrun(i).File = datacontent

                    FStream.Close()
                    FStream.Dispose()

                    datacontent = Nothing
                End If
            Next
        Catch ex As Exception
            oSystemLogic.PWriteErrorString(ex.ToString)
        Finally

            If Not FStream Is Nothing Then '关闭文件引用
                FStream.Close()
                FStream.Dispose()
            End If
            If Not datacontent Is Nothing Then datacontent = Nothing
            sdir = String.Empty
            sFile = String.Empty

        End Try

        Return sretrun
    End Function
#End Region

    Public Sub PDecUser(ByVal iNO() As Int32) Implements SystemShare.ITransXml.PDecUser
        ' iNO uses the iDALPara layout: index 4 is the registration code and index 2 the station
        ' number.
        Dim iUnitID As Int32 = iNO(4)
        ' This local shadows the shared array, hence the TransXml.iStationID qualification in the
        ' standalone branch.
        Dim iStationID As Int32 '记录工作站编号

        iStationID = iNO(2)

        If SystemPara.bNetUse Then '联网版本
            If oUserStationDS Is Nothing = False Then
                ' Deletes the first matching registration so PCheckArray counts one fewer station
                ' for the unit; for a row that was only added and never accepted, Delete removes
                ' it from the table outright.
                Dim oRowAry() As DataRow = oUserStationDS.Tables(0).Select("JUnitID =" & iUnitID & " and JMachinCode =" & iStationID)
                If oRowAry.Length > 0 Then
                    oRowAry(0).Delete()
                End If
            End If

        Else
            ' Zeroes every slot holding this station so PCheckArray can give the slot to another
            ' station.
            For i As Int32 = 0 To ServerMangBasic.iUserCount - 1
                If TransXml.iStationID(i) = iStationID Then
                    TransXml.iStationID(i) = 0
                End If
            Next

        End If

    End Sub

End Class
