' Brings one account's database from its recorded schema version up to the current one inside a
' single SQL transaction, then records the new version text. It opens the shared connection
' objConnection with a connection string built for the account and starts a transaction held in
' objTrans. It then reads the server's product version to set iVarLen and walks a long chain of If
' blocks: each block whose listed versions match iOldVer runs one or more PAfterCreate steps and
' moves iOldVer to the version those steps produce, so the next block can match in turn. Once the
' chain ends, sNewVer is written to TSystempara and the transaction is committed. Any exception
' returns -25020 with the exception text in sErrorMsg and attempts a rollback; the connection is
' closed in every outcome.
Imports system.data.sqlclient
Imports systemframe
Imports system.text
Imports SystemShare
Imports Microsoft.VisualBasic
Partial Public Class AccountSet

#Region "数据库升级"
    ''' <summary>
    '''     升级数据库
    ''' </summary>
    Public Function PUpgradeDatabase(ByVal iAccID As Integer, ByVal sNewVer As String, ByVal sOldVer As String, _
                                     ByRef sErrorMsg As String) As Integer
        ' Holds only the result of the product-version query below; it is disposed and released
        ' before the upgrade chain starts, so no step can see it.
        Dim objDS As DataSet
        ' Cursor of the upgrade chain. Every block compares it against its listed versions and,
        ' after running its steps, overwrites it with the version those steps reach. It therefore
        ' records how far the schema has moved within this call, and later blocks key only on it,
        ' never on sOldVer again.
        Dim iOldVer As Integer
        ' 1 is the success result. It is replaced only in the Catch, so a caller can treat any
        ' other value as a failed upgrade whose message is in sErrorMsg.
        PUpgradeDatabase = 1
        ' Whatever integer objSystemLogic.PRightStrToInt returns is the only thing the chain
        ' compares. If it matches no listed value, every block is skipped, and only the
        ' version-text update at the end runs before the commit.
        iOldVer = objSystemLogic.PRightStrToInt(sOldVer)
        Try
            ' The connection string comes from the account id, so each call upgrades the database
            ' of exactly one account. The connection is the class field objConnection, which the
            ' Finally block closes, so it must not be left open by a caller expecting to reuse it.
            objConnection.ConnectionString = PBuildStringFromFile(iAccID)
            objConnection.Open()

            ' The transaction is kept in the field objTrans. The Commit after the chain and the
            ' Rollback in the Catch both act on it, so it must be begun before the first query and
            ' before any upgrade step runs.
            objTrans = objConnection.BeginTransaction()

            '判断数据库是否2000,影响新增的varchar字段的长度
            objDS = PSelectDSWithTransByCmd("SELECT SERVERPROPERTY('ProductVersion')")
            ' Both the table and the row must exist before the version string is read. When the
            ' query yields nothing, iVarLen is not assigned here and keeps whatever value the
            ' class already gave it.
            If objDS.Tables.Count > 0 And objDS.Tables(0).Rows.Count > 0 Then
                ' SERVERPROPERTY('ProductVersion') returns a dotted string, and only the text
                ' before the first dot is converted. For example, "8.00.x" splits to "8", giving
                ' 8, so 8000 is chosen; "9.00.x" gives 9, so MAX is chosen.
                If CDbl(Split(objDS.Tables(0).Rows(0)(0).ToString, ".")(0)) <= 8 Then
                    ' Servers with major version 8 or below do not accept varchar(MAX), so new
                    ' varchar columns get the largest fixed length, 8000.
                    iVarLen = 8000
                Else
                    ' Later servers accept varchar(MAX), so columns added by the steps can be
                    ' unbounded.
                    iVarLen = "MAX"
                End If
            End If
            ' The query result is no longer needed once iVarLen is set, so it is disposed before
            ' the long chain starts.
            objDS.Dispose()
            objDS = Nothing
            '升级数据库
            If iOldVer = 161 _
                Or iOldVer = 162 Then
                '此处获得的版本号为4.5版本的系统，直接升级,由于没有中间版本存在，所以统一升级到4.5版本
                PAfterCreate4_5_20050706()
                ' 161 and 162 use a different numbering from the eight-digit values that follow.
                ' Both go through the single 4_5 step and land on 20050706, which the next block
                ' tests, so from here on only date-like numbers appear.
                iOldVer = 20050706
            End If
            ' Every block from here on follows the same rule: test iOldVer, run its step or steps,
            ' then set iOldVer to the value the next block tests. A single starting match
            ' therefore cascades to the end of the chain. For example, 20050711 skips this block,
            ' runs 4_6_20050712 in the next one, becomes 20050712, and then matches the block
            ' after that.
            If iOldVer = 20050706 Then
                'V4.5之后
                PAfterCreate4_6_20050711()
                iOldVer = 20050711
            End If
            If iOldVer = 20050711 Then
                ' Taking 20050706 as the start, the previous block sets 20050711, so this block
                ' also runs in the same pass; each step runs at most once per chain position.
                PAfterCreate4_6_20050712()
                iOldVer = 20050712
            End If

            ' 20050721 is accepted as a starting value here even though it is numerically higher
            ' than the target 20050718. The chain's order comes from block position, not from
            ' numeric comparison, so 20050721 runs the 4_7_20050718 step and then continues from
            ' 20050718.
            If iOldVer = 20050712 _
                Or iOldVer = 20050721 Then
                '4.6 
                PAfterCreate4_7_20050718()
                iOldVer = 20050718
            End If
            ' Reached either from the previous block or from a database recorded at exactly
            ' 20050718; both continue identically from here.
            If iOldVer = 20050718 Then
                PAfterCreate4_7_20050722()
                iOldVer = 20050722
            End If
            If iOldVer = 20050722 Then
                PAfterCreate4_7_20050729()
                iOldVer = 20050729
            End If
            If iOldVer = 20050729 Then
                PAfterCreate4_7_20050803()
                iOldVer = 20050803
            End If

            ' Recorded versions 20050804 and 20050806 have no step of their own and share the next
            ' step with 20050803. Each of them jumps straight to 4_7_20050808.
            If iOldVer = 20050803 _
                Or iOldVer = 20050804 _
                Or iOldVer = 20050806 Then
                PAfterCreate4_7_20050808()
                iOldVer = 20050808
            End If

            ' From here on the chain follows the same pattern; a block listing several values lets
            ' intermediate recorded versions rejoin the main path.
            If iOldVer = 20050808 Then
                PAfterCreate4_7_20050813()
                iOldVer = 20050813
            End If
            If iOldVer = 20050813 Then
                PAfterCreate4_7_20050816()
                iOldVer = 20050816
            End If
            If iOldVer = 20050816 _
                Or iOldVer = 20050818 Then
                ' 20050818 rejoins here. For example, 20050818 runs 4_7_20050819 and then matches
                ' the following block through 20050819.
                PAfterCreate4_7_20050819()
                iOldVer = 20050819
            End If
            If iOldVer = 20050819 _
                Or iOldVer = 20050820 Then
                ' The first step whose name carries 4_8 runs directly after the 4_7 series;
                ' 20050820 also enters here.
                PAfterCreate4_8_20050903()
                iOldVer = 20050903
            End If

            ' Continues the 4_8 steps in order. A database recorded at 20050903 starts at this
            ' block and skips every earlier one.
            If iOldVer = 20050903 Then
                PAfterCreate4_8_20050906()
                iOldVer = 20050906
            End If
            If iOldVer = 20050906 Then
                PAfterCreate4_8_20050907()
                iOldVer = 20050907
            End If

            If iOldVer = 20050907 _
                Or iOldVer = 20050908 _
                Or iOldVer = 20050910 Then
                ' Three recorded versions (20050907, 20050908, 20050910) converge on the
                ' 4_8_20050912 step.
                PAfterCreate4_8_20050912()
                iOldVer = 20050912
            End If

            If iOldVer = 20050912 Then
                PAfterCreate4_8_20050913()
                iOldVer = 20050913
            End If
            If iOldVer = 20050913 _
                Or iOldVer = 20050914 Then
                ' 20050914 has no step of its own and is folded into the 20050915 step together
                ' with 20050913.
                PAfterCreate4_8_20050915()
                iOldVer = 20050915
            End If
            If iOldVer = 20050915 Then
                PAfterCreate4_8_20050921()
                iOldVer = 20050921
            End If
            If iOldVer = 20050921 _
                Or iOldVer = 20050925 Then
                ' 20050925 shares the 20050930 step with 20050921.
                PAfterCreate4_8_20050930()
                iOldVer = 20050930
            End If
            If iOldVer = 20050930 _
                Or iOldVer = 20051008 Then
                ' 20051008 shares the 20051009 step with 20050930.
                PAfterCreate4_8_20051009()
                iOldVer = 20051009
            End If

            If iOldVer = 20051009 Then
                PAfterCreate4_8_20051011()
                iOldVer = 20051011
            End If
            If iOldVer = 20051011 Then
                PAfterCreate4_8_20051021()
                iOldVer = 20051021
            End If

            If iOldVer = 20051021 Then
                ' The first 5_0 step runs right after the last 4_8 step, because its test value
                ' 20051021 is that step's target.
                PAfterCreate5_0_20051024()
                iOldVer = 20051024
            End If
            If iOldVer = 20051024 Then
                PAfterCreate5_0_20051029()
                iOldVer = 20051029
            End If
            If iOldVer = 20051029 Then
                PAfterCreate5_0_20051101()
                iOldVer = 20051101
            End If
            If iOldVer = 20051101 Then
                PAfterCreate5_0_20051108()
                iOldVer = 20051108
            End If
            If iOldVer = 20051108 Then
                PAfterCreate5_0_20051114()
                iOldVer = 20051114
            End If
            If iOldVer = 20051114 Then
                ' The last 5_0 step; its target 20051116 is the value the 5_1 block below tests.
                PAfterCreate5_0_20051116()
                iOldVer = 20051116
            End If
            '5.1
            If iOldVer = 20051116 Then
                ' 5_1 steps start here. A database recorded at 20051116 begins at this point.
                PAfterCreate5_1_20051123()
                iOldVer = 20051123
            End If
            If iOldVer = 20051123 Then
                PAfterCreate5_1_20051128()
                iOldVer = 20051128
            End If
            If iOldVer = 20051128 Then
                PAfterCreate5_1_20051203()
                iOldVer = 20051203
            End If
            If iOldVer = 20051203 Then
                PAfterCreate5_1_20051207()
                iOldVer = 20051207
            End If
            If iOldVer = 20051207 Then
                ' A 5_2 step runs immediately after 20051207, the last 5_1 target.
                PAfterCreate5_2_20051215()
                iOldVer = 20051215
            End If
            If iOldVer = 20051215 Then
                '客户反馈之后版本
                PAfterCreate5_2_20051224()
                iOldVer = 20051224
            End If
            '5.3
            If iOldVer = 20051224 _
                Or iOldVer = 20060705 _
                    Or iOldVer = 20060731 Then
                ' 20060705 and 20060731 are accepted here, although both are numerically later
                ' than the step's target 20051231. A database recorded at either value runs the
                ' 5_3_20051231 step and then every block from 20051231 onward, including all the
                ' 2006 steps.
                PAfterCreate5_3_20051231()
                iOldVer = 20051231
            End If
            If iOldVer = 20051231 Then
                ' Moves 20051231 to 20060105, the value the first 5_4 block tests.
                PAfterCreate5_3_20060105()
                iOldVer = 20060105
            End If
            '5.4
            If iOldVer = 20060105 _
                Or iOldVer = 20060112 _
                    Or iOldVer = 20060126 _
                        Or iOldVer = 20060127 Then
                ' Four recorded versions (20060105, 20060112, 20060126, 20060127) converge on the
                ' 5_4_20060205 step.
                PAfterCreate5_4_20060205()
                iOldVer = 20060205
            End If

            If iOldVer = 20060205 Then
                PAfterCreate5_4_20060215()
                iOldVer = 20060215
            End If
            If iOldVer = 20060215 Then
                PAfterCreate5_4_20060222()
                iOldVer = 20060222
            End If

            If iOldVer = 20060222 Then
                PAfterCreate5_4_20060224()
                iOldVer = 20060224
            End If

            If iOldVer = 20060224 Then
                ' The last 5_4 step; its target 20060318 is what the V5.5 block tests.
                PAfterCreate5_4_20060318()
                iOldVer = 20060318
            End If
            'V5.5
            If iOldVer = 20060318 Then
                PAfterCreate5_5_20060324()
                iOldVer = 20060324
            End If
            If iOldVer = 20060324 _
                Or iOldVer = 20060331 Then
                ' 20060331 shares the 20060406 step with 20060324.
                PAfterCreate5_5_20060406()
                iOldVer = 20060406
            End If
            If iOldVer = 20060406 Then
                PAfterCreate5_5_20060418()
                iOldVer = 20060418
            End If
            If iOldVer = 20060418 Then
                PAfterCreate5_5_20060422()
                iOldVer = 20060422
            End If
            'v5.6
            If iOldVer = 20060422 Then
                ' The first 5_6 step follows the last 5_5 target 20060422.
                PAfterCreate5_6_20060518()
                iOldVer = 20060518
            End If
            If iOldVer = 20060518 Then
                PAfterCreate5_6_20060526()
                iOldVer = 20060526
            End If
            If iOldVer = 20060526 Then
                PAfterCreate5_6_20060527()
                iOldVer = 20060527
            End If
            If iOldVer = 20060527 Then
                PAfterCreate5_6_20060530()
                iOldVer = 20060530
            End If
            If iOldVer = 20060530 Then
                PAfterCreate5_6_20060606()
                iOldVer = 20060606
            End If
            'v5.7
            If iOldVer = 20060606 Then
                ' The first 5_7 step follows the last 5_6 target 20060606.
                PAfterCreate5_7_20060619()
                iOldVer = 20060619
            End If
            If iOldVer = 20060619 Then
                PAfterCreate5_7_20060621()
                iOldVer = 20060621
            End If
            If iOldVer = 20060621 Then
                PAfterCreate5_7_20060630()
                iOldVer = 20060630
            End If
            If iOldVer = 20060630 Then
                PAfterCreate5_7_20060701()
                iOldVer = 20060701
            End If
            If iOldVer = 20060701 _
                Or iOldVer = 20060707 Then
                ' 20060707 has no step of its own and shares 5_7_20060710 with 20060701.
                PAfterCreate5_7_20060710()
                iOldVer = 20060710
            End If
            '5.8
            If iOldVer = 20060710 Then
                PAfterCreate5_8_20060722()
                iOldVer = 20060722
            End If
            If iOldVer = 20060722 _
                Or iOldVer = 20060805 Then
                ' 20060805 shares the 20060809 step with 20060722.
                PAfterCreate5_8_20060809()
                iOldVer = 20060809
            End If
            If iOldVer = 20060809 Then
                PAfterCreate5_8_20060812()
                iOldVer = 20060812
            End If
            If iOldVer = 20060812 Then
                PAfterCreate5_8_20060821()
                iOldVer = 20060821
            End If
            If iOldVer = 20060821 Then
                PAfterCreate5_8_20060828()
                iOldVer = 20060828
            End If
            If iOldVer = 20060828 Then
                PAfterCreate5_8_20060901()
                iOldVer = 20060901
            End If
            If iOldVer = 20060901 Then
                PAfterCreate5_8_20060912()
                iOldVer = 20060912
            End If
            '5.9
            If iOldVer = 20060912 Then
                ' The first 5_9 step follows the last 5_8 target 20060912.
                PAfterCreate5_9_20060919()
                iOldVer = 20060919
            End If
            If iOldVer = 20060919 Then
                PAfterCreate5_9_20060921()
                iOldVer = 20060921
            End If
            If iOldVer = 20060921 Then
                PAfterCreate5_9_20060923()
                iOldVer = 20060923
            End If
            If iOldVer = 20060923 Then
                PAfterCreate5_9_20060929()
                iOldVer = 20060929
            End If
            If iOldVer = 20060929 Then
                PAfterCreate5_9_20061011()
                iOldVer = 20061011
            End If
            '6.0
            If iOldVer = 20061011 Then
                ' The first 6_0 step follows the last 5_9 target 20061011.
                PAfterCreate6_0_20061107()
                iOldVer = 20061107
            End If
            If iOldVer = 20061107 Then
                PAfterCreate6_0_20061115()
                iOldVer = 20061115
            End If
            If iOldVer = 20061115 Then
                PAfterCreate6_0_20061118()
                iOldVer = 20061118
            End If
            If iOldVer = 20061118 Then
                PAfterCreate6_0_20061122()
                iOldVer = 20061122
            End If
            '6.1
            If iOldVer = 20061122 Then
                ' The first 6_1 step follows the last 6_0 target 20061122.
                PAfterCreate6_1_20061123()
                iOldVer = 20061123
            End If
            If iOldVer = 20061123 Then
                PAfterCreate6_1_20061128()
                iOldVer = 20061128
            End If
            If iOldVer = 20061128 Then
                PAfterCreate6_1_20061130()
                iOldVer = 20061130
            End If

            If iOldVer = 20061130 Then
                PAfterCreate6_1_20061207()
                iOldVer = 20061207
            End If
            If iOldVer = 20061207 Then
                PAfterCreate6_1_20061215()
                iOldVer = 20061215
            End If
            If iOldVer = 20061215 Then
                PAfterCreate6_1_20061222()
                iOldVer = 20061222
            End If

            If iOldVer = 20061222 Then
                PAfterCreate6_1_20061228()
                iOldVer = 20061228
            End If
            If iOldVer = 20061228 Then
                ' The target 20070104 is the first value of the following year; the chain keeps
                ' going strictly by block order.
                PAfterCreate6_1_20070104()
                iOldVer = 20070104
            End If

            If iOldVer = 20070104 Then
                PAfterCreate6_1_20070118()
                iOldVer = 20070118
            End If
            '6.2
            If iOldVer = 20070118 Then
                ' The first 6_2 step follows the last 6_1 target 20070118.
                PAfterCreate6_2_20070130()
                iOldVer = 20070130
            End If

            If iOldVer = 20070130 Then
                PAfterCreate6_2_20070205()
                iOldVer = 20070205
            End If
            If iOldVer = 20070205 Then
                PAfterCreate6_2_20070212()
                iOldVer = 20070212
            End If
            If iOldVer = 20070212 Then
                PAfterCreate6_2_20070227()
                iOldVer = 20070227
            End If
            If iOldVer = 20070227 Then
                PAfterCreate6_2_20070306()
                iOldVer = 20070306
            End If
            If iOldVer = 20070306 Or iOldVer = 20070316 Then
                ' 20070316 shares the 20070320 step with 20070306.
                PAfterCreate6_2_20070320()
                iOldVer = 20070320
            End If
            If iOldVer = 20070320 Then
                PAfterCreate6_2_20070330()
                iOldVer = 20070330
            End If
            If iOldVer = 20070330 _
                Or iOldVer = 20070406 _
                    Or iOldVer = 20070416 _
                        Or iOldVer = 20070424 Then
                ' Four recorded versions converge on the first 6_3 step.
                PAfterCreate6_3_20070506()
                iOldVer = 20070506
            End If
            If iOldVer = 20070506 Then
                PAfterCreate6_3_20070521()
                iOldVer = 20070521
            End If
            If iOldVer = 20070521 _
                Or iOldVer = 20070522 Then
                ' The next block also lists 20070521 and 20070522, as well as this block's target
                ' 20070523, so a database at either value runs both this step and the 20070531
                ' step.
                PAfterCreate6_3_20070523()
                iOldVer = 20070523
            End If
            If iOldVer = 20070521 _
                Or iOldVer = 20070522 _
                Or iOldVer = 20070523 Then
                ' Traced: 20070521 runs 6_3_20070523 above, becomes 20070523, and then matches
                ' here and runs 6_3_20070531. A database recorded at 20070523 skips the block
                ' above and runs only this step.
                PAfterCreate6_3_20070531()
                iOldVer = 20070531
            End If
            If iOldVer = 20070531 Then
                PAfterCreate6_3_20070613()
                iOldVer = 20070613
            End If
            If iOldVer = 20070613 Then
                PAfterCreate6_3_20070619()
                iOldVer = 20070619
            End If
            '7.1
            If iOldVer = 20070619 Then
                ' 7_1 steps start once 20070619, the last 6_3 target, is reached.
                PAfterCreate7_1_20070628()
                iOldVer = 20070628
            End If
            If iOldVer = 20070628 Then
                PAfterCreate7_1_20070703()
                iOldVer = 20070703
            End If
            If iOldVer = 20070703 Or iOldVer = 20070704 Then
                ' 20070704 shares the 20070710 step with 20070703.
                PAfterCreate7_1_20070710()
                iOldVer = 20070710
            End If
            If iOldVer = 20070710 Then
                PAfterCreate7_1_20070716()
                iOldVer = 20070716
            End If
            '7.2
            If iOldVer = 20070716 _
                Then
                ' Only one value is tested; the line continuation does not change the condition.
                PAfterCreate7_2_20070721()
                iOldVer = 20070721
            End If
            If iOldVer = 20070721 _
                Or iOldVer = 20070803 _
                    Or iOldVer = 20070806 Then
                ' 20070803 and 20070806 converge with 20070721 on the 7_2_20070808 step.
                PAfterCreate7_2_20070808()
                iOldVer = 20070808
            End If
            '7.3
            If iOldVer = 20070808 _
                Or iOldVer = 20070810 Then
                ' 20070810 shares the first 7_3 step with 20070808.
                PAfterCreate7_3_20070811()
                iOldVer = 20070811
            End If
            If iOldVer = 20070811 Then
                PAfterCreate7_3_20070815()
                iOldVer = 20070815

            End If
            If iOldVer = 20070815 Then
                PAfterCreate7_3_20070824()
                iOldVer = 20070824
            End If
            If iOldVer = 20070824 Then
                PAfterCreate7_3_20070828()
                iOldVer = 20070828
            End If
            If iOldVer = 20070828 Then
                PAfterCreate7_3_20070831()
                iOldVer = 20070831
            End If
            If iOldVer = 20070831 Then
                PAfterCreate7_3_20070903()
                iOldVer = 20070903
            End If

            If iOldVer = 20070903 Then
                ' The target 20070905 is tested by the next two blocks, so both of them run in the
                ' same pass.
                PAfterCreate7_3_20070905()
                iOldVer = 20070905
            End If

            If iOldVer = 20070905 Then
                ' A database that reaches 20070905 also runs the 6_3_20070523 step here. iOldVer
                ' stays 20070905, so the following block still matches and runs 7_3_20070906.
                PAfterCreate6_3_20070523()
                iOldVer = 20070905
            End If
            If iOldVer = 20070905 Then
                PAfterCreate7_3_20070906()
                iOldVer = 20070906
            End If
            If iOldVer = 20070906 _
                Or iOldVer = 20070908 _
                    Or iOldVer = 20070910 Then
                ' 20070908 and 20070910 join 20070906 on the 20070912 step.
                PAfterCreate7_3_20070912()
                iOldVer = 20070912
            End If
            If iOldVer = 20070912 _
                Or iOldVer = 20070913 Then
                PAfterCreate7_3_20070914()
                iOldVer = 20070914
            End If

            If iOldVer = 20070914 _
                Or iOldVer = 20070915 Then
                PAfterCreate7_3_20070922()
                iOldVer = 20070922
            End If

            If iOldVer = 20070922 _
                Or iOldVer = 20070924 Then
                PAfterCreate7_3_20070927()
                iOldVer = 20070927
            End If

            If iOldVer = 20070927 _
                Or iOldVer = 20070928 _
                    Or iOldVer = 20070929 Then
                ' Three recorded versions converge on 7_3_20071018.
                PAfterCreate7_3_20071018()
                iOldVer = 20071018
            End If
            If iOldVer = 20071018 Then
                PAfterCreate7_3_20071024()
                iOldVer = 20071024
            End If
            If iOldVer = 20071024 Then
                PAfterCreate7_3_20071025()
                iOldVer = 20071025
            End If

            '管家婆的处理
            If iOldVer = 20071025 _
              Or iOldVer = 20071027 _
                  Or iOldVer = 20071028 _
                      Or iOldVer = 20071029 Then
                ' The 7_3_20071026 step has a lower target than three of its start values. A
                ' database at 20071027, 20071028 or 20071029 still runs it, then continues through
                ' 20071030 and onward.
                PAfterCreate7_3_20071026()
                iOldVer = 20071026
            End If
            If iOldVer = 20071026 Then
                PAfterCreate7_3_20071030()
                iOldVer = 20071030
            End If
            If iOldVer = 20071030 Then
                PAfterCreate7_3_20071106()
                iOldVer = 20071106
            End If
            If iOldVer = 20071106 Then
                PAfterCreate7_3_20071112()
                iOldVer = 20071112
            End If
            If iOldVer = 20071112 Or iOldVer = 20071115 Then
                ' 20071115 shares the 20071116 step with 20071112.
                PAfterCreate7_3_20071116()
                iOldVer = 20071116
            End If
            '7.4
            If iOldVer = 20071116 Then
                ' The first 7_4 step follows the last 7_3 target 20071116.
                PAfterCreate7_4_20071124()
                iOldVer = 20071124
            End If
            If iOldVer = 20071124 Then
                PAfterCreate7_4_20071125()
                iOldVer = 20071125
            End If
            If iOldVer = 20071125 _
                Or iOldVer = 20071126 _
                    Or iOldVer = 20071130 _
                        Or iOldVer = 20071204 Then
                ' Four recorded versions converge on 7_4_20071206.
                PAfterCreate7_4_20071206()
                iOldVer = 20071206
            End If
            If iOldVer = 20071206 Then
                PAfterCreate7_4_20071216()
                iOldVer = 20071216

            End If
            If iOldVer = 20071216 Then
                PAfterCreate7_4_20071221()
                iOldVer = 20071221
            End If
            If iOldVer = 20071221 Then
                PAfterCreate7_4_20071225()
                iOldVer = 20071225
            End If
            If iOldVer = 20071225 _
                Or iOldVer = 20071226 _
                    Or iOldVer = 20071228 Then
                ' 20071226 and 20071228 join 20071225; the target 20080105 crosses into the
                ' following year without any special handling.
                PAfterCreate7_4_20080105()
                iOldVer = 20080105
            End If
            If iOldVer = 20080105 _
                Or iOldVer = 20080106 _
                    Or iOldVer = 20080110 Then
                PAfterCreate7_4_20080111()
                iOldVer = 20080111
            End If
            If iOldVer = 20080111 Then
                PAfterCreate7_4_20080118()
                iOldVer = 20080118
            End If
            If iOldVer = 20080118 Or iOldVer = 20080121 Then
                PAfterCreate7_4_20080123()
                iOldVer = 20080123
            End If
            '7.5
            If iOldVer = 20080123 _
                Or iOldVer = 20080124 _
                    Or iOldVer = 20080125 Then
                ' The first 7_5 step accepts 20080123, 20080124 and 20080125.
                PAfterCreate7_5_20080128()
                iOldVer = 20080128
            End If

            If iOldVer = 20080128 Then
                PAfterCreate7_5_20080215()
                iOldVer = 20080215
            End If

            If iOldVer = 20080215 Then
                PAfterCreate7_5_20080219()
                iOldVer = 20080219
            End If
            If iOldVer = 20080219 Then
                PAfterCreate7_5_20080301()
                iOldVer = 20080301
            End If

            ' No step runs for 20080301; the value is moved to 20080308 so that the next block,
            ' which runs 7_5_20080324, matches.
            If iOldVer = 20080301 Then
                'v7.5 经过增加 20080308
                iOldVer = 20080308
            End If
            If iOldVer = 20080308 Then
                PAfterCreate7_5_20080324()
                iOldVer = 20080324
            End If

            If iOldVer = 20080324 Or iOldVer = 20080325 _
                Or iOldVer = 20080326 Then
                ' 20080325 and 20080326 share the 20080402 step with 20080324.
                PAfterCreate7_5_20080402()
                iOldVer = 20080402
            End If
            If iOldVer = 20080402 Then
                PAfterCreate7_5_20080408()
                iOldVer = 20080408
            End If
            If iOldVer = 20080408 Then
                PAfterCreate7_5_20080410()
                iOldVer = 20080410
            End If
            If iOldVer = 20080410 Or iOldVer = 20080411 Then
                PAfterCreate7_5_20080416()
                iOldVer = 20080416
            End If
            If iOldVer = 20080416 Or iOldVer = 20080423 _
                Or iOldVer = 20080426 Or iOldVer = 20080427 _
                    Or iOldVer = 20080505 Or iOldVer = 20080506 _
                        Or iOldVer = 20080507 Or iOldVer = 20080508 _
                        Or iOldVer = 20080509 Or iOldVer = 20080510 Then
                ' Ten recorded versions, from 20080416 through 20080510, all run the single
                ' 7_5_20080516 step.
                PAfterCreate7_5_20080516()
                iOldVer = 20080516
            End If

            If iOldVer = 20080516 Then
                ' No step runs between 20080516 and 20080521; the value is only renumbered so the
                ' 20080524 step matches next.
                iOldVer = 20080521
            End If
            If iOldVer = 20080521 Then
                PAfterCreate7_5_20080524()
                iOldVer = 20080524
            End If

            If iOldVer = 20080524 Then
                ' Here the target is assigned before the step runs. If the step throws, control
                ' leaves for the Catch and the value of iOldVer is no longer used, so the order
                ' makes no difference to the result.
                iOldVer = 20080602
                PAfterCreate7_5_20080602()
            End If

            If iOldVer = 20080602 Then
                PAfterCreate7_5_20080605()
                iOldVer = 20080605
            End If

            If iOldVer = 20080605 Or iOldVer = 20080616 Then
                PAfterCreate7_5_20080620()
                iOldVer = 20080620
            End If

            If iOldVer = 20080620 Then
                PAfterCreate7_5_20080703()
                iOldVer = 20080703
            End If
            If iOldVer = 20080703 Then
                PAfterCreate7_5_20080704()
                iOldVer = 20080704
            End If


            If iOldVer = 20080704 Then
                ' Five steps run back to back in this fixed order under the single target
                ' 20080718; any one throwing skips the rest and goes to the Catch.
                PAfterCreate2008_0_20080718_1()
                PAfterCreate2008_0_20080718_2()
                PAfterCreate2008_0_20080718_3()
                PAfterCreate2008_0_20080718_4()
                PAfterCreate2008_0_20080718_5()

                iOldVer = 20080718
            End If

            If iOldVer = 20080718 Then
                PAfterCreate2008_0_20080719()
                iOldVer = 20080719
            End If

            If iOldVer = 20080719 Then

                PAfterCreate2008_0_20080724()
                iOldVer = 20080724
            End If
            If iOldVer = 20080724 Then
                PAfterCreate2008_0_20080808()
                iOldVer = 20080808
            End If

            If iOldVer = 20080808 Then
                PAfterCreate2008_0_20080812()
                iOldVer = 20080812
            End If

            If iOldVer = 20080812 Or iOldVer = 20080813 Or iOldVer = 20080814 Then
                ' 20080813 and 20080814 share the 20080815 step with 20080812.
                PAfterCreate2008_0_20080815()
                iOldVer = 20080815
            End If

            If iOldVer = 20080815 Or iOldVer = 20080816 Then
                ' 20080816 joins 20080815, and the target 20080901 is tested together with
                ' 20080908 and 20080910 by the next block.
                PAfterCreate2008_0_20080901()
                iOldVer = 20080901
            End If
            If iOldVer = 20080901 Or iOldVer = 20080908 Or iOldVer = 20080910 Then
                PAfterCreate2008_1_20080916()
                iOldVer = 20080916
            End If
            If iOldVer = 20080916 Then
                PAfterCreate2008_1_20080917()
                iOldVer = 20080917
            End If

            If iOldVer = 20080917 Then
                PAfterCreate2008_1_20080918()
                iOldVer = 20080918
            End If
            If iOldVer = 20080918 Or iOldVer = 20080919 Then
                PAfterCreate2008_1_20080920()
                iOldVer = 20080920
            End If
            If iOldVer = 20080920 Then
                PAfterCreate2008_1_20081008()
                iOldVer = 20081008
            End If
            If iOldVer = 20081008 Or iOldVer = 20081013 _
                Or iOldVer = 20081015 Then
                ' 20081013 and 20081015 join 20081008 on the first 2008_2 step.
                PAfterCreate2008_2_20081030()
                iOldVer = 20081030
            End If

            If iOldVer = 20081030 Then
                PAfterCreate2008_2_20081105()
                iOldVer = 20081105
            End If
            If iOldVer = 20081105 Then
                '2008.2.0正式版发布
                PAfterCreate2008_2_20081120()
                iOldVer = 20081120
            End If
            If iOldVer = 20081120 _
                Or iOldVer = 20081121 _
                    Or iOldVer = 20081125 _
                        Or iOldVer = 20081128 Then
                ' Four recorded versions converge on 2008_2_20081129.
                PAfterCreate2008_2_20081129()
                iOldVer = 20081129
            End If
            If iOldVer = 20081129 Or iOldVer = 20081130 _
                Or iOldVer = 20081202 Or iOldVer = 20081203 Then
                ' 20081130, 20081202 and 20081203 also enter here.
                PAfterCreate2008_2_20081220()
                iOldVer = 20081220
            End If


            'V7.4组合会计
            If iOldVer = 20081220 Or iOldVer = 20081221 _
                Or iOldVer = 20081222 Then
                ' 20081221 and 20081222 share this step with 20081220.
                PAfterCreate2008_2_20081230()
                iOldVer = 20081230
            End If

            'V7.4组合会计
            If iOldVer = 20081230 Then
                ' The target 20081230 leads into the first 2009_1 step.
                PAfterCreate2009_1_20090112()
                iOldVer = 20090112
            End If
            If iOldVer = 20090112 Then
                PAfterCreate2009_1_20090115()
                iOldVer = 20090115
            End If

            'v7.5应收应付
            If iOldVer = 20090115 Or iOldVer = 20090118 Then
                ' 20090118 shares the first 2009_2 step with 20090115.
                PAfterCreate2009_2_20090202()
                iOldVer = 20090202
            End If

            If iOldVer = 20090202 Then
                PAfterCreate2009_2_20090210()
                iOldVer = 20090210
            End If

            If iOldVer = 20090210 Then
                PAfterCreate2009_2_20090220()
                iOldVer = 20090220
            End If
            If iOldVer = 20090210 Then
                PAfterCreate2009_2_20090220()
                iOldVer = 20090220
            End If
            'v7.6
            If iOldVer = 20090220 Then
                ' Two steps run here in order: the 2008_2_20081222 step, which is called nowhere
                ' else in this chain, and then 2009_2_20090226.
                PAfterCreate2008_2_20081222()
                PAfterCreate2009_2_20090226()
                iOldVer = 20090226
            End If
            '2009.0.2.09
            If iOldVer = 20090226 Then
                PAfterCreate2009_2_20090306()
                iOldVer = 20090306
            End If
            If iOldVer = 20090306 Or iOldVer = 20090307 Then
                ' 20090307 shares the 20090310 step with 20090306.
                PAfterCreate2009_2_20090310()
                iOldVer = 20090310
            End If

            '第一个成品
            If iOldVer = 20090310 Then
                ' Runs the 2009_2_20090309 step for any database at 20090310 and keeps the value
                ' at 20090310, so the next block also matches and runs 20090316.
                PAfterCreate2009_2_20090309()
                iOldVer = 20090310
            End If
            If iOldVer = 20090310 Then
                PAfterCreate2009_2_20090316()
                iOldVer = 20090316
            End If
            If iOldVer = 20090316 Then
                PAfterCreate2009_2_20090325()
                iOldVer = 20090325
            End If
            If iOldVer = 20090325 Then
                PAfterCreate2009_2_20090401()
                iOldVer = 20090401
            End If
            If iOldVer = 20090401 Then
                PAfterCreate2009_2_20090405()
                iOldVer = 20090405
            End If
            If iOldVer = 20090405 Then
                PAfterCreate2009_2_20090410()
                iOldVer = 20090410
            End If
            If iOldVer = 20090410 Then
                PAfterCreate2009_2_20090413()
                iOldVer = 20090413
            End If

            If iOldVer = 20090413 Or iOldVer = 20090415 Then
                ' 20090415 joins 20090413 on the first step named with 2009_4.
                PAfterCreate2009_4_20090420()
                iOldVer = 20090420
            End If

            If iOldVer = 20090420 Then
                PAfterCreate2009_5_20090501()
                iOldVer = 20090501
            End If

            If iOldVer = 20090501 Or iOldVer = 20090505 Then
                ' 20090505 shares the 20090510 step with 20090501.
                PAfterCreate2009_5_20090510()
                iOldVer = 20090510
            End If
            If iOldVer = 20090510 Then
                PAfterCreate2009_5_20090601()
                iOldVer = 20090601
            End If

            If iOldVer = 20090601 Then
                PAfterCreate2009_5_20090605()
                iOldVer = 20090605
            End If

            If iOldVer = 20090605 Then
                PAfterCreate2009_5_20090610()
                iOldVer = 20090610
            End If

            If iOldVer = 20090610 Then
                PAfterCreate2009_5_20090620()
                iOldVer = 20090620
            End If
            '0623
            If iOldVer = 20090620 Or iOldVer = 20090621 _
                Or iOldVer = 20090622 Then
                ' 20090620, 20090621 and 20090622 run this step; its target 20090623 is then
                ' matched by the next block.
                PAfterCreate2009_5_20090623()
                iOldVer = 20090623
            End If
            If iOldVer = 20090620 Or iOldVer = 20090622 Or iOldVer = 20090623 Then
                ' Traced: 20090620 runs the 20090623 step above, becomes 20090623, runs this step,
                ' and becomes 20090621. That value matches the next block, which runs its two
                ' steps. A database recorded at 20090623 enters here directly.
                PAfterCreate2009_5_20090621()
                iOldVer = 20090621
            End If
            '0701
            If iOldVer = 20090621 Or iOldVer = 20090622 Or iOldVer = 20090630 Or iOldVer = 20090705 Or iOldVer = 20090710 Or iOldVer = 20090711 Then
                ' Two steps run in order under one target; start values 20090630, 20090705,
                ' 20090710 and 20090711 enter here without the two blocks above.
                PAfterCreate2009_5_20090622()
                PAfterCreate2009_7_20090714()
                iOldVer = 20090714
            End If

            If iOldVer = 20090714 Then
                PAfterCreate2009_7_20090720()
                iOldVer = 20090720
            End If
            If iOldVer = 20090720 Then
                PAfterCreate2009_7_20090727()
                iOldVer = 20090727
            End If
            If iOldVer = 20090727 Then
                PAfterCreate2009_7_20090728()
                iOldVer = 20090728
            End If
            If iOldVer = 20090728 Or iOldVer = 20090729 Then
                PAfterCreate2009_7_20090730()
                iOldVer = 20090730
            End If
            If iOldVer = 20090730 Then
                PAfterCreate2009_7_20090731()
                iOldVer = 20090731
            End If

            If iOldVer = 20090731 Or iOldVer = 20090801 Or iOldVer = 20090802 Or iOldVer = 20090804 Then
                ' Four recorded versions converge on 2009_7_20090807.
                PAfterCreate2009_7_20090807()
                iOldVer = 20090807
            End If
            If iOldVer = 20090807 Then
                PAfterCreate2009_8_20090820()
                iOldVer = 20090820
            End If
            If iOldVer = 20090820 Then
                PAfterCreate2009_8_20090825()
                iOldVer = 20090825
            End If
            If iOldVer = 20090825 Then
                PAfterCreate2009_8_20090827()
                iOldVer = 20090827
            End If
            If iOldVer = 20090827 Then
                PAfterCreate2009_8_20090830()
                iOldVer = 20090830
            End If
            If iOldVer = 20090830 Then
                ' The first 2009_9 step follows the last 2009_8 target 20090830.
                PAfterCreate2009_9_20090911()
                iOldVer = 20090911
            End If
            If iOldVer = 20090911 Then
                ' Every database at 20090911 also runs the 2009_7_20090804 step here. The value is
                ' kept at 20090911, so the next block still matches and runs 2009_9_20090920.
                PAfterCreate2009_7_20090804()
                iOldVer = 20090911
            End If
            If iOldVer = 20090911 Then
                PAfterCreate2009_9_20090920()
                iOldVer = 20090920
            End If
            If iOldVer = 20090920 Then
                PAfterCreate2009_9_20090925()
                iOldVer = 20090925
            End If
            If iOldVer = 20090925 Then
                PAfterCreate2009_9_20090930()
                iOldVer = 20090930
            End If
            If iOldVer = 20090930 Or iOldVer = 20091010 Then
                ' 20091010 is accepted here even though the target is 20091005. A database at
                ' 20091010 runs this step and then continues through 20091006 onward.
                PAfterCreate2009_10_20091005()
                iOldVer = 20091005
            End If
            If iOldVer = 20091005 Then
                PAfterCreate2009_10_20091006()
                iOldVer = 20091006
            End If
            If iOldVer = 20091006 Then
                PAfterCreate2009_10_20091015()
                iOldVer = 20091015
            End If
            If iOldVer = 20091015 Then
                PAfterCreate2009_10_20091025()
                iOldVer = 20091025
            End If
            If iOldVer = 20091025 Then
                PAfterCreate2009_10_20091030()
                iOldVer = 20091030
            End If
            If iOldVer = 20091030 Then
                PAfterCreate2009_11_20091111()
                iOldVer = 20091111
            End If
            If iOldVer = 20091111 Then
                PAfterCreate2009_11_20091121()
                iOldVer = 20091121
            End If
            If iOldVer = 20091121 Then
                PAfterCreate2009_11_20091126()
                iOldVer = 20091126
            End If
            If iOldVer = 20091126 Or iOldVer = 20091127 Or iOldVer = 20091128 Then
                ' 20091127 and 20091128 join 20091126 on the 20091130 step.
                PAfterCreate2009_11_20091130()
                iOldVer = 20091130
            End If
            If iOldVer = 20091130 Then
                PAfterCreate2009_11_20091131()
                iOldVer = 20091131
            End If
            If iOldVer = 20091131 Then
                PAfterCreate2009_12_20091201()
                iOldVer = 20091201
            End If
            If iOldVer = 20091201 Or iOldVer = 20091202 Then
                ' 20091202 shares the 20091203 step with 20091201.
                PAfterCreate2009_12_20091203()
                iOldVer = 20091203
            End If
            If iOldVer = 20091203 Then
                PAfterCreate2009_12_20091204()
                iOldVer = 20091204
            End If
            If iOldVer = 20091204 Then
                PAfterCreate2009_12_20091205()
                iOldVer = 20091205
            End If
            If iOldVer = 20091205 Then
                PAfterCreate2009_12_20091206()
                iOldVer = 20091206
            End If
            If iOldVer = 20091206 Then
                PAfterCreate2009_12_20091207()
                iOldVer = 20091207
            End If
            '12月10的安装包
            If iOldVer = 20091207 Or iOldVer = 20091208 Then
                ' 20091208 shares the 20091211 step with 20091207.
                PAfterCreate2009_12_20091211()
                iOldVer = 20091211
            End If
            If iOldVer = 20091211 Then
                PAfterCreate2009_12_20091221()
                iOldVer = 20091221
            End If
            If iOldVer = 20091221 Then
                PAfterCreate2009_12_20091230()
                iOldVer = 20091230
            End If
            If iOldVer = 20091230 Then
                PAfterCreate2009_12_20091231()
                iOldVer = 20091231
            End If
            If iOldVer = 20091231 Then
                PAfterCreate2010_1_20100105()
                iOldVer = 20100105
            End If
            If iOldVer = 20100105 Then
                PAfterCreate2010_1_20100111()
                iOldVer = 20100111
            End If
            If iOldVer = 20100111 Then
                ' Two steps run here in order, and both finish under the single target 20100125.
                PAfterCreate2010_1_20100112()
                '2010-01-25 不讲，继续版本号相同
                PAfterCreate2010_1_20100125()
                iOldVer = 20100125
            End If
            '7.9.3 本身存在跳号，跳回20100125 这个环境非常多不出了
            If iOldVer = 20100125 Then
                ' No step runs; 20100125 is renumbered to 20100126 so the 20100128 step matches
                ' next.
                iOldVer = 20100126
            End If
            If iOldVer = 20100126 Then
                PAfterCreate2010_1_20100128()
                iOldVer = 20100128
            End If
            If iOldVer = 20100128 Then
                PAfterCreate2010_2_20100203()
                iOldVer = 20100203
            End If
            If iOldVer = 20100203 Then
                ' No step runs between 20100203 and 20100206; the renumbering only lets the
                ' 20100220 step match.
                iOldVer = 20100206
            End If
            If iOldVer = 20100206 Then
                PAfterCreate2010_2_20100220()
                iOldVer = 20100220
            End If
            If iOldVer = 20100220 Or iOldVer = 20100225 Then
                ' 20100225 shares the first 2010_3 step with 20100220.
                PAfterCreate2010_3_20100301()
                iOldVer = 20100301
            End If
            If iOldVer = 20100301 Or iOldVer = 20100310 Then
                ' 20100310 shares the 20100320 step with 20100301.
                PAfterCreate2010_3_20100320()
                iOldVer = 20100320
            End If

            If iOldVer = 20100320 Then
                ' The first 2010_4 step follows 20100320.
                PAfterCreate2010_4_20100401()
                iOldVer = 20100401
            End If
            If iOldVer = 20100401 Then
                PAfterCreate2010_4_20100402()
                iOldVer = 20100402
            End If
            If iOldVer = 20100402 Then
                PAfterCreate2010_4_20100405()
                iOldVer = 20100405
            End If
            If iOldVer = 20100405 Then
                PAfterCreate2010_4_20100410()
                iOldVer = 20100410
            End If

            If iOldVer = 20100410 Then
                PAfterCreate2010_4_20100420()
                iOldVer = 20100420
            End If

            If iOldVer = 20100420 Then
                PAfterCreate2010_4_20100428()
                iOldVer = 20100428
            End If

            If iOldVer = 20100428 Then
                PAfterCreate2010_4_20100429()
                iOldVer = 20100429
            End If

            If iOldVer = 20100429 Then
                PAfterCreate2010_4_20100430()
                iOldVer = 20100430
            End If


            If iOldVer = 20100430 Then
                PAfterCreate2010_4_20100503()
                iOldVer = 20100503
            End If

            If iOldVer = 20100503 Then
                PAfterCreate2010_4_20100510()
                iOldVer = 20100510
            End If

            If iOldVer = 20100510 Then
                PAfterCreate2010_5_20100515()
                iOldVer = 20100515
            End If
            If iOldVer = 20100515 Or iOldVer = 20100517 Then
                ' 20100517 shares the 20100520 step with 20100515.
                PAfterCreate2010_5_20100520()
                iOldVer = 20100520
            End If
            If iOldVer = 20100520 Then
                PAfterCreate2010_5_20100530()
                iOldVer = 20100530
            End If
            If iOldVer = 20100530 Then
                ' No step runs between 20100530 and 20100531; the value only moves on so the
                ' 2010_6 step matches.
                iOldVer = 20100531
            End If

            If iOldVer = 20100531 Then
                PAfterCreate2010_6_20100610()
                iOldVer = 20100610
            End If

            If iOldVer = 20100610 Or iOldVer = 20100615 Then
                PAfterCreate2010_6_20100620()
                iOldVer = 20100620
            End If
            If iOldVer = 20100620 Or iOldVer = 20100628 Then
                ' No step runs for 20100620 or 20100628; both are moved to 20100710, which the
                ' next block tests together with 20100713.
                iOldVer = 20100710
            End If
            If iOldVer = 20100710 Or iOldVer = 20100713 Then
                PAfterCreate2010_7_20100720()
                iOldVer = 20100720
            End If

            If iOldVer = 20100720 Then
                PAfterCreate2010_7_20100730()
                iOldVer = 20100730
            End If
            If iOldVer = 20100730 Then
                PAfterCreate2010_8_20100810()
                iOldVer = 20100810
            End If
            If iOldVer = 20100810 Then
                PAfterCreate2010_8_20100826()
                iOldVer = 20100826
            End If

            If iOldVer = 20100826 Then
                PAfterCreate2010_9_20100901()
                iOldVer = 20100901
            End If
            If iOldVer = 20100901 Then
                PAfterCreate2010_9_20100910()
                iOldVer = 20100910
            End If
            If iOldVer = 20100910 Then
                PAfterCreate2010_9_20100915()
                iOldVer = 20100915
            End If
            If iOldVer = 20100915 Then
                ' No step runs; 20100915 becomes 20100920 so the 20100925 step matches next.
                iOldVer = 20100920
            End If
            If iOldVer = 20100920 Then
                PAfterCreate2010_9_20100925()
                iOldVer = 20100925
            End If
            If iOldVer = 20100925 Then
                PAfterCreate2010_9_20100930()
                iOldVer = 20100930
            End If
            If iOldVer = 20100930 Then
                ' The target of the 20100930 step is a 2010_11 version; the chain goes straight
                ' from 20100930 to 20101102.
                PAfterCreate2010_11_20101102()
                iOldVer = 20101102
            End If
            If iOldVer = 20101102 Then
                PAfterCreate2010_11_20101110()

                iOldVer = 20101110
            End If

            If iOldVer = 20101110 Then
                PAfterCreate2010_11_20101115()
                iOldVer = 20101115
            End If

            If iOldVer = 20101115 Then
                PAfterCreate2010_11_20101120()
                iOldVer = 20101120
            End If
            If iOldVer = 20101120 Then
                PAfterCreate2010_11_20101125()
                iOldVer = 20101125
            End If
            If iOldVer = 20101125 Then
                PAfterCreate2010_11_20101201()
                iOldVer = 20101201
            End If
            If iOldVer = 20101201 Then
                PAfterCreate2010_12_20101210()
                iOldVer = 20101210
            End If

            If iOldVer = 20101210 Then
                PAfterCreate2010_12_20101215()
                iOldVer = 20101215
            End If
            If iOldVer = 20101215 Then
                PAfterCreate2010_12_20101220()
                iOldVer = 20101220
            End If
            If iOldVer = 20101220 Then
                ' The first step named with 2011_01 follows the last 2010_12 target 20101220.
                PAfterCreate2011_01_20110105()
                iOldVer = 20110105
            End If
            If iOldVer = 20110105 Then
                PAfterCreate2011_01_20110110()
                iOldVer = 20110110
            End If
            If iOldVer = 20110110 Then
                PAfterCreate2011_01_20110115()
                iOldVer = 20110115
            End If
            If iOldVer = 20110115 Then
                PAfterCreate2011_01_20110120()
                iOldVer = 20110120
            End If
            If iOldVer = 20110120 Then
                PAfterCreate2011_01_20110125()
                iOldVer = 20110125
            End If
            If iOldVer = 20110125 Then
                PAfterCreate2011_02_20110204()
                iOldVer = 20110204
            End If
            '2011-02-18
            If iOldVer = 20110204 Then
                PAfterCreate2011_03_20110301()
                iOldVer = 20110301
            End If
            If iOldVer = 20110301 Or iOldVer = 201100301 Then
                ' Either listed value runs the 20110315 step.
                PAfterCreate2011_03_20110315()
                iOldVer = 20110315
            End If
            '2011-03-15
            If iOldVer = 20110315 Then
                ' This is the last block, and 20110316 is the final version the chain reaches. A
                ' step appended after it has to test 20110316 to keep the cascade unbroken.
                PAfterCreate2011_03_20110316()
                iOldVer = 20110316
            End If
            ' The version text is written from sNewVer, not from iOldVer, whichever blocks ran.
            ' Each single quote is doubled so the text stays one SQL literal; for example, 7.5'a
            ' is written as '7.5''a'. The row is keyed by JID 41010 in TSystempara.
            PRunTransCmd(" Update TSystempara set JParaText = '" & Replace(sNewVer, "'", "''") & "' Where JID = 41010")
            ' The commit is reached only after every matched step and the version write have
            ' returned without throwing; any exception before this point skips it and goes to the
            ' Catch.
            objTrans.Commit()
        Catch ex As Exception
            ' The failure code -25020 is stored in the field iDBID as well as returned.
            iDBID = -25020
            PUpgradeDatabase = iDBID
            ' ex.ToString carries the exception type, message and stack trace, not only the
            ' message.
            sErrorMsg = ex.ToString
            ' The rollback sits in its own Try with an empty Catch, so an error raised while
            ' rolling back cannot replace the original exception text already placed in sErrorMsg.
            Try
                objTrans.Rollback()
            Catch
            End Try
        Finally
            ' Runs after a commit, after a rollback attempt, and after a failure to open, so the
            ' shared connection is closed whichever way the method ends.
            objConnection.Close()
        End Try

    End Function
#End Region

End Class
