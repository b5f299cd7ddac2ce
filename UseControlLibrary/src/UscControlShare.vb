Option Explicit On
Imports System.ComponentModel

''' <summary>
''' Fills in a lookup control's display name and ID from a database table. It works on any object
''' that has the expected members, reached through late binding. All instances share one ClientData
''' object, created by the first constructor, and every query goes through PRunCmd. PSeleColName
''' looks up a row either by the typed code or by the stored ID, then writes the name, ID and pass
''' flag back onto the control.
''' </summary>
<ToolboxItem(False)> _
Public Class UscControlShare
    Shared objClientData As ClientDataManage.ClientData
    Public Sub New()
        If (objClientData Is Nothing) Then
            objClientData = New ClientDataManage.ClientData
        End If
    End Sub
    Public Function PRunCmd(ByVal sSqlCmd As String) As DataSet
        PRunCmd = objClientData.PRunSelectCmd(sSqlCmd)
    End Function
    Public Sub PSeleColName(ByVal oControl As Object)
        Dim oDS As DataSet
        Dim sSqlCmd As String
        Dim bAppCon As Boolean
        ' Typed text takes priority over a stored ID. If the text is empty and uValue is zero or
        ' less, no query runs and the control is left as it is.
        If oControl.text <> "" Then
            bAppCon = (oControl.uappendcondition <> "")
            If bAppCon Then
                ' Embedded single quotes are doubled so the text stays inside the quoted literal,
                ' e.g. O'Neil becomes 'O''Neil'.
                sSqlCmd = "select * from " & oControl.uTableName & " where " & oControl.uCodeField & "='" & Replace(CStr(oControl.text), "'", "''") & "' AND " & oControl.uAppendCondition
            Else
                sSqlCmd = "select * from " & oControl.uTableName & " where " & oControl.uCodeField & "='" & Replace(CStr(oControl.text), "'", "''") & "'"
            End If

            oDS = PRunCmd(sSqlCmd)
            If oDS.Tables(0).Rows.Count > 0 Then
                ' Text is set before uValue, so the uscTextBox uValue setter sees non-empty text
                ' and stores the ID without starting another lookup.
                oControl.text = oDS.Tables(0).Rows(0).Item(oControl.uNameField)
                oControl.uValue = oDS.Tables(0).Rows(0).Item(oControl.uColName)
                oControl.IsPass = True
            Else
                oControl.text = ""
                oControl.uValue = 0
            End If
        ElseIf oControl.uValue > 0 Then
            sSqlCmd = "select * from " & oControl.uTableName & " where JID=" & oControl.uValue
            oDS = PRunCmd(sSqlCmd)
            If oDS.Tables(0).Rows.Count > 0 Then
                oControl.text = oDS.Tables(0).Rows(0).Item(oControl.uNameField)
                oControl.IsPass = True
            Else
                oControl.text = ""
                oControl.uValue = 0
            End If
        End If
    End Sub
End Class
