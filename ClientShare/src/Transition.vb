' Transition、CreateSqlCommand、DirFile：报表窗体只建立实例，未调用其成员。
Public Class Transition
End Class

Public Class CreateSqlCommand
End Class

Public Class DirFile
End Class
