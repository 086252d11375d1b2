''' <summary>
''' Holds the program's shared state as public module members: registry key and value-name
''' constants, message text, and fields that any code can read and write. Methods pass data to each
''' other through these fields instead of parameters. The form in this program sets and clears
''' EndRequest under RegKey and deletes the Mode, IPAddress and PortNo values there.
''' </summary>
Module DataArea
    Public Const Title As String = "susWatcher"
    ''' <summary>
    ''' MsgW2 and MsgW3 are the text that goes before and after a drive letter to form one message.
    ''' </summary>
    Public Const MsgW2 As String = "ドライブ("
    Public Const MsgW3 As String = ")のリムーバブル装置は使用を許可されていないので停止しました。"

    ''' <summary>
    ''' Relative registry path that the form passes to SetReg, GetReg and DeleteReg as the key
    ''' holding the end-request flags and connection values.
    ''' </summary>
    Public Const RegKey As String = "Software\SuspiciousUSBShutout\Client" 'Modify 2014/12/24
    ''' <summary>
    ''' The form writes "1" to this value to request an end, and it keeps waiting while either flag
    ''' still reads "1".
    ''' </summary>
    Public Const EndRequest As String = "EndRequest"

    Public Const RegUrgency As String = "Urgency"
    Public RegWk As String
    Public RegPath As String

    Public Const RegClientParam As String = "ClientParameter"
    Public Const RegWatchFirst As String = "WatchFirst"
    Public Const RegWatchIntvl As String = "WatchIntvl"
    Public Const RegSendIntvl As String = "SendIntvl"
    Public Const RegWatchMethod As String = "WatchMethod"
    Public ClientParam As String

    Public Const RegMode As String = "Mode"
    Public Const RegIP As String = "IPAddress"
    Public Const RegPort As String = "PortNo"
    Public IP As String
    Public Port As String
    Public PortNo As Integer

    ''' <summary>
    ''' These value names differ from the names of the constants that hold them. Stored data is
    ''' found by the string, so the strings must stay as they are.
    ''' </summary>
    Public Const RegRunFirstY As String = "WatchPMAX"
    Public Const RegRunFirstM As String = "WatchPMIN"
    Public Const RegRunFirstD As String = "WatchPCUR"
    Public Const RegRegFlag As String = "WatchCount"

    Public InstallY As Integer
    Public InstallM As Integer
    Public InstallD As Integer
    Public RegFlag As Boolean

    Public Structure ListFmt_STR
        Dim Sno As String
        '''''''''Add 2011/01/25
        Dim Owner As String '最初にログオフ時のシリアルNoが入っていた人
        '''''''''Add End
        Dim Uname As String
        Dim Mname As String
    End Structure

    ''' <summary>
    ''' The language does not tie ListCnt to the length of ListTbl, so code that resizes the array
    ''' has to update the count as well.
    ''' </summary>
    Public ListTbl() As ListFmt_STR
    Public ListCnt As Integer
    Public ListLoadFlag As Boolean

    Public ReceiveData As String
    Public SaveData As String
    Public SaveDatawk() As String
    Public Listwk() As String
    Public ListWkCnt As Integer
    Public EndFlag As Boolean
    Public ProceedFlag As Boolean
    Public WkFlag As Boolean
    Public SendErrFlag As Boolean

    Public UserName As String
    Public MachineName As String
    Public TargetFileName As String
    Public TargetFilePath As String
    Public TargetDirectory As String
    Public WorkFilePath As String
    Public ListInfoFilePath As String

    Public Const RegReqIntvl As String = "ReqIntvl"
    Public ReqIntvl As Integer

    Public ApPath As String
    Public Urgency As String
    Public UrgencyV As String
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

    ''' <summary>
    ''' Each mutex is unnamed, so it exists only in this process, and none is owned when the module
    ''' first loads.
    ''' </summary>
    Public ServerMtx As New System.Threading.Mutex()
    Public TBLMtx As New System.Threading.Mutex
    Public MsgMtx As New System.Threading.Mutex

    Public Structure LogFmt_STR
        Dim JobId As String
        Dim wDate As Date
        Dim UserName As String
        Dim MachineName As String
    End Structure

    ''' <summary>
    ''' LogFmt_STR is a Structure, so assigning LogFmt or an element of LogFmtTbl copies all four
    ''' fields.
    ''' </summary>
    Public LogFmt As LogFmt_STR
    Public LogFmtTbl() As LogFmt_STR
    Public LogWk() As String

    Public LogDSFmt As LogFmt_STR
    Public LogDSSFmt As LogFmt_STR

    Public ExeString As String
    Public WkNow As Date

    Public WatchFlag As Boolean

    '''''''''Add 2008/06/13
    Public SendResult As Boolean
    ''''''''''' added 2005/04/25
    Public Sub1EndFlag As Boolean
    Public Sub1LoopCnt As Integer
    ''''''''''' end

    Public MsgTbl() As String
    Public MsgCnt As Integer


    Public AddCnt As Integer
    Public AddLetter() As String

    Public DelCnt As Integer
    Public DelLetter() As String

    Public Const RegAddCnt As String = "AddCnt"
    Public Const RegAddLetter As String = "AddLetter"
    Public Const RegDelCnt As String = "DelCnt"
    Public Const RegDelLetter As String = "DelLetter"

    '''''''''added 2011/02/28
    Public DriveCnt As Integer
    Public DriveKind() As Integer
    Public DriveLetter() As String
    Public SerNo() As String

End Module
