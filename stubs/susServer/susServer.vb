' Stand-in for the server program, which can't be had: it does the server's work for the clients,
' on this machine. It listens on 127.0.0.1 at the PortNo that susServerInit stores in Server.sreg.
' Each connection brings one record as susWatcher's ClientParam holds it (JobId, date, user and
' machine, tab-separated, in Shift_JIS) and gets one reply. JobId "0" asks for the USB list: the
' reply is "EX" when the Control row's ExpireFlag is set, else "OK", a tab, and the USBList rows as
' MakeListTbl reads them. Any other record is stored in AccessInfo and answered "OK". The data is
' the server's database file, through Mono.Data.Sqlite. Each record is printed as it comes.
Imports System.Net
Imports System.Net.Sockets
Imports Mono.Data.Sqlite

Module susServer
    ReadOnly Sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ReadOnly Database As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/SuspiciousUSBShutout/susDatabase.sus"

    Sub Main()
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(GetReg("Software\SuspiciousUSBShutout\Server", "PortNo")))
        listener.Start()
        Console.WriteLine("listening on " & listener.LocalEndpoint.ToString())
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream())
                Catch ex As Exception
                    Console.WriteLine("error: " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(ByVal stream As NetworkStream)
        Dim record() As String
        Using reader As New IO.StreamReader(stream, Sjis, False, 1024, True)
            record = reader.ReadToEnd().Split(CChar(vbTab))
        End Using
        Console.WriteLine("record " & String.Join(" ", record))
        Dim reply As String = "OK"
        Using db As New SqliteConnection("Data Source=" & Database & ";FailIfMissing=True"), cmd As SqliteCommand = db.CreateCommand()
            db.Open()
            If record(0) = "0" Then
                cmd.CommandText = "SELECT COUNT(*) FROM Control WHERE ExpireFlag"
                If CLng(cmd.ExecuteScalar()) > 0 Then
                    reply = "EX"
                Else
                    reply = "OK" & vbTab & ListText(cmd)
                End If
            Else
                cmd.CommandText = "INSERT INTO AccessInfo (JobId, dbDateTime, UserName, MachineName) VALUES (@JobId, @Date, @User, @Machine)"
                cmd.Parameters.AddWithValue("@JobId", record(0))
                cmd.Parameters.AddWithValue("@Date", Date.Parse(record(1)).ToString("yyyy-MM-dd HH:mm:ss"))
                cmd.Parameters.AddWithValue("@User", record(2))
                cmd.Parameters.AddWithValue("@Machine", record(3))
                cmd.ExecuteNonQuery()
            End If
        End Using
        Dim data() As Byte = Sjis.GetBytes(reply)
        stream.Write(data, 0, data.Length)
    End Sub

    ''' <summary>The USBList rows: CRLF lines of tab fields Sno, Owner, Uname, Mname.</summary>
    Private Function ListText(ByVal cmd As SqliteCommand) As String
        Dim rows As New List(Of String)
        cmd.CommandText = "SELECT SNo, Owner, Uname, Mname FROM USBList ORDER BY Tno"
        Using r As SqliteDataReader = cmd.ExecuteReader()
            While r.Read()
                rows.Add(ListCode(Field(r, 0)) & vbTab & Field(r, 1) & vbTab & ListCode(Field(r, 2)) & vbTab & ListCode(Field(r, 3)))
            End While
        End Using
        Return String.Join(vbCrLf, rows)
    End Function

    Private Function Field(ByVal r As SqliteDataReader, ByVal i As Integer) As String
        Return If(r.IsDBNull(i), "", r.GetString(i))
    End Function

    ''' <summary>The list encoding that susWatcher's MakeListTbl undoes: each letter or digit of Plain becomes the one at its place in Coded.</summary>
    Private Function ListCode(ByVal text As String) As String
        Const Plain As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz1234567890"
        Const Coded As String = "yDno67AstBCxIjkNOV23WXYZPSfEFcdeGHghilm09pJKqruvwzLMUabT14QR58"
        Return New String(text.Select(Function(c) If(Plain.IndexOf(c) < 0, c, Coded(Plain.IndexOf(c)))).ToArray())
    End Function
End Module
