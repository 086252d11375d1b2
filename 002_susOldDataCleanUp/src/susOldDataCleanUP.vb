' Runs as a single-instance background loop that deletes AccessInfo rows older than a set number
' of months from the Jet database and then compacts the file, once per scheduled hour. Every ten
' minutes it reads the stop flag and timer settings from the registry and builds a date filter.
' When the day and hour match, it opens, counts, deletes, closes and compacts, in that order.
' CleanUpworking is set to 1 around that work, and a failed database call ends the process.
Imports System.IO

Module susOldDataCleanUP
    Sub main()
        ' UBound of the process array is nonzero when another copy with the same name is running,
        ' and the If treats that as True, so this copy exits. When this is the only copy, UBound
        ' is 0.
        If UBound(MonoProcess.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) Then
            End
        End If

        ApPath = Application.StartupPath
        DBPath = (Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)) & "\SuspiciousUSBShutout"
        DBFullPath = DBPath & "\" & "susDatabase.sus"
        DBName = "susDatabase"

        Dim DBLastUpdateStrWhere As String
        Dim OldDone As Boolean = False
        Dim wkcnt As Integer
        Dim AccessInfoCount As Integer
        Dim wkDate As Date
        Do
            '--------終了要求------
            If GetReg(RegKey, "CleanUpEndRequerst") = "1" Then
                SetReg(RegKey, "CleanUpEndRequerst", "0")
                End
            End If
            RegWk = GetReg(RegKey, RegTimerTime)
            If RegWk <> "" Then
                TimerTime = Integer.Parse(RegWk)
            Else
                TimerTime = 3
            End If
            RegWk = GetReg(RegKey, RegTimerDay)
            If RegWk <> "" Then
                TimerDay = Integer.Parse(RegWk)
            Else
                TimerDay = 2
            End If
            RegWk = GetReg(RegKey, RegTimerMonth)
            If RegWk <> "" Then
                TimerMonth = Integer.Parse(RegWk)
            Else
                TimerMonth = 12
            End If

            ' With the default TimerMonth of 12, rows whose dbDateTime is earlier than this moment
            ' one year ago are selected.
            wkDate = Now.AddMonths(-TimerMonth)
            DBLastUpdateStrWhere = "dbDateTime < #" & Format(wkDate, "") & "#"

            ' Now.DayOfWeek is 0 for Sunday, so the default TimerDay of 2 means Monday, and a
            ' TimerDay of 0 runs every day.
            If TimerDay = 0 Or TimerDay = Now.DayOfWeek + 1 Then
                If Now.Hour = TimerTime Then    '時間指定
                    ' OldDone limits the cleanup to one run per matching hour, because the
                    ' ten-minute sleep revisits the same hour about six times. It is cleared once
                    ' the hour or the day no longer matches.
                    If OldDone = False Then
                        '------古いデータ削除
                        '対象年月データを取込む
                        If DBPath <> "" Then
                            '------終了要求------
                            If GetReg(RegKey, "CleanUpEndRequerst") = "1" Then
                                SetReg(RegKey, "CleanUpEndRequerst", "0")
                                End
                            End If
                            SetReg(RegKey, "CleanUpworking", "1")
                            If DBFunctionSUSR.DBOpen(DBFunctionSUSR.cn1, DBName, DBPath, "1") = False Then
                                End
                            End If
                            If DBFunctionSUSR.RecordCountGet(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, DBPath, "AccessInfo", DBLastUpdateStrWhere, AccessInfoCount, "2") = False Then
                                End
                            End If
                            If AccessInfoCount > 0 Then
                                '対象年月のデータが全行をデータベースから削除
                                If DBFunctionSUSR.RecordDelete(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, DBPath, "AccessInfo", DBLastUpdateStrWhere, "3") = False Then
                                    End
                                End If
                                If DBFunctionSUSR.RecordCountGet(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, DBPath, "AccessInfo", DBLastUpdateStrWhere, AccessInfoCount, "4") = False Then
                                    End
                                End If
                                ' If rows still match after the first delete, the delete is issued
                                ' again once per remaining counted row.
                                If AccessInfoCount > 0 Then
                                    For wkcnt = 1 To AccessInfoCount
                                        If DBFunctionSUSR.RecordDelete(DBFunctionSUSR.cn1, DBFunctionSUSR.cmd1, DBFunctionSUSR.dr1, DBPath, "AccessInfo", DBLastUpdateStrWhere, "5") = False Then
                                            End
                                        End If
                                    Next
                                End If
                            End If
                            ' The connection is closed before CompactDB, which works on the
                            ' database file directly.
                            If DBFunctionSUSR.DBClose(DBFunctionSUSR.cn1, "6") = False Then
                                End
                            End If
                            CompactDB("6")  '6:削除コード
                            SetReg(RegKey, "CleanUpworking", "0")
                        End If
                        OldDone = True
                    End If
                Else
                    OldDone = False
                End If
            Else
                OldDone = False
            End If
            Threading.Thread.Sleep(600000)
        Loop
    End Sub

    Private Function CompactDB(Sno As String) As Boolean   'DBを縮小処理
        Dim Jt As JRO.JetEngine
        Jt = New JRO.JetEngineClass
        ' The result is set to True here and never changed, and the empty Catch discards any error
        ' from deleting, compacting or copying.
        CompactDB = True
        Dim DPath, DPath2 As String
        Dim OleDBString1, OleDBString2 As String
        Try
            DPath = DBPath & "\" & "susDatabase.sus"
            DPath2 = DBPath & "\" & "Compact_susDatabase.sus"
            OleDBString1 = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='DB_PASSWORD_PLACEHOLDER';Data Source=" & DPath
            OleDBString2 = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='DB_PASSWORD_PLACEHOLDER';Data Source=" & DPath2
            ' Any leftover compacted file is removed first. The database is then compacted into
            ' it, copied over the original with overwrite, and the copy is deleted.
            File.Delete(DPath2)
            Jt.CompactDatabase(OleDBString1, OleDBString2)
            File.Copy(DPath2, DPath, True)
            File.Delete(DPath2)
        Catch
        End Try
    End Function

End Module
