' Adds a unique constraint on JClassCode to table TSaveCardClass, unless an object named
' IX_TSaveCardClass already exists, and runs the statement through PRunTransCmd.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports SystemShare.Fun
Imports SystemShare.EventLogType
Imports SystemShare.EventLogEntryType

imports System.IO.Compression

Imports Excel.Constants
imports System.Linq
Imports DataAccess.CacheSet


Imports System.Data
Imports System.Web

Partial Public Class AccountSet

    Private Sub PAfterCreate7_5_20080524()


        Dim sSql As String
        ' The name check makes repeated runs leave the table unchanged; duplicate JClassCode
        ' values already present would make the alter fail.
        sSql = "if not exists(select * from sysobjects where name='IX_TSaveCardClass')" & _
        "alter TABLE TSaveCardClass add Constraint IX_TSaveCardClass  unique (JClassCode) "

        PRunTransCmd(sSql)


    End Sub


End Class
