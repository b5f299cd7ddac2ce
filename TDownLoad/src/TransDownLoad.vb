' Serves upgrade files and related data to callers from folders under the application's startup
' directory. PReadStreamFile reads a whole file from the "Upgrade" subfolder into a byte array and
' reports its size through a ByRef argument. PUpGradeBag returns fixed lists of file names chosen
' by client type and two flags; it does not check that those files exist. PChkMacCode loads an XML
' file from the startup folder into a DataSet. Both file-reading methods first pass the built path
' through PIsInsideFolder, so a name that resolves outside its base folder is refused, and both
' report such failures as Nothing.
Imports System.Windows.Forms, System.IO, System.Web, System.Web.Services, System.Web.Services.Protocols, System.Net, System.Data

''' <summary>
''' Inheriting MarshalByRefObject lets an instance be used across application domain boundaries by
''' reference. The class keeps no fields, so its public calls are independent and may be made in any
''' order.
''' </summary>
Public Class TransDownLoad : Inherits MarshalByRefObject

#Region "检查连接状态"
''' <summary>
''' 检查连接状态
''' </summary>
<WebMethodAttribute()> _
Public Function PChkConnect() As Boolean


    ' Reaching this return is the whole check: the method never returns False and does no other
    ' work.
    Return True

End Function
#End Region

#Region "读流文件"
''' <summary>
''' 读流文件
''' </summary>
<WebMethodAttribute()> _
Public Function PReadStreamFile(ByVal sFileName As String, ByRef iTotalByte As Integer) As Byte()

    ' ReadByte stays Nothing when the path is rejected, the file is missing, or reading fails, so
    ' Nothing is the only failure signal. iTotalByte is assigned in one place only, so it keeps
    ' the caller's value whenever the method fails before that point.
    Dim ReadByte As Byte() = Nothing
    Try
        ' sFileName is appended verbatim, so it may name a subfolder: "sub\a.dll" gives
        ' StartupPath\Upgrade\sub\a.dll and is accepted. "..\a.dll" resolves to StartupPath\a.dll
        ' and is refused by the check below.
        Dim filepath = Application.StartupPath() & "\Upgrade\" + sFileName

        ' The containment test comes first, and AndAlso short-circuits, so File.Exists is never
        ' called on a path outside the Upgrade folder.
        If PIsInsideFolder(Application.StartupPath() & "\Upgrade", filepath) AndAlso System.IO.File.Exists(filepath) Then

            ' FileShare.Read lets other readers open the same file at the same time, but an open
            ' by a writer fails while this stream is open.
            Dim mfile As New FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' CInt throws OverflowException for a file longer than Integer.MaxValue bytes. That
            ' happens before iTotalByte is assigned, and the Catch below turns it into a Nothing
            ' result.
            iTotalByte = CInt(mfile.Length)
            Dim readtext As New BinaryReader(mfile)
            ' The whole file is read into memory in one call. ReadBytes returns fewer bytes than
            ' requested if the stream ends early, so the array length can be smaller than
            ' iTotalByte if the file shrank after its length was taken.
            ReadByte = readtext.ReadBytes(iTotalByte)
            ' Closing the BinaryReader also closes the FileStream beneath it, so the following
            ' mfile.Close has nothing left to do.
            readtext.Close()
            mfile.Close()


        End If
    Catch ex As Exception
        ' Every exception is swallowed here, so a caller cannot tell a read error from a missing
        ' or rejected file.
        ReadByte = Nothing
    End Try
    Return ReadByte
End Function
#End Region

#Region "获取指定类型包"
''' <summary>
''' 获取指定类型包
''' </summary>
''' <param name="iClientType">建用类型</param>
Public Function PUpGradeBag(ByVal iClientType As Integer, ByVal bUpType As Boolean, ByVal iNumType As Integer) As String()

    '更新类型
    Dim sUpgradeBag As String() = Nothing
    ' iClientType picks the product: 0, 80008 and 80013 have lists, and any other value returns
    ' Nothing. bUpType is consulted only for 80008 and 80013. iNumType is consulted only for
    ' 80008. In each of those two types, the True list holds only names that also appear in the
    ' matching False list.
    Select Case iClientType

        ' Type 0 has a single list, so bUpType and iNumType make no difference here.
        Case 0  '终端
            ' An array literal builds a new array on each call, so a caller may change the
            ' returned array without affecting later calls.
            sUpgradeBag = {"FastReport.dll", _
                                 "ExcelStyle.exe", _
                                 "AMsgList.xml", _
                                 "AccEdit.dll", _
                                 "BasicEdit.dll", _
                                 "BELL.WAV", _
                                 "C1.Common.dll", _
                                 "C1.Win.C1FlexGrid.dll", _
                                 "CFixInfo.xml", _
                                 "CIdxList.xml", _
                                 "CyreVia.dll", _
                                 "ClientShare.dll", _
                                 "ClientDataManage.dll", _
                                 "CSenderInfo.xml", _
                                 "GodexPrintSetting.xml", _
                                 "Interop.Excel.dll", _
                                 "Interop.Office.dll", _
                                 "Interop.VBIDE.dll", _
                                 "pAgt.dll", _
                                 "pFkj.dll", _
                                 "pOne.dll", _
                                 "pSer.dll", _
                                 "QueryClient.dll", _
                                 "ScanerSetting.xml", _
                                 "TallaZoHelp.chm", _
                                 "Trace.dll", _
                                 "TSDLLDriver.dll", _
                                 "MELVARIX.EXE", _
                                 "UserManage.dll", _
                                 "DevExpress.Utils.v8.2.dll", _
                                  "DevExpress.XtraBars.v8.2.dll", _
                                  "DevExpress.XtraEditors.v8.2.dll", _
                                  "DevExpress.XtraNavBar.v8.2.dll", _
                                  "DevExpress.Data.v8.2.dll", _
                                  "DevExpress.Xpo.v8.2.dll", _
                                  "C1.Win.C1Chart.dll", _
                                  "JL_ISP.dll", _
                                 "BCLW32.dll", _
                                 "TSCLib.dll", _
                                  "WinPort.dll", _
                                  "Winppla.dll", _
                                  "Mwic_32.dll", _
                                 "MSVCR71.DLL", _
                                 "LabelStyle2.frx", _
                                 "LabelStyle1.frx", _
                                 "Chinese (Simplified).frl", _
                                 "FastReport.Dock.dll", _
                                 "Template.xls", _
                                 "FastReport.Editor.dll", _
                                 "CasPol.exe", _
                                 "ExcelWorkbook.dll", _
                                 "UseControlLibrary.DLL", _
                                 "SystemShare.dll", _
                                 "ArcnetTxt_Bin.dll", _
                                  "CompressLZ77.dll", _
                                  "CrcModule.dll", _
                                  "DHDATASEND.dll", _
                                  "dhplunet.dll", _
                                  "DhScalePluNet.dll", _
                                  "PLUFmtConvert.dll", _
                                  "TransferEth.dll", _
                                  "Comm.dll", _
                                  "mwrf32.dll"}
        ' Case False and Case True cover both Boolean values, so sUpgradeBag is always assigned
        ' for this type.
        Case 80008  '后台服务程序
            Select Case bUpType
                Case False '后段服务程序
                    
                    ' The test is an exact equality check. For example, iNumType 1 and iNumType 3
                    ' both take the Else list.
                    If iNumType = 2 Then
                        sUpgradeBag = {"AMsgList.xml", _
                                "AccEdit.dll", _
                                "CIdxList.xml", _
                                 "API_COM.DLL", _
                                "BasicEdit.dll", _
                                "C1.Common.dll", _
                                "C1.Win.C1FlexGrid.dll", _
                                "ClientShare.dll", _
                                "ClientDataManage.dll", _
                                "Interop.Excel.dll", _
                                "Interop.Office.dll", _
                                "Interop.VBIDE.dll", _
                                "openprt1.COM", _
                                "openprt2.COM", _
                                "open210.com", _
                                "pAgt.dll", _
                                "PBasicData.dat", _
                                "pFkj.dll", _
                                "pOne.dll", _
                                "DevExpress.Utils.v8.2.dll", _
                                 "DevExpress.XtraBars.v8.2.dll", _
                                 "DevExpress.XtraEditors.v8.2.dll", _
                                 "DevExpress.XtraNavBar.v8.2.dll", _
                                 "DevExpress.Data.v8.2.dll", _
                                 "DevExpress.Xpo.v8.2.dll", _
                                "MSVCR71.DLL", _
                                "pSer.dll", _
                                "QueryClient.dll", _
                                "SBodyCol.xml", _
                                "SBodyLocation.xml", _
                                "SBottomMemo.xml", _
                                "SharpZipLib.dll", _
                                "STopBottom.xml", _
                                "SystemShare.dll", _
                                "TSDLLDriver.dll", _
                                "UserManage.dll", _
                                "PosDB.mdb", _
                                "mwrf32.dll", _
                               "Mwic_32.dll", _
                                "UseControlLibrary.DLL", _
                                "C1.Win.C1TrueDBGrid.dll", _
                                 "Comm.dll", _
                                "TortaNo.exe"}

                    Else

                        ' This list differs from the iNumType 2 list only in shipping
                        ' "TSPOS.EXE" in place of "TortaNo.exe". Keep the two in step
                        ' when adding files.
                        sUpgradeBag = {"AMsgList.xml", _
                                "AccEdit.dll", _
                                "CIdxList.xml", _
                                 "API_COM.DLL", _
                                "BasicEdit.dll", _
                                "C1.Common.dll", _
                                "C1.Win.C1FlexGrid.dll", _
                                "ClientShare.dll", _
                                "ClientDataManage.dll", _
                                "Interop.Excel.dll", _
                                "Interop.Office.dll", _
                                "Interop.VBIDE.dll", _
                                "openprt1.COM", _
                                "openprt2.COM", _
                                "open210.com", _
                                "pAgt.dll", _
                                "PBasicData.dat", _
                                "pFkj.dll", _
                                "pOne.dll", _
                                "DevExpress.Utils.v8.2.dll", _
                                 "DevExpress.XtraBars.v8.2.dll", _
                                 "DevExpress.XtraEditors.v8.2.dll", _
                                 "DevExpress.XtraNavBar.v8.2.dll", _
                                 "DevExpress.Data.v8.2.dll", _
                                 "DevExpress.Xpo.v8.2.dll", _
                                "MSVCR71.DLL", _
                                "pSer.dll", _
                                "QueryClient.dll", _
                                "SBodyCol.xml", _
                                "SBodyLocation.xml", _
                                "SBottomMemo.xml", _
                                "SharpZipLib.dll", _
                                "STopBottom.xml", _
                                "TSDLLDriver.dll", _
                                "TSPOS.EXE", _
                                "UserManage.dll", _
                                "PosDB.mdb", _
                                "mwrf32.dll", _
                               "Mwic_32.dll", _
                                "UseControlLibrary.DLL", _
                                "C1.Win.C1TrueDBGrid.dll", _
                                 "Comm.dll", _
                                "SystemShare.dll"}
                    End If



                ' This is the shorter 80008 list. Every name in it also appears in the False list
                ' with the same iNumType choice.
                Case True
                    If iNumType = 2 Then

                        sUpgradeBag = {"AMsgList.xml", _
                               "CIdxList.xml", _
                               "AccEdit.dll", _
                               "BasicEdit.dll", _
                                "ClientShare.dll", _
                                "ClientDataManage.dll", _
                                "QueryClient.dll", _
                                "DevExpress.Utils.v8.2.dll", _
                                "DevExpress.XtraBars.v8.2.dll", _
                                "DevExpress.XtraEditors.v8.2.dll", _
                                "DevExpress.XtraNavBar.v8.2.dll", _
                                "DevExpress.Data.v8.2.dll", _
                                "DevExpress.Xpo.v8.2.dll", _
                               "MSVCR71.DLL", _
                               "SystemShare.dll", _
                               "TSDLLDriver.dll", _
                               "UserManage.dll", _
                               "mwrf32.dll", _
                               "PosDB.mdb", _
                               "Mwic_32.dll", _
                              "C1.Win.C1TrueDBGrid.dll", _
                                "UseControlLibrary.DLL", _
                                 "Comm.dll", _
                               "TortaNo.exe"}
                    Else
                        ' As with the False case, this list differs from the iNumType 2 list
                        ' by carrying "TSPOS.EXE" instead of "TortaNo.exe".
                        sUpgradeBag = {"AMsgList.xml", _
                              "CIdxList.xml", _
                              "AccEdit.dll", _
                              "BasicEdit.dll", _
                               "ClientShare.dll", _
                                "ClientDataManage.dll", _
                                "QueryClient.dll", _
                                "DevExpress.Utils.v8.2.dll", _
                                "DevExpress.XtraBars.v8.2.dll", _
                                "DevExpress.XtraEditors.v8.2.dll", _
                                "DevExpress.XtraNavBar.v8.2.dll", _
                                "DevExpress.Data.v8.2.dll", _
                                "DevExpress.Xpo.v8.2.dll", _
                                "MSVCR71.DLL", _
                               "TSDLLDriver.dll", _
                               "TSPOS.EXE", _
                               "UserManage.dll", _
                               "mwrf32.dll", _
                               "PosDB.mdb", _
                               "Mwic_32.dll", _
                              "C1.Win.C1TrueDBGrid.dll", _
                                "UseControlLibrary.DLL", _
                              "Comm.dll", _
                               "SystemShare.dll"}
                    End If

            End Select

        ' iNumType is ignored for this type, and only bUpType selects between the two lists.
        Case 80013  '前台安装程序
            Select Case bUpType
                Case False

                    ' This list names six more files than the True list: C1.Common.dll,
                    ' C1.Win.C1FlexGrid.dll, Interop.Excel.dll, Interop.Office.dll,
                    ' Interop.VBIDE.dll and Interop.FastReport.dll.
                    sUpgradeBag = {"AMsgList.xml", _
                                   "AccEdit.dll", _
                                   "BasicEdit.dll", _
                                   "C1.Common.dll", _
                                   "C1.Win.C1FlexGrid.dll", _
                                   "CFixInfo.xml", _
                                   "CIdxList.xml", _
                                   "ClientShare.dll", _
                                   "ClientDataManage.dll", _
                                   "Interop.Excel.dll", _
                                   "Interop.Office.dll", _
                                   "DevExpress.Utils.v8.2.dll", _
                                    "DevExpress.XtraBars.v8.2.dll", _
                                    "DevExpress.XtraEditors.v8.2.dll", _
                                    "DevExpress.XtraNavBar.v8.2.dll", _
                                    "DevExpress.Data.v8.2.dll", _
                                    "DevExpress.Xpo.v8.2.dll", _
                                   "Interop.VBIDE.dll", _
                                   "QueryClient.dll", _
                                   "TallaZoHelp.chm", _
                                   "TSDLLDriver.dll", _
                                   "MSVCR71.DLL", _
                                   "CALDETRO.EXE", _
                                   "UserManage.dll", _
                                   "C1.Win.C1TrueDBGrid.dll", _
                                  "Interop.FastReport.dll", _
                                   "CasPol.exe", _
                                   "ExcelWorkbook.dll", _
                                   "Template.xls", _
                                    "UseControlLibrary.DLL", _
                                    "SystemShare.dll"}

                Case True
                    ' This list equals the False list minus those six files, giving 25 names
                    ' against 31.
                    sUpgradeBag = {"AMsgList.xml", _
                                  "AccEdit.dll", _
                                  "BasicEdit.dll", _
                                  "CFixInfo.xml", _
                                  "CIdxList.xml", _
                                  "ClientShare.dll", _
                                  "ClientDataManage.dll", _
                                  "DevExpress.Utils.v8.2.dll", _
                                  "DevExpress.XtraBars.v8.2.dll", _
                                  "DevExpress.XtraEditors.v8.2.dll", _
                                  "DevExpress.XtraNavBar.v8.2.dll", _
                                  "DevExpress.Data.v8.2.dll", _
                                  "DevExpress.Xpo.v8.2.dll", _
                                  "MSVCR71.DLL", _
                                  "QueryClient.dll", _
                                  "TallaZoHelp.chm", _
                                  "TSDLLDriver.dll", _
                                  "CALDETRO.EXE", _
                                  "UserManage.dll", _
                                  "C1.Win.C1TrueDBGrid.dll", _
                                  "CasPol.exe", _
                                  "ExcelWorkbook.dll", _
                                  "Template.xls", _
                                  "UseControlLibrary.DLL", _
                                  "SystemShare.dll"}
            End Select
        ' Unknown client types fall through with sUpgradeBag still Nothing rather than an empty
        ' array, so callers must test for Nothing before iterating.
        Case Else '无
    End Select

    Return sUpgradeBag
End Function
#End Region

#Region "判断目录文件是否存在"
''' <summary>
''' 判断目录文件是否存在
''' </summary>
Public Function PChkMacCode(ByVal FileName As String) As System.Data.DataSet

    ' Unlike PReadStreamFile, there is no Try here, so an exception from ReadXml, such as one
    ' caused by malformed XML, reaches the caller.
    Dim Dset As New DataSet
    ' The base here is the startup folder itself, not Upgrade, so FileName may name files or
    ' subfolders under the startup folder but may not escape it. The same path string is built
    ' three times in this method, so any change must be made in all three places.
    If PIsInsideFolder(Application.StartupPath, Application.StartupPath & "\" & FileName) AndAlso File.Exists(Application.StartupPath & "\" & FileName) Then
        ' ReadSchema makes ReadXml use any schema written inline in the file to shape the
        ' DataSet's tables before loading the data.
        Dset.ReadXml(Application.StartupPath & "\" & FileName, XmlReadMode.ReadSchema)
        Return Dset
    End If
    ' A rejected or missing file returns Nothing, and the DataSet created above is discarded.
    Return Nothing
End Function
#End Region

''' <summary>
''' Shared because it uses no instance state, and Private so it is not part of the object's public
''' interface. It returns True only when sPath, once fully resolved, lies strictly below sBase.
''' </summary>
Private Shared Function PIsInsideFolder(ByVal sBase As String, ByVal sPath As String) As Boolean
    Try
        ' GetFullPath resolves relative parts, "." and "..". Trimming trailing separators and then
        ' adding exactly one gives a root such as "C:\App\". Without that trailing separator,
        ' "C:\AppOld\x.dll" would pass the test because it starts with "C:\App". Because of the
        ' separator, sPath equal to the base folder itself is rejected.
        Dim sRoot As String = Path.GetFullPath(sBase).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' The comparison ignores case, so "c:\app\X.DLL" counts as inside the base "C:\App".
        Return Path.GetFullPath(sPath).StartsWith(sRoot, StringComparison.OrdinalIgnoreCase)
    Catch ex As Exception
        ' Any failure while resolving either path is treated as outside the folder, so both
        ' callers then return Nothing.
        Return False
    End Try
End Function

End Class
