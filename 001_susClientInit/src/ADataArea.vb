''' <summary>
''' Shared process-wide state: registry value names alongside the variables they load into, the
''' current Mode, command and send buffers, and date/time strings.
''' </summary>
Module ADataArea
    Public Const RegErrTimer As String = "ErrFlag"
    Public Errtimer As Boolean
    Public Const RegErrTime As String = "ErrTime"
    Public ErrTime As DateTime
    Public Const RegIntvl As String = "Intvl"
    Public Intvl As Integer
    Public Mode As String
    Public CmdData() As String
    Public CmdCnt As Integer
    Public SendArray() As LogFmt_STR
    Public SendArrayCnt As Integer
    Public FileExistingFlag As Boolean
    Public YMD As String
    Public HMS As String
    Public QQ As String
End Module
