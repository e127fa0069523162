''' <summary>
''' Starts the program through its own entry point (My.Application and its main form) on a
''' thread of its own, and drives the shown Form1 by its controls' names.
''' </summary>
Friend Class RunningProgram
    Implements IDisposable

    Public ReadOnly Form As Form1
    Private Failure As Exception
    Private ReadOnly UiThread As Thread

    Public Sub New()
        UiThread = New Thread(
            Sub()
                Try
                    GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        WaitUntil(Function() Not UiThread.IsAlive OrElse
                      Application.OpenForms.OfType(Of Form1)().Any(Function(f) f.Created))
        Assert.Null(Failure)
        Form = Application.OpenForms.OfType(Of Form1)().First()
    End Sub

    Public Shared Function WaitUntil(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(10)
        Do Until condition()
            If Date.Now > deadline Then Return False
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Function Text(ByVal name As String) As String
        Return CStr(Form.Invoke(Function() Form.Controls.Find(name, True)(0).Text))
    End Function

    Public Function Status() As String
        Return CStr(Form.Invoke(Function() CType(Form.Controls.Find("statusStrip1", True)(0), StatusStrip).Items("sb_status").Text))
    End Function

    Public Sub Type(ByVal name As String, ByVal value As String)
        Form.Invoke(Sub() Form.Controls.Find(name, True)(0).Text = value)
    End Sub

    Public Sub Click(ByVal name As String)
        Form.Invoke(Sub() CType(Form.Controls.Find(name, True)(0), Button).PerformClick())
    End Sub

    ''' <summary>Types the port, presses Listen and returns the port the listener is bound to.</summary>
    Public Function Listen(ByVal port As String) As Integer
        Type("tb_port", port)
        Click("bt_listen")
        Assert.True(WaitUntil(Function() Form.listener IsNot Nothing AndAlso
                                  CType(Form.listener.LocalEndpoint, IPEndPoint).Port <> 0))
        Return CType(Form.listener.LocalEndpoint, IPEndPoint).Port
    End Function

    ''' <summary>True once the program's Main has returned without an exception.</summary>
    Public Function Ended() As Boolean
        Return UiThread.Join(10000) AndAlso Failure Is Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If UiThread.IsAlive Then Click("bt_end")
        UiThread.Join(10000)
    End Sub
End Class
