'******************************************************************************
'
'　frmMainForm を利用者と同じ操作で動かすテスト
'
'　備考：プリンタ代替 Printer を空きポートで待ち受けさせ、127.0.0.1 とその
'　　　　ポートをフォームに入力する。フォームのテストは順に動くよう、
'　　　　すべてこのクラスに置く。
'
'******************************************************************************
Public Class FormTests
    Implements IDisposable

    'フォームのポート欄は Short なので、32767 以下から空きポートを探す
    Private Shared intPort As Integer = 20000

    Private ReadOnly strFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly strAppFolder As String = Path.GetDirectoryName(GetType(LAN_ST3_VB.LAN_ST3_VB.frmMainForm).Assembly.Location)
    Private ReadOnly printer As Printer
    ''' <summary>
    ''' The form under test is built once per test instance; xUnit creates a new FormTests for each
    ''' test and calls Dispose after it, so every test starts with a fresh form, a fresh Printer and
    ''' an empty folder.
    ''' </summary>
    Private ReadOnly f As New LAN_ST3_VB.LAN_ST3_VB.frmMainForm()

    ''' <summary>
    ''' Only address fields A and D and the port are set here; the other address fields keep the
    ''' form's own values.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(strFolder)
        printer = New Printer(FreePort(), strFolder)
        f.Show()
        f.Controls("txtLanIpA").Text = "127"
        f.Controls("txtLanIpD").Text = "1"
        ' Printer.Port reads the port the listener actually bound, for example 20001 on the first
        ' FreePort call of a run.
        f.Controls("txtLanPort").Text = printer.Port.ToString()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Dispose()
        Directory.Delete(strFolder, True)
    End Sub

    ''' <summary>
    ''' Scans upward from the shared counter, binding and releasing each loopback port, and returns
    ''' the first that binds; because intPort only grows, no two calls in one run return the same
    ''' port.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Do
            intPort += 1
            Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, intPort)
            Try
                listener.Start()
                listener.Stop()
                Return intPort
            Catch ex As Net.Sockets.SocketException
                '使用中
            End Try
        Loop
    End Function

    Private Sub Click(ByVal name As String)
        ' PerformClick runs the Click handler on the test thread, so the assertions after Click
        ' see the state the handler left.
        CType(f.Controls(name), Button).PerformClick()
    End Sub

    Private Function Status() As String
        Return f.Controls("txtStatus").Text
    End Function

    Private Function Enabled(ByVal name As String) As Boolean
        Return f.Controls(name).Enabled
    End Function

    'プリンタ代替が受け取った最初のジョブ
    Private Function Job() As Byte()
        ' Printer numbers its files from 1 for each instance, so in a test that prints once this
        ' is that print.
        Return File.ReadAllBytes(Path.Combine(strFolder, "job1.bin"))
    End Function

    <Fact>
    Public Sub 終了でフォームが閉じる()
        Click("btn_End")
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub 接続()
        'IP アドレス欄の空欄は "127..0.1" になる
        f.Controls("txtLanIpB").Text = ""
        ' In the stub PtLan, "127..0.1" fails the four-group address pattern in open, which
        ' returns -2.
        Click("btn_open")
        Assert.Equal("パラメータエラー", Status())

        f.Controls("txtLanIpB").Text = "0"
        f.Controls("txtLanPort").Text = "40000"    'Short に入らない
        Click("btn_open")
        Assert.Equal("パラメータエラー", Status())
        Assert.True(Enabled("btn_open") AndAlso Enabled("btn_End"))

        ' FreePort releases the port before returning it, so nothing listens there and the
        ' connection is refused.
        f.Controls("txtLanPort").Text = FreePort().ToString()
        Click("btn_open")
        Assert.Equal("接続失敗", Status())
        Assert.True(Enabled("btn_open"))

        f.Controls("txtLanPort").Text = printer.Port.ToString()
        Click("btn_open")
        Assert.Equal("接続成功", Status())
        Assert.False(Enabled("btn_open"))
        Assert.True(Enabled("btn_label") AndAlso Enabled("btn_Cancel") AndAlso Enabled("btn_close"))
    End Sub

    <Fact>
    Public Sub 印刷中の状況表示と中断()
        Dim blnSeen As Boolean = False
        Dim tmr As New Timer()

        Click("btn_open")
        ' Set after connecting, so Printer holds the job and sends the digit "3" instead of ACK;
        ' WaitAnswer turns that into condition -3 (&H30 - &H33).
        printer.SetCondition("paper-end")
        tmr.Interval = 50
        ' Ticks can run only while WaitAnswer pumps messages with Application.DoEvents; the timer
        ' is stopped before stop is clicked so the click happens once.
        AddHandler tmr.Tick, Sub()
                                 If Status() = "ペーパーエンド" Then
                                     blnSeen = True
                                     tmr.Stop()
                                     Click("btn_stop")
                                 End If
                             End Sub
        tmr.Start()
        Click("btn_label")      '中断されるまで戻らない
        tmr.Stop()

        Assert.True(blnSeen)
        Assert.Equal("ラベル印刷中止", Status())
        Assert.True(Enabled("btn_label"))
    End Sub

    <Fact>
    Public Sub キャンセル送信()
        Click("btn_open")
        ' Printer answers a CAN outside a job with ACK, which sendCancel maps to 0.
        Click("btn_Cancel")
        Assert.Equal("キャンセル完了", Status())
    End Sub

    <Fact>
    Public Sub 切断()
        Click("btn_open")
        Click("btn_close")
        Assert.Equal("切断成功", Status())
        Assert.True(Enabled("btn_open"))
        Assert.False(Enabled("btn_label"))
    End Sub

    <Fact>
    Public Sub 固定データの発行()
        Dim bmp() As Byte = File.ReadAllBytes(Path.Combine(strAppFolder, "telrivia.bmp"))
        ' For a 1078-byte bitmap this is ESC "GM01078,"; Printer then skips exactly 1078 bytes
        ' before looking for ETX, so an &H3 inside the bitmap does not end the job.
        Dim tail As New List(Of Byte)(Text.Encoding.ASCII.GetBytes(Chr(&H1B) & "GM" & bmp.Length.ToString("00000") & ","))

        tail.AddRange(bmp)
        tail.AddRange(Text.Encoding.ASCII.GetBytes(Chr(&H1B) & "Q1" & Chr(&H1B) & "Z" & Chr(&H3)))

        Click("btn_open")
        Click("btn_label")

        Assert.Equal("ラベル印刷完了(ACK)", Status())
        Dim bytes() As Byte = Job()
        ' STX ESC "A" here and ESC "Z" before ETX are the two marks Printer's Report needs to
        ' answer ACK.
        Assert.Equal(New Byte() {&H2, &H1B, &H41}, bytes.Take(3).ToArray())
        Assert.Equal(tail.ToArray(), bytes.Skip(bytes.Length - tail.Count).ToArray())
    End Sub

    <Fact>
    Public Sub 接続が切れた後の発行はシステムエラー()
        ' A bare listener accepts the connection and closes it at once, so the form stays
        ' connected to a peer that is gone.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, FreePort())

        listener.Start()
        f.Controls("txtLanPort").Text = CType(listener.LocalEndpoint, Net.IPEndPoint).Port.ToString()
        Click("btn_open")
        listener.AcceptTcpClient().Close()
        listener.Stop()

        '切断後も送信に失敗した後も、例外ではなく終了コードで返る
        For i As Integer = 1 To 3
            Click("btn_label")
            Assert.Equal("システムエラー", Status())
        Next
    End Sub

    <Fact>
    Public Sub ファイル読込の発行()
        Dim strLabel As String = Path.Combine(strAppFolder, "Label.txt")
        Dim label() As Byte = File.ReadAllBytes(strLabel)

        Click("btn_open")
        CType(f.Controls("rdbPrnType2"), RadioButton).Checked = True
        Click("btn_label")
        Assert.Equal("ラベル印刷完了(ACK)", Status())
        Assert.Equal(label, Job())

        'ESC "Z" の無いジョブは NAK
        Try
            ' Swaps the file's last three bytes for a lone ETX; Report checks the two bytes before
            ' ETX.
            File.WriteAllBytes(strLabel, label.Take(label.Length - 3).Concat({CByte(&H3)}).ToArray())
            Click("btn_label")
            Assert.Equal("ラベル印刷完了(NAK)", Status())
        Finally
            ' Label.txt sits in the application folder read by other tests, so it is restored even
            ' when an assertion fails.
            File.WriteAllBytes(strLabel, label)
        End Try
    End Sub

End Class
