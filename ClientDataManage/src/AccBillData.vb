' Looks up account data in the TAccount table and supports bill editing with it. It builds full
' account path names, finds top-level ancestor IDs, reads quantity and auxiliary mark IDs, lists
' descendant IDs, and reads finance and department parameters. It also sets DataTable column
' defaults, builds auxiliary-item text from a grid row, and toggles ToolBar buttons. The account
' lookups share oAccountDs: each public method first loads or receives the account DataSet into
' it, and the private recursive helpers then walk the JParentID chain through it. Those helpers
' must therefore run only after such a load. Queries go through the ClientData instance held in
' objClientData.
Imports System.Windows.Forms

Public Class AccBillData

    ''' <summary>
    ''' Holds the account DataSet that PGetParentAccName and PGetParentID read. Every public account
    ''' lookup replaces it, so its contents belong to the most recent call.
    ''' </summary>
    Private oAccountDs As DataSet
    Private objClientData As New ClientData

    ''' <summary>
    ''' 根据科目ID，获取科目名称
    ''' </summary>
    ''' <param name="sAccID"></param>
    ''' <param name="oMyAccuntDS"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PGetAccNameString(ByVal sAccID As Integer, _
                                        ByVal oMyAccuntDS As DataSet) As String
        Dim sAccNameString As String = Nothing
        Dim iParentID As Integer
        Dim rowArray() As DataRow

        ' Storing the caller's DataSet lets PGetParentAccName walk the same table. Its first table
        ' must carry JID, JAccName and JParentID.
        oAccountDs = oMyAccuntDS
        rowArray = oAccountDs.Tables(0).Select("JID=" & sAccID)

        ' When the ID is not in the table, the method returns Nothing instead of a name.
        If rowArray.Length > 0 Then
            sAccNameString = rowArray(0).Item("JAccName")
            iParentID = rowArray(0).Item("JParentID")
            ' A positive parent ID triggers the upward walk that prepends each ancestor name. A
            ' top-level account (JParentID 0) returns its own name unchanged.
            If iParentID > 0 Then
                PGetParentAccName(iParentID, sAccNameString)
            End If
        End If
        Return sAccNameString
    End Function

    Public Function PGetAccNameString(ByVal sAccID As Integer) As String
        Dim sAccNameString As String = Nothing
        Dim iParentID As Integer
        Dim rowArray() As DataRow

        ' This overload reloads the whole TAccount selection on every call rather than reusing a
        ' supplied DataSet.
        oAccountDs = objClientData.PSelectByFields("TAccount", " JID,JAccName,JParentID,JQtyMarkID,JAuxMarkID ", "")
        rowArray = oAccountDs.Tables(0).Select("JID=" & sAccID)

        If rowArray.Length > 0 Then
            sAccNameString = rowArray(0).Item("JAccName")
            iParentID = rowArray(0).Item("JParentID")
            If iParentID > 0 Then
                PGetParentAccName(iParentID, sAccNameString)
            End If
        End If
        Return sAccNameString
    End Function

    ''' <summary>
    ''' 递归函数，以从下往上的展开编码方式来获取科目名称全称
    ''' </summary>
    ''' <param name="iParentID"></param>
    ''' <param name="sPrintString"></param>
    ''' <remarks></remarks>
    Private Sub PGetParentAccName(ByVal iParentID As Integer, ByRef sPrintString As String)
        Dim rowArray() As DataRow
        ' The parent is looked up in oAccountDs, so a caller must have filled that field first.
        rowArray = oAccountDs.Tables(0).Select("JID=" & iParentID)
        ' Each level prepends the parent name and a backslash. For leaf "Cash" whose parent
        ' "Assets" has JParentID 0, the string becomes "Assets\Cash". Recursion stops at a row
        ' with JParentID 0 or at an ID not in the table, so the chain has to end at one of those
        ' to terminate.
        If rowArray.Length > 0 Then
            If rowArray(0).Item("JParentID") = 0 Then
                sPrintString = rowArray(0).Item("JAccName") & "\" & sPrintString
            Else
                sPrintString = rowArray(0).Item("JAccName") & "\" & sPrintString
                PGetParentAccName(rowArray(0).Item("JParentID"), sPrintString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 设置缺省值
    ''' </summary>
    ''' <param name="oDataTable"></param>
    ''' <remarks></remarks>
    Public Sub PSetColDefaultValue(ByRef oDataTable As DataTable)
        ' Every column except JID gets a default. New rows then start with empty strings and zero
        ' numbers instead of DBNull.
        For Each oCol As DataColumn In oDataTable.Columns
            If Not oCol.ColumnName = "JID" Then
                Select Case oCol.DataType.Name
                    Case "String"
                        oCol.DefaultValue = ""
                    Case "Decimal", "Int32"
                        ' The debit and credit amount columns default to DBNull, so a new row
                        ' shows neither side filled. Every other Decimal or Int32 column defaults
                        ' to 0.
                        If oCol.ColumnName = "JDebitAmt" Or oCol.ColumnName = "JCreditAmt" Then
                            oCol.DefaultValue = DBNull.Value
                        Else
                            oCol.DefaultValue = 0
                        End If
                    ' Other types, including Int64 or Double whose type names match no case here,
                    ' keep their existing default.
                    Case Else
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as PSetColDefaultValue, except that every Decimal or Int32 column, amounts included,
    ''' defaults to 0.
    ''' </summary>
    Public Sub PSetColDefaultValue2(ByRef oDataTable As DataTable)
        For Each oCol As DataColumn In oDataTable.Columns
            If oCol.ColumnName <> "JID" Then
                Select Case oCol.DataType.Name
                    Case "String"
                        oCol.DefaultValue = ""
                    Case "Decimal", "Int32"
                        oCol.DefaultValue = 0
                    Case Else

                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' 处理GridView的数据的栏位，,获取辅助项内容
    ''' </summary>
    ''' <param name="oGridRow"></param>
    ''' <returns>辅助项内容</returns>
    ''' <remarks></remarks>
    Public Function PGetAuxString(ByVal oGridRow As Object) As String
        ' Starts as Nothing, so a row with no positive auxiliary IDs returns Nothing.
        Dim MyAuxString As String = Nothing
        ' DBNull IDs are written back into the row as 0 before the comparison. The method
        ' therefore changes the passed row as a side effect.
        If IsDBNull(oGridRow("JAuxDeptID")) Then
            oGridRow("JAuxDeptID") = 0
        End If
        ' Each positive ID appends "_" plus its name. With department 5 named "Sales", person 0
        ' and supplier 3 named "ABC", the result is "_Sales_ABC", always with a leading
        ' underscore.
        If oGridRow("JAuxDeptID") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAuxDeptName")
        End If
        If IsDBNull(oGridRow("JAuxPersonID")) Then
            oGridRow("JAuxPersonID") = 0
        End If
        If oGridRow("JAuxPersonID") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAuxPersonName")
        End If
        If IsDBNull(oGridRow("JAuxSupClientID")) Then
            oGridRow("JAuxSupClientID") = 0
        End If
        If oGridRow("JAuxSupClientID") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAuxSupClientName")
        End If
        If IsDBNull(oGridRow("JAuxStockID")) Then
            oGridRow("JAuxStockID") = 0
        End If
        If oGridRow("JAuxStockID") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAuxStockName")
        End If
        If IsDBNull(oGridRow("JAuxGoodsID")) Then
            oGridRow("JAuxGoodsID") = 0
        End If
        If oGridRow("JAuxGoodsID") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAuxGoodsName")
        End If
        If IsDBNull(oGridRow("JAux1")) Then
            oGridRow("JAux1") = 0
        End If
        If oGridRow("JAux1") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAux1Name")
        End If
        If IsDBNull(oGridRow("JAux2")) Then
            oGridRow("JAux2") = 0
        End If
        If oGridRow("JAux2") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAux2Name")
        End If
        If IsDBNull(oGridRow("JAux3")) Then
            oGridRow("JAux3") = 0
        End If
        If oGridRow("JAux3") > 0 Then
            MyAuxString = MyAuxString & "_" & oGridRow("JAux3Name")
        End If
        ' The order is fixed: department, person, supplier/client, stock, goods, then JAux1 to
        ' JAux3.
        Return MyAuxString
    End Function

    '''<summary>
    ''' 递归函数，先获取一个科目的一级父科目ID
    ''' </summary>
    ''' <param name="iAccID"></param>
    ''' <remarks></remarks>
    Public Function PGetPublicAccID(ByVal iAccID As Integer) As Integer
        Dim rowArray() As DataRow
        ' Only JID and JParentID are loaded, which is all the ancestor walk needs. The load also
        ' replaces the fuller selection other methods may have left in oAccountDs.
        oAccountDs = objClientData.PSelectByFields("TAccount", " JID,JParentID ", "")
        rowArray = oAccountDs.Tables(0).Select("JID=" & iAccID)
        ' If the ID is missing, no Return runs and the function yields the Integer default 0.
        If rowArray.Length > 0 Then
            If rowArray(0).Item("JParentID") = 0 Then
                Return rowArray(0).Item("JID")
            Else
                Return PGetParentID(rowArray(0).Item("JParentID"))
            End If
        End If
    End Function

    Private Function PGetParentID(ByVal iParentID As Integer) As Integer
        Dim rowArray() As DataRow
        ' Climbs one level per call until it reaches a row with JParentID 0 and returns that row's
        ' JID. A missing ID along the way makes it return 0.
        rowArray = oAccountDs.Tables(0).Select("JID=" & iParentID)
        If rowArray.Length > 0 Then
            If rowArray(0).Item("JParentID") = 0 Then
                Return rowArray(0).Item("JID")
            Else
                Return PGetParentID(rowArray(0).Item("JParentID"))
            End If
        End If
    End Function

    ''' <summary>
    ''' 通过科目主键，获取该科目的数量辅助项主键
    ''' </summary>
    ''' <param name="myAccID">科目主键</param>   
    ''' <param name="myAuxMarkID">辅助属性ID</param>
    ''' <param name="myQtyMarkID">数量属性ID</param>
    ''' <remarks></remarks>
    Public Sub PGetQtyAndAuxID(ByVal myAccID As Integer, _
                                        ByRef myAuxMarkID As Integer, _
                                        ByRef myQtyMarkID As Integer)
        Dim rowArray() As DataRow
        ' Loads the same field set as PGetAccNameString so that JQtyMarkID and JAuxMarkID are
        ' available.
        oAccountDs = objClientData.PSelectByFields("TAccount", " JID,JAccName,JParentID,JQtyMarkID,JAuxMarkID ", "")
        rowArray = oAccountDs.Tables(0).Select("JID=" & myAccID)
        ' When the account is not found, both ByRef arguments keep whatever values the caller
        ' passed in.
        If rowArray.Length > 0 Then
            myQtyMarkID = rowArray(0).Item("JQtyMarkID")
            myAuxMarkID = rowArray(0).Item("JAuxMarkID")
        End If
    End Sub

    ''' <summary>
    ''' 获取财务信息系统的参数，包括现金银行科目ID
    ''' </summary>
    ''' <param name="iAccMoneyID">现金科目ID</param>
    ''' <param name="iAccBankID">银行科目ID</param>
    ''' <remarks></remarks>
    Public Sub PGetFinancePara(ByRef iAccMoneyID As Integer, ByRef iAccBankID As Integer)
        ' Ordering by JID fixes row positions: the row for 41006 comes first and the row for 41007
        ' second.
        Dim ods As DataSet = objClientData.PSelectByOrderFields("TFinancePara", " JPara ", " Where JID in(41006,41007)", " Order by JID")
        If Not ods Is Nothing Then
            ' Both IDs are assigned only when at least two rows came back. Otherwise the caller's
            ' values stay untouched.
            If ods.Tables(0).Rows.Count > 1 Then
                iAccMoneyID = ods.Tables(0).Rows(0)("JPara")
                iAccBankID = ods.Tables(0).Rows(1)("JPara")
            End If
        End If
    End Sub

    ''' <summary>
    ''' 根据主参数，递归查找所有下属主键
    ''' </summary>
    ''' <param name="oDataTable">表</param>
    ''' <param name="iParentID">主主键</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PChildID(ByVal oDataTable As DataTable, ByVal iParentID As Integer) As String
        Dim rowArray() As DataRow
        Dim strChildren As String = Nothing
        Dim row As DataRow
        ' The list starts with the given ID itself, so a node without children returns just its
        ' own ID.
        strChildren = iParentID.ToString   '加上自己的ID

        ' Descendants are gathered depth-first. If ID 1 has children 2 and 3, and 2 has child 4,
        ' the result is "1,2,4,3".
        rowArray = oDataTable.Select("JParentID = " & iParentID.ToString)
        For Each row In rowArray
            ' Reusing the ByVal parameter as the loop's current ID does not affect the caller's
            ' value.
            iParentID = row("JID")
            strChildren = strChildren & "," & PChildID(oDataTable, iParentID)
        Next
        Return strChildren
    End Function

    ''' <summary>
    ''' 获取某部门下的某特殊科目
    ''' </summary>
    ''' <param name="myDeptID">部门</param>
    ''' <param name="myParaID">参数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PGetDeptAccPara(ByVal myDeptID As Integer, ByVal myParaID As Integer) As Integer
        Dim ods As DataSet
        ' Returns the first JPara matching the department and parameter pair. With no match, the
        ' function yields the Integer default 0.
        ods = objClientData.PSelectByFields("TDeptPara", " JPara ", " Where JDeptID=" & myDeptID & " and JParaID=" & myParaID)
        If Not ods Is Nothing Then
            If ods.Tables(0).Rows.Count > 0 Then
                Return ods.Tables(0).Rows(0)("JPara")
            End If
        End If
    End Function


    ''' <summary>
    ''' 设置或初始ToolBar的按钮状态for单据编辑状态
    ''' </summary>
    ''' <param name="objToolBar">ToolBar</param>
    ''' <param name="ArrayName">要设置的按钮Tag名称数组</param>
    ''' <param name="iOperType">操作类型，0--toolbar.EnableButton；1--toolbar.VisibleButton</param>
    ''' <param name="iValueType">赋值类型，0--False；非0--True</param>
    ''' <param name="iStartIndex">范围的起始位置</param>
    ''' <param name="iEndIndex">范围的结束位置</param>
    ''' <remarks></remarks>
    Public Sub PSetCtlToolBar(ByVal objToolBar As ToolBar, _
                              ByVal ArrayName() As String, _
                              ByVal iOperType As Integer, _
                              ByVal iValueType As Integer, _
                              ByVal iStartIndex As Integer, _
                              ByVal iEndIndex As Integer)
        Dim iLoop As Integer
        Dim sTagString As String

        ' Buttons in the index range are enabled first, so the tag-based pass below starts from an
        ' enabled state. An index outside the Buttons collection would throw here.
        For iLoop = iStartIndex To iEndIndex
            objToolBar.Buttons(iLoop).Enabled = True
        Next

        ' Only buttons whose Tag string appears in ArrayName are changed. An iOperType other than
        ' 0 or 1 leaves everything after the range reset unchanged.
        If iOperType = 0 Then
            For iLoop = 0 To objToolBar.Buttons.Count - 1
                sTagString = CType(objToolBar.Buttons(iLoop).Tag, String)
                If Array.IndexOf(ArrayName, sTagString) >= 0 Then
                    objToolBar.Buttons(iLoop).Enabled = (iValueType <> 0)
                End If
            Next
        ElseIf iOperType = 1 Then
            ' This branch changes Visible only. Enabled keeps whatever the range reset or earlier
            ' calls set.
            For iLoop = 0 To objToolBar.Buttons.Count - 1
                sTagString = CType(objToolBar.Buttons(iLoop).Tag, String)
                If Array.IndexOf(ArrayName, sTagString) >= 0 Then
                    objToolBar.Buttons(iLoop).Visible = (iValueType <> 0)
                End If
            Next
        End If


    End Sub


End Class
