''' <summary>
''' Shows the JPhoto image from the first row of table 0 in objDs, which must be set before Load
''' runs. The decoded image is copied into a new Bitmap so it stays valid after the stream is
''' closed, and a null JPhoto clears the picture.
''' </summary>
Public Class TmpForm
    Public objDs As DataSet '这个数据集保存的表结构和v_Scenic视图将要绑定的数据

    Dim objrow As DataRow '指向objDs的第一行


    Private Sub TmpForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not objDs Is Nothing Then
            If objDs.Tables(0).Rows.Count > 0 Then '至少有一个游客信息
                objrow = objDs.Tables(0).Rows(0)
                If Not objrow("JPhoto") Is System.DBNull.Value Then
                    Dim ms As New System.IO.MemoryStream(CType(objrow("JPhoto"), Byte()), True)
                    Using img As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                        Me.ptbJPhoto.Image = New System.Drawing.Bitmap(img)
                    End Using
                    ms.Close()
                Else
                    ptbJPhoto.Image = Nothing
                End If
            End If
        End If
    End Sub

End Class
