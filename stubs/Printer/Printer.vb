'******************************************************************************
'
'　Printer：ラベルプリンタの代わり（プレーンなスタンドイン）
'
'　使い方：mono Printer.exe [ポート]
'　　　　　127.0.0.1 で待ち受ける（ポート省略時は 1024）。接続は一度に一つ。
'　　　　　状態は標準入力に一行で入力する：ready, offline, head-open,
'　　　　　paper-end, ribbon-end, sensor-error, cover-open
'
'　備考：STX から ETX までを一つのジョブとして受け取り、正常なら ACK / NAK を
'　　　　返して job1.bin, job2.bin … に書き出す。異常中はジョブを保留し、
'　　　　状態を一桁の数字 "1"～"6" で送る。ジョブの外の CAN は保留を捨てて ACK。
'
'******************************************************************************
Public Class Printer

    ' ******制御コード******
    Private Const STX As Byte = &H2
    Private Const ETX As Byte = &H3
    Private Const ACK As Byte = &H6
    Private Const NAK As Byte = &H15
    Private Const CAN As Byte = &H18
    Private Const ESC As Byte = &H1B

    '状態名（添字が送る数字）
    Private Shared ReadOnly strConditions() As String = _
        {"ready", "offline", "head-open", "paper-end", "ribbon-end", "sensor-error", "cover-open"}

    Private ReadOnly listener As TcpListener
    Private ReadOnly strFolder As String
    Private ReadOnly lockObj As New Object()
    Private ReadOnly held As New List(Of Byte())
    Private stream As NetworkStream
    Private intCondition As Integer
    Private intJobCount As Integer

    '******************************************************************************
    '
    '　機能：127.0.0.1 の port で待ち受けを始める（0 なら空きポート）
    '
    '　引数：port   : ポート
    '      ：folder : job*.bin を書き出すフォルダ
    '
    '******************************************************************************
    Public Sub New(ByVal port As Integer, ByVal folder As String)

        strFolder = folder
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Start()

        Dim th As New Threading.Thread(AddressOf Serve)
        th.IsBackground = True
        th.Start()

    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    '******************************************************************************
    '
    '　機能：状態を設定する
    '
    '　戻値：True : 設定した  False : 不明な状態名
    '
    '******************************************************************************
    Public Function SetCondition(ByVal name As String) As Boolean

        Dim i As Integer = Array.IndexOf(strConditions, name)

        If i < 0 Then
            Return False
        End If

        SyncLock lockObj
            intCondition = i
            Report()
        End SyncLock
        Console.WriteLine("condition: " & name)
        Return True

    End Function

    '接続を一つずつ受け付ける
    Private Sub Serve()

        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Dim s As NetworkStream = client.GetStream()
                SyncLock lockObj
                    stream = s
                    held.Clear()
                End SyncLock
                Try
                    Receive(s)
                Catch ex As IOException
                    '接続が切れた
                End Try
                SyncLock lockObj
                    stream = Nothing
                End SyncLock
            End Using
        Loop

    End Sub

    '受信データをジョブに分ける
    Private Sub Receive(ByVal s As NetworkStream)

        Dim job As List(Of Byte) = Nothing
        Dim intRaw As Integer = 0       'ESC "GM" で指定された、そのまま取り込むバイト数
        Dim intByte As Integer = s.ReadByte()

        Do While intByte >= 0
            If job Is Nothing Then
                If intByte = STX Then
                    job = New List(Of Byte)
                    job.Add(STX)
                ElseIf intByte = CAN Then
                    SyncLock lockObj
                        held.Clear()
                        s.WriteByte(ACK)
                    End SyncLock
                    Console.WriteLine("cancel: ACK")
                End If
            Else
                job.Add(CByte(intByte))
                If intRaw > 0 Then
                    intRaw -= 1
                ElseIf intByte = ETX Then
                    SyncLock lockObj
                        held.Add(job.ToArray())
                        Report()
                    End SyncLock
                    job = Nothing
                Else
                    intRaw = GraphicLength(job)
                End If
            End If
            intByte = s.ReadByte()
        Loop

    End Sub

    'ジョブが ESC "GM" nnnnn "," で終わっていれば nnnnn を返す
    Private Shared Function GraphicLength(ByVal job As List(Of Byte)) As Integer

        Dim n As Integer = job.Count

        If n < 9 OrElse job(n - 9) <> ESC OrElse job(n - 1) <> AscW(",") Then
            Return 0
        End If

        Dim strCommand As String = System.Text.Encoding.ASCII.GetString(job.GetRange(n - 8, 7).ToArray())
        If Not System.Text.RegularExpressions.Regex.IsMatch(strCommand, "^GM[0-9]{5}$") Then
            Return 0
        End If
        Return CInt(strCommand.Substring(2))

    End Function

    '正常なら保留中のジョブに応答し、異常なら状態を送る（lockObj を持って呼ぶ）
    Private Sub Report()

        If held.Count = 0 OrElse stream Is Nothing Then
            Return
        End If

        If intCondition <> 0 Then
            stream.WriteByte(CByte(&H30 + intCondition))
            Return
        End If

        For Each job As Byte() In held
            Dim n As Integer = job.Length
            Dim blnAck As Boolean = n >= 6 AndAlso job(1) = ESC AndAlso job(2) = AscW("A") AndAlso _
                                    job(n - 3) = ESC AndAlso job(n - 2) = AscW("Z")

            intJobCount += 1
            File.WriteAllBytes(Path.Combine(strFolder, "job" & intJobCount & ".bin"), job)
            stream.WriteByte(If(blnAck, ACK, NAK))
            Console.WriteLine("job{0}: {1} bytes, {2}", intJobCount, n, If(blnAck, "ACK", "NAK"))
        Next
        held.Clear()

    End Sub

    Public Shared Sub Main(ByVal args() As String)

        Dim printer As New Printer(If(args.Length > 0, CInt(args(0)), 1024), Environment.CurrentDirectory)
        Dim line As String

        Console.WriteLine("listening on 127.0.0.1:{0}; conditions: {1}", printer.Port, String.Join(", ", strConditions))

        line = Console.ReadLine()
        Do While line IsNot Nothing
            If Not printer.SetCondition(line.Trim()) Then
                Console.WriteLine("unknown condition: " & line)
            End If
            line = Console.ReadLine()
        Loop

        '標準入力が無い場合も待ち受けを続ける
        Threading.Thread.Sleep(Threading.Timeout.Infinite)

    End Sub

End Class
