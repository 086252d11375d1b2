''' <summary>
''' Constants and module-level variables shared by the whole client: registry value names,
''' connection settings, exception-drive lists, log and list record layouts, and thread flags and
''' mutexes. Public module members are reachable without qualification, so frmInit reads and writes
''' IP, Port, ReqIntvl and the AddCnt/AddLetter and DelCnt/DelLetter pairs directly. Those
''' count/array pairs are indexed from 1 by the shown code, so each array needs at least count + 1
''' elements. Apart from constants and the three mutexes, nothing here is initialised, so values
''' start as Nothing, 0 or False.
''' </summary>
Module DataArea
    Public Const Title = "susWatcher"
    ''' <summary>
    ''' MsgW2 ends with an opening parenthesis and MsgW3 starts with the closing one, so a drive
    ''' letter placed between them completes one message; editing only one of them unbalances it.
    ''' </summary>
    Public Const MsgW2 = "ドライブ("
    Public Const MsgW3 = ")のリムーバブル装置は使用を許可されていないので停止しました。"

    'Registoryへの書き込み用文字列
    Public Const RegKey As String = "Software\SuspiciousUSBShutout\Client"

    Public Const EndRequest As String = "EndRequest"
    Public Const RegUrgency As String = "Urgency"

    Public Const RegClientParam As String = "ClientParameter"
    Public RegWk As String
    Public RegPath As String

    Public Const RegWatchFirst = "WatchFirst"
    Public Const RegWatchIntvl = "WatchIntvl"
    Public Const RegSendIntvl = "SendIntvl"
    Public Const RegWatchMethod = "WatchMethod"
    Public ClientParam As String

    Public Const RegMode As String = "Mode"
    Public Const RegIP As String = "IPAddress"
    Public Const RegPort As String = "PortNo"
    Public Const RegReqIntvl = "ReqIntvl"
    Public ApPath As String

    Public IP As String
    ''' <summary>
    ''' Port keeps the text exactly as typed, and frmInit parses it only for its range check; the
    ''' shown form never sets PortNo, so the two can differ.
    ''' </summary>
    Public Port As String
    Public PortNo As Integer
    ''' <summary>
    ''' Written back by frmInit on both the save and the close-without-save paths but never edited
    ''' there, so its current value passes through unchanged, 0 if it was never set.
    ''' </summary>
    Public ReqIntvl As Integer

    'WatchTable(Work Region)へ書き込み用レコード定義
    Public Structure LogFmt_STR
        ''' <summary>
        ''' One log record; LogFmt, LogFmtTbl, LogDSFmt, LogDSSFmt and SendArray all share this
        ''' layout, so a field added here changes every one of them.
        ''' </summary>
        Dim JobId As String     '(1:書込(ﾑﾊﾟﾀｰ)  対象
        Dim wDate As DateTime   '書込日(ﾑﾊﾟﾀｰ)  対象
        Dim UserName As String
        Dim MachineName As String
    End Structure
    Public LogFmt As LogFmt_STR
    'WatchTable(Save Region)へ書き込み用レコード定義
    Public LogFmtTbl() As LogFmt_STR
    Public LogWk() As String

    Public LogDSFmt As LogFmt_STR
    Public LogDSSFmt As LogFmt_STR

    'Execute Program Name
    Public ExeString As String
    'Watch Information
    Public WkNow As DateTime
    Public WatchFlag As Boolean
    Public SendResult As Boolean
    Public Sub1EndFlag As Boolean
    Public Sub1LoopCnt As Integer
    Public MsgTbl() As String
    Public MsgCnt As Integer
    Public AddCnt As Integer
    ''' <summary>
    ''' Filled from index 1 to AddCnt; frmInit stores element i under RegAddLetter &amp; i, so
    ''' AddCnt = 2 gives AddLetter1 and AddLetter2, and element 0 is never written.
    ''' </summary>
    Public AddLetter() As String

    Public DelCnt As Integer
    ''' <summary>
    ''' Same 1-based scheme as AddLetter, stored as DelLetter1, DelLetter2 and so on.
    ''' </summary>
    Public DelLetter() As String

    Public Const RegAddCnt As String = "AddCnt"
    Public Const RegAddLetter As String = "AddLetter"

    Public Const RegDelCnt As String = "DelCnt"
    Public Const RegDelLetter As String = "DelLetter"

    Public DriveCnt As Integer
    Public DriveKind() As Integer
    Public DriveLetter() As String
    Public SerNo() As String
    Public DriveSensorPath As String
    Public DRExistFlag As Boolean

    '(Share Resource)Error Time Interval Information
    Public StabIntvl As Integer
    Public StabLoopCnt As Integer
    Public Configwk As String
    Public Urgency As String
    Public UrgencyV As String
    Public EndIntvl As Integer
    Public KickLoop As Integer
    Public DSSLoopCnt As Integer
    Public DSSEndFlag As Boolean
    '(Server/Sub1)Thread End Flag
    Public Sub1Path As String
    ''' <summary>
    ''' Each mutex is created unnamed and not initially owned, so it coordinates only threads inside
    ''' this process.
    ''' </summary>
    Public ServerMtx As New System.Threading.Mutex
    Public TBLMtx As New System.Threading.Mutex
    Public MsgMtx As New System.Threading.Mutex

    Public EndFlag As Boolean   'END Flag(True:ALL END)
    '(To)WatchWatcher
    Public ProceedFlag As Boolean   'WatchWatcher Working Result Flag
    Public WkFlag As Boolean
    '(to)server
    Public SendErrFlag As Boolean
    'Log Communicate Information
    Public UserName As String
    Public MachineName As String
    Public TargetFileName As String     'Target File(CurrentDir)
    Public TargetFilePath As String     'Target File(FullPath)
    Public TargetDirectory As String    'Target Directory
    Public WorkFilePath As String       'Save Path
    'ListInfo File Full Path
    Public ListInfoFilePath As String
    '(Share Resorce)Server Information
    Public SaveData As String
    'WokingDirectory info
    Public ReceiveData As String        '(via Pipe from server))
    Public ListTbl() As ListFmt_STR
    Public SaveDatawk() As String
    'List info
    Public Listwk() As String
    Public ListWkCnt As Integer

    'List File(To Server) code
    Public ListCnt As Integer
    Public ListLoadFlag As Boolean

    'For RegistStart running Check
    Public Const RegRunFirstY As String = "WatchPMAX"
    ''' <summary>
    ''' The stored names differ from the constant names (RegRunFirstY is saved as WatchPMAX), so
    ''' editing these strings stops values already stored under the old names from being found.
    ''' </summary>
    Public Const RegRunFirstM As String = "WatchPMIN"
    Public Const RegRunFirstD As String = "WatchPCUR"
    Public Const RegRegFlag As String = "WatchCount"
    Public InstallY As Integer
    Public InstallM As Integer
    Public InstallD As Integer
    Public RegFlag As Boolean

    'ListInfo(To Server) Definition
    Structure ListFmt_STR
        Dim Sno As String    'Serial Number
        Dim Owner As String    'Computer Owner
        Dim Uname As String    '(Computer)UserName
        Dim Mname As String    '(Computer)MachineName
    End Structure
End Module
