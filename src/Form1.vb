Public Class Form1

    Private Listenthread As Threading.Thread
    Public nClients As Integer
    ' Held by each MultiServer while it changes nClients and shows it, so the counts shown keep their order.
    Public nClientsLock As New Object
    Public ServerRun As Boolean
    Public ClientSocket As Net.Sockets.Socket
    Public listener As Net.Sockets.TcpListener

    ''' <summary>
    ''' Runs on its own thread and binds on all local interfaces at the port typed in tb_port.
    ''' </summary>
    Private Sub listen_thread()
        ClientSocket = Nothing
        Try
            listener = New Net.Sockets.TcpListener( _
                  System.Net.IPAddress.Any, _
                  Integer.Parse(Me.tb_port.Text))
            Me.listener.Start()

            Do While Me.ServerRun
                ' Blocks until a client connects. listener.Stop() makes it throw, and the Catch
                ' below is the normal exit. A non-numeric, out-of-range or busy port also ends here.
                ClientSocket = listener.AcceptSocket()
                If ClientSocket.Connected Then
                    ' No reference is kept here; each client lives on only through its pending
                    ' read callback.
                    Dim NewConnection As New MultiServer
                    NewConnection.NewConnection(ClientSocket, Me)
                End If
            Loop

        Catch ex As Exception
            ' break from loop caused by Stop(); any other failure is shown and Listen may be pressed again
            If Me.ServerRun Then
                Me.setStatusText(ex.Message)
                Me.Invoke(Sub() Me.bt_listen.Enabled = True)
            End If
        End Try
    End Sub

    Delegate Sub DelegateSetStatusText(ByVal [text] As String)
    Delegate Sub DelegateSetText(ByVal [text] As String)

    Public Sub setStatusText(ByVal StatusText As String)
        If Me.InvokeRequired = True Then
            ' Socket callbacks arrive on pool threads; Invoke runs the update on the UI thread and
            ' waits for it.
            Me.Invoke(New DelegateSetStatusText(AddressOf setStatusText), New Object() {StatusText})
        Else
            Me.sb_status.Text = StatusText
        End If
    End Sub

    Public Sub setText(ByVal ReceiveText As String)
        If Me.InvokeRequired = True Then
            Me.Invoke(New DelegateSetText(AddressOf setText), New Object() {ReceiveText})
        Else
            Me.tb_receive.Text &= ReceiveText
        End If
    End Sub


    Private Sub bt_listen_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles bt_listen.Click
        ' Disabled so a second click cannot start another listener on the same port.
        Me.bt_listen.Enabled = False
        ServerRun = True
        Listenthread = New Threading.Thread(AddressOf listen_thread)
        Listenthread.Start()
    End Sub

    Private Sub bt_end_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_end.Click
        Me.ServerRun = False
        ' If Listen was never pressed, listener is Nothing, and this Try swallows the resulting
        ' exception.
        Try
            ' break from loop caused by Stop()
            listener.Stop()
            Listenthread.Abort()
        Catch ex As Exception

        End Try
        Try
            Application.Exit()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing the window takes the same shutdown path as the End button; the close that
        ' Application.Exit raises in turn is already part of that path.
        If e.CloseReason <> CloseReason.ApplicationExitCall Then
            Me.bt_end_Click(Me, Nothing)
        End If
    End Sub

End Class
