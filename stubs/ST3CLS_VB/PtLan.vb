'******************************************************************************
'
'　ST3CLS_VB：プリンタメーカの LAN ライブラリの置き換え
'
'　備考：メーカのライブラリは入手できないため、フォームが呼ぶメンバだけを
'　　　　TCP で実際に動かす。通信形式は stubs/Printer のプリンタ代替と共通。
'
'******************************************************************************

'接続用パラメータ
Public Structure PtLanParam
    Public IPaddress As String
    Public Port As Short            '0 の場合は 1024
    Public Timeout As Integer       'タイムアウト値(msec)
End Structure

'キャンセル送信の結果
Public Structure PtReceiveData
    Public Ret As Byte
End Structure

'ラベル印刷の結果
Public Structure PtOutputResult
    Public Ret As Byte
End Structure

Public Class PtLan

    ' ******制御コード******
    Private Const ACK As Byte = &H6
    Private Const NAK As Byte = &H15
    Private Const CAN As Byte = &H18

    ' ******終了コード******
    Private Const RET_NOT_CONNECTED As Byte = 252
    Private Const RET_STOPPED As Byte = 253
    Private Const RET_TIMEOUT As Byte = 254
    Private Const RET_SYSTEM_ERROR As Byte = 255

    Private Const DEFAULT_PORT As Integer = 1024

    Private client As TcpClient
    Private intTimeout As Integer
    Private blnStop As Boolean
    Private intStatus As Integer        '0:印刷受付無し 1:印刷処理中 2:送信中 3:完了待ち
    Private intCondition As Integer     'プリンタの状態 0:正常 -1～-6:異常

    '******************************************************************************
    '
    '　機能：接続オープン
    '
    '　戻値：0 : 接続成功  -1 : 接続失敗  -2 : パラメータエラー
    '
    '******************************************************************************
    Public Function open(ByVal param As PtLanParam) As Integer

        Dim address As IPAddress = Nothing

        If param.IPaddress Is Nothing OrElse _
           Not System.Text.RegularExpressions.Regex.IsMatch(param.IPaddress, "^[0-9]{1,3}(\.[0-9]{1,3}){3}$") OrElse _
           Not IPAddress.TryParse(param.IPaddress, address) OrElse _
           param.Port < 0 OrElse param.Timeout < 0 Then
            Return -2
        End If

        close()

        Dim tcp As New TcpClient()
        Try
            If tcp.ConnectAsync(address, If(param.Port = 0, DEFAULT_PORT, CInt(param.Port))).Wait(param.Timeout) Then
                client = tcp
                intTimeout = param.Timeout
                Return 0
            End If
        Catch ex As AggregateException
            '接続拒否
        End Try

        tcp.Close()
        Return -1

    End Function

    '******************************************************************************
    '
    '　機能：接続クローズ
    '
    '　戻値：True : 切断成功  False : 未接続
    '
    '******************************************************************************
    Public Function close() As Boolean

        If client Is Nothing Then
            Return False
        End If

        client.Close()
        client = Nothing
        Return True

    End Function

    '******************************************************************************
    '
    '　機能：ラベル印刷（データをそのまま送信し、プリンタの応答を待つ）
    '
    '　戻値：&H6 : ACK  &H15 : NAK  252 : 未接続  253 : 中止
    '　　　　254 : タイムアウト  255 : システムエラー
    '
    '******************************************************************************
    Public Function outputLabel(ByVal data() As Byte) As PtOutputResult

        Dim result As PtOutputResult

        result.Ret = Send(data, True)
        Return result

    End Function

    '******************************************************************************
    '
    '　機能：キャンセル送信（CAN を送信し、プリンタの応答を待つ）
    '
    '　戻値：0 : ACK  252～255 : outputLabel と同じ
    '
    '******************************************************************************
    Public Function sendCancel() As PtReceiveData

        Dim result As PtReceiveData

        result.Ret = Send(New Byte() {CAN}, False)
        If result.Ret = ACK Then
            result.Ret = 0
        End If
        Return result

    End Function

    '******************************************************************************
    '
    '　機能：印刷状態参照
    '
    '　戻値：0 : 印刷受付無し  1 : 印刷処理中  2 : 送信中  3 : 完了待ち
    '　　　　-1 : オフライン  -2 : ヘッドオープン  -3 : ペーパーエンド
    '　　　　-4 : リボンエンド  -5 : センサエラー  -6 : カバーオープン
    '
    '******************************************************************************
    Public Function getOutputStatus() As Integer

        If intStatus <> 0 AndAlso intCondition <> 0 Then
            Return intCondition
        End If
        Return intStatus

    End Function

    '******************************************************************************
    '
    '　機能：待機中の outputLabel / sendCancel を中止させる
    '
    '******************************************************************************
    Public Function [Stop]() As Integer

        blnStop = True
        Return 0

    End Function

    '送信して応答を待つ（印刷の場合のみ印刷状態を更新する）
    Private Function Send(ByVal data() As Byte, ByVal blnPrint As Boolean) As Byte

        If client Is Nothing Then
            Return RET_NOT_CONNECTED
        End If

        blnStop = False
        Try
            If blnPrint Then intStatus = 1
            Dim stream As NetworkStream = client.GetStream()

            '中止などで残った前回の応答を捨てる
            While stream.DataAvailable
                stream.ReadByte()
            End While

            If blnPrint Then intStatus = 2
            stream.Write(data, 0, data.Length)

            If blnPrint Then intStatus = 3
            Return WaitAnswer(stream)
        Catch ex As IOException
            Return RET_SYSTEM_ERROR
        Catch ex As SocketException
            Return RET_SYSTEM_ERROR
        Catch ex As InvalidOperationException
            '送信に失敗して接続が切れている
            Return RET_SYSTEM_ERROR
        Finally
            intStatus = 0
            intCondition = 0
        End Try

    End Function

    '応答待ち：呼び出し元の画面を DoEvents で動かしたまま、ACK / NAK か中止かタイムアウトを待つ
    Private Function WaitAnswer(ByVal stream As NetworkStream) As Byte

        Dim limit As Date = DateTime.Now.AddMilliseconds(intTimeout)
        Dim intByte As Integer

        Do
            If blnStop Then
                Return RET_STOPPED
            End If

            If client.Client.Poll(0, SelectMode.SelectRead) Then
                intByte = stream.ReadByte()
                Select Case intByte
                    Case -1
                        Return RET_SYSTEM_ERROR     '接続が切れた
                    Case ACK, NAK
                        Return CByte(intByte)
                    Case &H31 To &H36
                        'プリンタの状態 "1"～"6"
                        intCondition = &H30 - intByte
                End Select
            ElseIf DateTime.Now > limit Then
                Return RET_TIMEOUT
            Else
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End If
        Loop

    End Function

End Class
