''' <summary>
''' Holds process-wide state that the rest of the program uses without qualification: registry value
''' names and their loaded values, the split command table, this round's detected records to send,
''' and date and time strings.
''' </summary>
Module ADataArea

    'レジストリ項目
    Public Const RegErrTimer As String = "ErrFlag"
    Public Errtimer As Boolean
	
	Public Const RegErrTime As String = "ErrTime"
	Public ErrTime As Date
	
	Public Const RegIntvl As String = "Intvl"
	Public Intvl As Integer
	
	Public Mode As String ''' TestMode:on/off ' off:C#起動/on:手動起動

    Public CmdData() As String ' コマンド分解後データ格納テーブル
    Public CmdCnt As Integer ' CmdData要素数

    Public SendArray() As LogFmt_STR ' 当回分新会検出分
    Public SendArrayCnt As Integer

    Public FileExistingFlag As Boolean

    Public YMD As String
    Public HMS As String
    Public QQ As String '追加
End Module
