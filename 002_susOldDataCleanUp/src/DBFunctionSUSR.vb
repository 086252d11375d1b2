''' <summary>
''' The server programs' access to the Jet database DBPath\DBName.sus, through ADO made by
''' CreateObject. Each function returns False when its work fails, after showing the error with
''' the caller's step code (Sno); the callers then End.
''' </summary>
Module DBFunctionSUSR
    Public cn1 As Object    'ADODB.Connection
    Public cmd1 As Object   'ADODB.Command
    Public dr1 As Object    'ADODB.Recordset

    Public Function DBOpen(ByRef cn As Object, ByVal DBName As String, ByVal DBPath As String, ByVal Sno As String) As Boolean
        Try
            cn = CreateObject("ADODB.Connection")
            cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='DB_PASSWORD_PLACEHOLDER';Data Source=" & DBPath & "\" & DBName & "." & Ext)
            Return True
        Catch ex As Exception
            Return Failed(ex, Sno)
        End Try
    End Function

    Public Function DBClose(ByRef cn As Object, ByVal Sno As String) As Boolean
        Try
            cn.Close()
            Return True
        Catch ex As Exception
            Return Failed(ex, Sno)
        End Try
    End Function

    ''' <summary>Counts the rows of Table that match StrWhere (all rows when it is empty).</summary>
    Public Function RecordCountGet(ByRef cn As Object, ByRef cmd As Object, ByRef dr As Object, ByVal DBName As String, ByVal Table As String, ByVal StrWhere As String, ByRef Count As Integer, ByVal Sno As String) As Boolean
        Try
            dr = Execute(cn, cmd, "SELECT COUNT(*) FROM " & Table & Where(StrWhere))
            Count = dr.Fields.Item(0).Value
            dr.Close()
            Return True
        Catch ex As Exception
            Return Failed(ex, Sno)
        End Try
    End Function

    ''' <summary>Opens dr on the Fields of every row of Table.</summary>
    Public Function RecordSelect(ByRef cn As Object, ByRef cmd As Object, ByRef dr As Object, ByVal DBName As String, ByVal Table As String, ByVal Fields As String, ByVal Sno As String) As Boolean
        Try
            dr = Execute(cn, cmd, "SELECT " & Fields & " FROM " & Table)
            Return True
        Catch ex As Exception
            Return Failed(ex, Sno)
        End Try
    End Function

    Public Function RecordDelete(ByRef cn As Object, ByRef cmd As Object, ByRef dr As Object, ByVal DBName As String, ByVal Table As String, ByVal StrWhere As String, ByVal Sno As String) As Boolean
        Try
            dr = Execute(cn, cmd, "DELETE FROM " & Table & Where(StrWhere))
            Return True
        Catch ex As Exception
            Return Failed(ex, Sno)
        End Try
    End Function

    ''' <summary>Inserts one row: Values are SQL literals (NULL for none), in the order of Fields.</summary>
    Public Function RecordInsert(ByRef cn As Object, ByRef cmd As Object, ByRef dr As Object, ByVal DBName As String, ByVal Table As String, ByVal Fields As String, ByVal Values As String, ByVal Sno As String) As Boolean
        Try
            dr = Execute(cn, cmd, "INSERT INTO " & Table & " (" & Fields & ") VALUES (" & Values & ")")
            Return True
        Catch ex As Exception
            Return Failed(ex, Sno)
        End Try
    End Function

    ''' <summary>
    ''' With a SET list, updates the rows that match StrWhere. Without one, the rows that match
    ''' StrWhere (all when it is empty) are replaced by one row of Values, given for every field.
    ''' </summary>
    Public Function RecordUpdate(ByRef cn As Object, ByRef cmd As Object, ByRef dr As Object, ByVal DBName As String, ByVal Table As String, ByVal StrWhere As String, ByVal SetList As String, ByVal Values As String, ByVal Sno As String) As Boolean
        Try
            If SetList <> "" Then
                dr = Execute(cn, cmd, "UPDATE " & Table & " SET " & SetList & Where(StrWhere))
            Else
                dr = Execute(cn, cmd, "DELETE FROM " & Table & Where(StrWhere))
                dr = Execute(cn, cmd, "INSERT INTO " & Table & " VALUES (" & Values & ")")
            End If
            Return True
        Catch ex As Exception
            Return Failed(ex, Sno)
        End Try
    End Function

    Private Function Execute(ByVal cn As Object, ByRef cmd As Object, ByVal Sql As String) As Object
        cmd = CreateObject("ADODB.Command")
        cmd.ActiveConnection = cn
        cmd.CommandText = Sql
        Return cmd.Execute()
    End Function

    Private Function Where(ByVal StrWhere As String) As String
        Return If(StrWhere = "", "", " WHERE " & StrWhere)
    End Function

    Private Function Failed(ByVal ex As Exception, ByVal Sno As String) As Boolean
        MsgBox(ex.Message & " (" & Sno & ")", MsgBoxStyle.OkOnly, "DBFunctionSUSR")
        Return False
    End Function
End Module
