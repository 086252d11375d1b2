Imports System.Net.Sockets

''' <summary>
''' The client's send to the server: ClientParam goes to IP:PortNo over TCP, and the server's reply
''' comes back in ReceiveData. SendResult is True only when the server answered.
''' </summary>
Module susAgentThread
    Public Sub AgentThread()
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ReceiveData = ""
        Try
            Using client As New TcpClient(IP, PortNo)
                Dim data() As Byte = sjis.GetBytes(ClientParam)
                client.GetStream().Write(data, 0, data.Length)
                ' The end of the record is the end of what the client sends.
                client.Client.Shutdown(SocketShutdown.Send)
                Using reader As New IO.StreamReader(client.GetStream(), sjis)
                    ReceiveData = reader.ReadToEnd()
                End Using
            End Using
            SendResult = ReceiveData <> ""
        Catch ex As Exception
            SendResult = False
        End Try
    End Sub
End Module
