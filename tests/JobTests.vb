''' <summary>The jobs of ../shared/JOBS.md, each through the shown program.</summary>
Public Class JobTests

    ''' <summary>
    ''' Connects over loopback. A refused connection throws SocketException, which the End and
    ''' window-closing tests rely on to prove that nothing is listening any more.
    ''' </summary>
    Private Shared Function Connect(ByVal port As Integer) As TcpClient
        Return New TcpClient("127.0.0.1", port)
    End Function

    ''' <summary>
    ''' Sends the text as ASCII in a single Write. The receiving side may still read it in several
    ''' pieces.
    ''' </summary>
    Private Shared Sub Send(ByVal client As TcpClient, ByVal text As String)
        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(text)
        client.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    Private Shared Function Address(ByVal client As TcpClient) As String
        Return client.Client.LocalEndPoint.ToString() & ":"
    End Function

    <Fact>
    Public Sub Start_OpensTheWindowWithPort8000AndNotConnected()
        Using program As New RunningProgram()
            Assert.Equal("TCP Server for multiple Clients", program.Form.Text)
            Assert.Equal("8000", program.Text("tb_port"))
            Assert.Equal("not connected", program.Status())
        End Using
    End Sub

    <Fact>
    Public Sub Listen_BindsAllInterfacesAtTheTypedPortAndGreysTheButtonOut()
        Using program As New RunningProgram()
            ' Port "0" lets the system pick a free port. RunningProgram.Listen waits until the
            ' bound port is nonzero and returns it.
            Dim port As Integer = program.Listen("0")
            Assert.Equal(IPAddress.Any, CType(program.Form.listener.LocalEndpoint, IPEndPoint).Address)
            ' The button belongs to the UI thread, so its Enabled state is read through Invoke.
            Assert.False(CBool(program.Form.Invoke(Function() program.Form.Controls.Find("bt_listen", True)(0).Enabled)))
            ' A successful connect shows that the listener accepts on the returned port.
            Connect(port).Close()
        End Using
    End Sub

    <Fact>
    Public Sub Listen_WithANonNumericPortListensNowhereShowsTheErrorAndMayBeRetried()
        Using program As New RunningProgram()
            program.Type("tb_port", "abc")
            program.Click("bt_listen")
            ' The re-enabled button marks the end of the failed attempt, so the listener can then
            ' be checked as still Nothing.
            Assert.True(RunningProgram.WaitUntil(Function() CBool(program.Form.Invoke(Function() program.Form.Controls.Find("bt_listen", True)(0).Enabled))))
            Assert.Null(program.Form.listener)
            ' Only a change from the starting text is required, whatever the error message says.
            Assert.NotEqual("not connected", program.Status())
            ' A second attempt with a valid port must still succeed after the error.
            Connect(program.Listen("0")).Close()
            program.Click("bt_end")
            Assert.True(program.Ended())
        End Using
    End Sub

    <Fact>
    Public Sub SeveralClients_AreCountedInTheStatusBar()
        Using program As New RunningProgram()
            Dim port As Integer = program.Listen("0")
            Using a As TcpClient = Connect(port), b As TcpClient = Connect(port), c As TcpClient = Connect(port)
                ' WaitUntil polls every 20 ms for up to 10 seconds. The count may lag behind the
                ' connects.
                Assert.True(RunningProgram.WaitUntil(Function() program.Status() = "Clients connected: 3"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ReceiveText_ShowsEveryReadOfUpTo512BytesBehindTheClientsAddress()
        Using program As New RunningProgram()
            Dim port As Integer = program.Listen("0")
            Using client As TcpClient = Connect(port)
                ' Reads of at most 512 bytes need at least three for 1200 bytes: 512 + 512 + 176.
                Send(client, New String("x"c, 1200))
                ' The wait counts x's rather than the length, because each read adds a prefix.
                Assert.True(RunningProgram.WaitUntil(Function() program.Text("tb_receive").Count(Function(ch) ch = "x"c) = 1200))
                ' Splitting on the prefix yields an empty first piece when the text starts with
                ' it. The number of pieces minus one is the number of prefixed reads.
                Dim pieces() As String = program.Text("tb_receive").Split({Address(client)}, StringSplitOptions.None)
                Assert.Equal("", pieces(0))
                Assert.True(pieces.Length - 1 >= 3)
                ' Rejoining the pieces gives back exactly the 1200 x's, so nothing but prefixes
                ' sits between the reads.
                Assert.Equal(New String("x"c, 1200), String.Concat(pieces))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AClientThatCloses_IsCountedOffAndTheOthersAreStillServed()
        Using program As New RunningProgram()
            Dim port As Integer = program.Listen("0")
            Using stays As TcpClient = Connect(port), leaves As TcpClient = Connect(port)
                Assert.True(RunningProgram.WaitUntil(Function() program.Status() = "Clients connected: 2"))
                ' A plain Close ends the connection in the normal way, unlike the reset case
                ' below.
                leaves.Close()
                Assert.True(RunningProgram.WaitUntil(Function() program.Status() = "Clients connected: 1"))
                Send(stays, "still here")
                Assert.True(RunningProgram.WaitUntil(Function() program.Text("tb_receive").EndsWith(Address(stays) & "still here")))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AClientThatIsReset_IsCountedOffOnceAndTheOthersAreStillServed()
        ' The test host swallows what a pool thread throws, where the program itself dies of it,
        ' so this runs in a process of its own: the test assembly's Main.
        Dim child As Process = Process.Start(New ProcessStartInfo("mono", """" & New Uri(GetType(JobTests).Assembly.CodeBase).LocalPath & """") With {.UseShellExecute = False, .RedirectStandardError = True})
        ' Standard error is read to the end before waiting, so that a full pipe cannot block the
        ' child.
        Dim errors As String = child.StandardError.ReadToEnd()
        Assert.True(child.WaitForExit(60000))
        ' A failed assertion in Main ends the child with a nonzero code. The captured errors
        ' become the failure message.
        Assert.True(child.ExitCode = 0, errors)
    End Sub

    ''' <summary>The test assembly's Main: three clients, one of them reset.</summary>
    Public Shared Sub Main()
        Using program As New RunningProgram()
            Dim port As Integer = program.Listen("0")
            Using a As TcpClient = Connect(port), b As TcpClient = Connect(port), reset As TcpClient = Connect(port)
                Assert.True(RunningProgram.WaitUntil(Function() program.Status() = "Clients connected: 3"))
                ' Lingering with a zero timeout makes Close send a reset instead of a normal
                ' shutdown.
                reset.Client.LingerState = New LingerOption(True, 0)
                reset.Client.Close()
                Assert.True(RunningProgram.WaitUntil(Function() program.Status() = "Clients connected: 2"))
                Send(b, "after the reset")
                Assert.True(RunningProgram.WaitUntil(Function() program.Text("tb_receive").EndsWith(Address(b) & "after the reset")))
                ' The count is checked again once the text has arrived, to confirm that the reset
                ' lowered it only once.
                Assert.Equal("Clients connected: 2", program.Status())
            End Using
            ' Leaving the Using closes a and b, and both must be counted off.
            Assert.True(RunningProgram.WaitUntil(Function() program.Status() = "Clients connected: 0"))
        End Using
    End Sub

    <Fact>
    Public Sub End_StopsListeningAndEndsTheProgram()
        Using program As New RunningProgram()
            Dim port As Integer = program.Listen("0")
            Using client As TcpClient = Connect(port)
                Assert.True(RunningProgram.WaitUntil(Function() program.Status() = "Clients connected: 1"))
                program.Click("bt_end")
                Assert.True(program.Ended())
                ' Once the program has ended, the port refuses connections.
                Assert.Throws(Of SocketException)(Function() Connect(port))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindow_StopsListeningAndEndsTheProgram()
        Using program As New RunningProgram()
            Dim port As Integer = program.Listen("0")
            ' Close must run on the form's own thread, hence Invoke.
            program.Form.Invoke(Sub() program.Form.Close())
            Assert.True(program.Ended())
            Assert.Throws(Of SocketException)(Function() Connect(port))
        End Using
    End Sub

End Class
