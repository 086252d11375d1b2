''' <summary>
''' Holds the process-wide state for the cleanup program: registry key and value names, database
''' location strings, timer settings, and record structures, each with its own table, count and work
''' variable. Main in the cleanup module fills ApPath, DBPath, DBFullPath and DBName before any
''' database call. It also rereads TimerTime, TimerDay and TimerMonth from the registry on every
''' pass. These values are therefore valid only after Main has set them.
''' </summary>
Module ServerData
    Public Title1 As String
    Public Const Ext As String = "sus"
    Public ApPath As String
    Public DBPath As String
    Public DBFullPath As String
    Public DBName As String
    ''' <summary>
    ''' Registry path from which the cleanup loop reads its timer settings and the
    ''' CleanUpEndRequerst and CleanUpworking values.
    ''' </summary>
    Public Const RegKey As String = "Software\SuspiciousUSBShutout\Server"
    Public Const RegIP As String = "IPAddress"
    Public Const RegPort As String = "PortNo"
    Public Const regMode As String = "Mode"
    Public RegWk As String
    Public PortNo As String
    Public Mode As String
    Public AccessInfoTbl() As AccessInfo_Str
    Public AccessInfoTblCount As Integer
    Public AccessInfoWk As AccessInfo_Str   'ｱｸｾｽ情報テーブル
    Public SectionInfoTbl() As SectionInfo_STR
    Public SectionInfoCnt As Integer
    Public SectionInfoWk As SectionInfo_STR   '課情報テーブル
    Public UserInfoTbl() As UserInfo_STR
    Public UserInfoCnt As Integer
    Public UserInfowk As UserInfo_STR
    Public MachineInfoTbl() As MachineInfo_STR
    Public MachineInfoCnt As Integer
    Public MachineInfowk As MachineInfo_STR
    Public ListInfoTbl() As ListFmt_STR
    Public ListInfoCnt As Integer
    Public ListInfoWk As ListFmt_STR
    Public Structure SectionInfo_STR
        Dim SectionID As Integer
        Dim SectionName As String
        Dim ParentSectionID As Integer
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String
    End Structure
    Public Structure UserInfo_STR
        Dim UserID As Integer
        Dim UserName As String
        Dim SectionCode As Integer
        Dim UserRealName As String
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String
    End Structure
    Public Structure MachineInfo_STR
        Dim MachineID As Integer
        Dim MachineName As String
        Dim SectionCode As Integer
        Dim MachineRealName As String
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String
    End Structure
    Public Structure AccessInfo_Str
        Dim JobId As String
        Dim wDate As DateTime
        Dim UserName As String
        Dim MachineName As String
        Dim IR1 As Integer
        Dim IR2 As Integer
        Dim BR As Boolean
        Dim DR As DateTime
        Dim SR1 As String
        Dim SR2 As String
        Dim TargetSection As String
    End Structure
    Public Structure ListFmt_STR
        Dim Tno As Integer
        Dim Sno As String
        Dim Owner As String
        Dim Uname As String
        Dim Mname As String
        Dim IR As Integer
        Dim BR As Boolean
        Dim SR As String
    End Structure
    ''' <summary>
    ''' TimerTime is compared with Now.Hour (0 to 23), and TimerDay with the day of week plus one (1
    ''' for Sunday to 7 for Saturday, or 0 for every day). TimerMonth is the number of months of
    ''' AccessInfo rows that are kept.
    ''' </summary>
    Public TimerTime As Integer
    Public TimerDay As Integer
    Public TimerMonth As Integer
    Public Const RegTimerTime = "RegTimerTime"
    Public Const RegTimerDay = "RegTimerDay"
    Public Const RegTimerMonth = "RegTimerMonth"
End Module
