' Stand-in for Crypt2, the product's licence-key routine, which can't be had. It keeps the
' signature that frmReg calls and always refuses: it gives back no key, so no entry can match.
Public Module Crypt
    Public Sub Crypt2(ByVal Name As String, ByRef Work As String, ByRef Key As String, ByVal Arg1 As Integer, ByVal Arg2 As Integer, ByVal Arg3 As Integer, ByVal Arg4 As Integer, ByRef Num As Long, ByVal Arg5 As Integer)
        Work = ""
        Key = ""
        Num = 0
    End Sub
End Module
