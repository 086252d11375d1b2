' Declares the shared state for the USB watcher: registry key and value names, values read from
' them, server list and receive buffers, drive tables, log records and mutexes. Module members are
' shared, so every thread reads and writes one copy. Option Strict Off permits implicit narrowing
' conversions in this file.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Threading
Imports System.Management
Module DataArea

    Public Const Title As String = "susWatcher"

	'通知メッセージ
	Public Const MsgW2 As String = "ドライブ("
	''' <summary>
	''' MsgW2 ends with an opening parenthesis and MsgW3 starts with the closing one, so a drive
	''' name placed between them completes the notice.
	''' </summary>
	Public Const MsgW3 As String = ")のリムーバブル装置は使用を許可されていないので停止しました。"

    'レジストリデータ（全体）
    Public Const RegKey As String = "Software\SuspiciousUSBShutout\Client"
    Public Const EndRequest As String = "EndRequest" ' PGM終了要求
    Public Const RegUrgency As String = "Urgency"   '緊急状態:有のばあい値を保持
    Public Const RegClientParam As String = "ClientParameter" 'Clientパラメータ

    '通信データ格納・レジストリ問合せ用ワーク
    Public RegWk As String ' この一般データで汎用操作

    ' ClientParameterレジストリバックアップ用
    Public RegPath As String

    'レジストリデータ（サーバー）
    Public Const RegWatchFirst As String = "WatchFirst" ' ごく初期で先行してパラメータのリフレッシュを
    Public Const RegWatchIntvl As String = "WatchIntvl"
    Public Const RegSendIntvl As String = "SendIntvl"
    Public Const RegWatchMethod As String = "WatchMethod"
    Public ClientParam As String ' Clientパラメータ保存用
	
	'レジストリデータ（IPAddress）
	Public Const RegMode As String = "Mode"
    Public Const RegIP As String = "IPAddress"
    Public Const RegPort As String = "PortNo"
    Public IP As String ' IPAddress入手用
    Public Port As String ' Port入手用
    ''' <summary>
    ''' Port is the text form and PortNo the Integer form. With Option Strict Off, assigning
    ''' non-numeric text to the Integer throws at run time.
    ''' </summary>
    Public PortNo As Integer

    'レジストリデータ(テーブル登録/初回/件数)
    Public Const RegRunFirstY As String = "WatchPMAX"
    Public Const RegRunFirstM As String = "WatchPMIN"
    Public Const RegRunFirstD As String = "WatchPCUR"
    Public Const RegRegFlag As String = "WatchCount"
    Public InstallY As Integer ' 登録日年
    Public InstallM As Integer ' 登録月
    Public InstallD As Integer ' 登録日
    Public RegFlag As Boolean ' 登録要否フラグ（要ならTrue）

    'WatchList用テーブル
    Structure ListFmt_STR  ' Serverに登録するテーブル定義
        Dim Sno As String ' Serial番号
        Dim Owner As String ' 持ち主
        Dim Uname As String ' ユーザー名
        Dim Mname As String ' PC名
    End Structure
    ''' <summary>
    ''' ListTbl is Nothing until resized. ListCnt, not the array bound, gives the number of records
    ''' in use.
    ''' </summary>
    Public ListTbl() As ListFmt_STR
    Public ListCnt As Integer ' ListTblのレコード数カウント
    Public ListLoadFlag As Boolean

    '通信テーブルLOAD用(DB2形式)
    Public ReceiveData As String ' 通信結果取得
    Public SaveData As String ' 受信データ待避用
    Public SaveDatawk() As String ' 上記のワーク
    Public Listwk() As String  ' 受信データ展開先
    Public ListWkCnt As Integer ' 受信レコード数（ListWkの件数）
    Public EndFlag As Boolean  ' 終了要求時True

    '通信チェック・再送用
    Public ProceedFlag As Boolean   'Trueの場合前回送信結果確認中を示す（=再送タイミング）
	Public WkFlag As Boolean ' ServerData忘失時の当該Flag。True開始。False:発生中
    Public SendErrFlag As Boolean ' 送信失敗でTrue。次の送信にて強制通信

    ' USB監視用データ定義
	Public UserName As String ' ログイン中ユーザー
	Public MachineName As String ' マシン名
    Public TargetFileName As String  ' 対象FILE名
    Public TargetFilePath As String ' 上記FILE名（フルパス付き）

    ' 使用ディレクトリ名フルパス
    Public TargetDirectory As String ' PGM置き場
    Public WorkFilePath As String   ' workディレクトリ
    Public ListInfoFilePath As String   ' 通信チェックワーク用FILEがあるディレクトリ
	
	'レジストリデータ（サーバー）
	Public Const RegReqIntvl As String = "ReqIntvl"
    Public ReqIntvl As Integer
    Public ApPath As String
    Public Urgency As String
    Public UrgencyV As String

    'ワークフィールド
    Public StabIntvl As Integer
    Public StabLoopCnt As Integer
    Public Configwk As String
    Public EndIntvl As Integer
    Public KickLoop As Integer
    Public DSSLoopCnt As Integer
    Public DSSEndFlag As Boolean
    Public DriveSensorPath As String
    Public DRExistFlag As Boolean

    Public Sub1Path As String

    '---- ログ出力定義項目
    Structure LogFmt_STR
        Dim JobId As String
        Dim wDate As DateTime
        Dim UserName As String
        Dim MachineName As String

    End Structure

    Public LogFmt As LogFmt_STR
    Public LogFmtTbl() As LogFmt_STR ' ログ連続登録用テーブル
    Public LogWk() As String

    'ログ出力用
    Public LogDSFmt As LogFmt_STR
    Public LogDSSFmt As LogFmt_STR
    Public ExeString As String

    'wkフィールド
    Public WkNow As Date
	Public WatchFlag As Boolean
    Public SendResult As Boolean
	
	' sus1.vb用
	Public Sub1EndFlag As Boolean
	Public Sub1LoopCnt As Integer

	'----------------メッセージ表示用
	Public MsgTbl() As String ' メッセージ持ち出しテーブル
	Public MsgCnt As Integer ' メッセージ件数(0が先頭)
    ''' <summary>
    ''' Each New Mutex is unnamed and not initially owned, so it excludes only threads of this
    ''' process. The thread that waits on it must release it, or other threads block.
    ''' </summary>
    Public ServerMtx As Mutex = New Mutex
    Public TBLMtx As Mutex = New Mutex ' Listテーブル排他用
	Public MsgMtx As Mutex = New Mutex ' メッセージテーブル排他
	'-----------------------------------------

    'Add/Del drive用
    Public AddCnt As Integer
    Public AddLetter() As String
    Public DelCnt As Integer
    Public DelLetter() As String
	Public Const RegAddCnt As String = "AddCnt"
	Public Const RegAddLetter As String = "AddLetter"
	Public Const RegDelCnt As String = "DelCnt"
	Public Const RegDelLetter As String = "DelLetter"
	
    ''' <summary>
    ''' DriveCnt is the only count declared beside DriveKind, DriveLetter and SerNo, each of which
    ''' stays Nothing until resized.
    ''' </summary>
    Public DriveCnt As Integer
    Public DriveKind() As Integer ' DeviceType
    Public DriveLetter() As String ' Drive名
    Public SerNo() As String ' SerialNumber

End Module
