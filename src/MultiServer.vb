' Handles one accepted client. NewConnection wraps the socket in a NetworkStream, counts the
' client on the form and starts an asynchronous read into Buffer. Each finished read arrives in
' receive_callback, which shows the data and starts the next read. A zero-byte read or any
' exception ends that chain through closesock, which counts the client off under the form's lock
' and closes the stream and socket. Only one read is pending at a time, so the shared Buffer is
' never filled by two reads at once.
Imports System.Net
Imports System.Net.Sockets
Public Class MultiServer

    Private ConnectionSocket As Socket
    Private ConnectionSocketEP As IPEndPoint
    Private IPString As String

    ''' <summary>
    ''' Holds 512 bytes. A message of 1200 bytes arrives as reads of at most 512, 512 and 176 bytes,
    ''' and each part is shown with its own address prefix.
    ''' </summary>
    Private Buffer() As Byte = New Byte(511) {}

    Private stream As NetworkStream
    Private ReceiveCallback As AsyncCallback

    Private FormA As Form1

    Public Sub NewConnection(ByVal SockPar As Socket, ByVal newForm As Form1)
        Me.FormA = newForm

        Me.ConnectionSocket = SockPar
        Me.ConnectionSocketEP = CType(Me.ConnectionSocket.RemoteEndPoint, System.Net.IPEndPoint)
        Me.IPString = Me.ConnectionSocketEP.ToString()
        stream = New NetworkStream(Me.ConnectionSocket)
        ReceiveCallback = New AsyncCallback(AddressOf Me.receive_callback)

        Try
            ' The client is counted before its first read, since closesock counts it off.
            SyncLock Me.FormA.nClientsLock
                Me.FormA.nClients += 1
                Me.FormA.setStatusText("Clients connected: " & Me.FormA.nClients.ToString)
            End SyncLock
            stream.BeginRead(Me.Buffer, 0, Me.Buffer.Length, _
                             ReceiveCallback, Nothing)
        Catch ex As Exception
            Me.closesock()
        End Try
    End Sub

    Public Sub receive_callback(ByVal ar As IAsyncResult)
        Try
            Dim received As Integer = 0
            received = stream.EndRead(ar)

            ' EndRead returns 0 only when the remote side has closed its end.
            If received > 0 Then
                Me.FormA.setText(Me.IPString & ":" & _
                    System.Text.Encoding.ASCII.GetString(Me.Buffer, 0, received))
                Me.stream.BeginRead(Me.Buffer, 0, Me.Buffer.Length, _
                           Me.ReceiveCallback, Nothing)
            Else
                Me.closesock()
            End If
        Catch ex As Exception
            Me.closesock()
        End Try
    End Sub

    Public Sub closesock()
        SyncLock Me.FormA.nClientsLock
            Me.FormA.nClients -= 1
            Me.FormA.setStatusText("Clients connected: " & Me.FormA.nClients.ToString)
        End SyncLock

        Try
            Me.stream.Close()
            ' alles freigeben
            ConnectionSocket.Shutdown(SocketShutdown.Both)
        Catch ex As Exception
        End Try
        ConnectionSocket.Close()
    End Sub

End Class
