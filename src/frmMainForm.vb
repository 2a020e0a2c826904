''' <summary>
''' Windows Forms front end that drives a label printer over a LAN connection held in the PtLan
''' object, mapping each call's return code to Japanese text in txtStatus. The buttons are switched
''' on and off to keep calls in order: opening must succeed before label, cancel and close are
''' enabled, and a successful close brings back open and end. Printing first checks for a data file
''' next to the executable, then sends either a command stream built by LabelData or the raw bytes
''' of Label.txt through outputLabel. tmrOutputResult is enabled only around that outputLabel call,
''' and each tick shows the printer state from getOutputStatus.
''' </summary>
Public Class frmMainForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    ''' <summary>
    ''' The one connection object that every handler uses, so open, print, cancel, stop and close
    ''' all act on the same connection state.
    ''' </summary>
    Dim PtLan As New ST3CLS_VB.PtLan()
    Dim intConnectType As Integer

    ' ******制御コード******
    Public Const STX As Byte = 2
    ''' <summary>
    ''' LabelData declares local String variables with these same names, so it builds its stream
    ''' with Chr-based strings rather than these Byte constants.
    ''' </summary>
    Public Const ETX As Byte = 3
    Public Const ESC As Byte = &H1B            '27

    '******************************************************************************
    '
    '　機能：終了ボタン押下時の処理
    '
    '　引数：Sender : コントロール
    '      ：e      : イベント
    '
    '　備考：
    '
    '******************************************************************************
    Private Sub btn_End_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_End.Click

        ' Reached only while btn_End is enabled: a successful open turns it off and a successful
        ' close turns it back on. This call does not close the connection itself.
        Application.Exit()

    End Sub

    '******************************************************************************
    '
    '　機能：印刷状態参照処理
    '
    '　引数：Sender : コントロール
    '      ：e      : イベント
    '
    '　備考：
    '
    '******************************************************************************
    Private Sub tmrOutputResult_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrOutputResult.Tick

        ' Starts at 0, the "no print accepted" code, but it is overwritten at once by the status
        ' query.
        Dim intStatus As Integer = 0

        '印刷状態参照
        intStatus = PtLan.getOutputStatus()

        '状態表示
        Select Case intStatus

            ' Codes 0 to 3 are progress states and negative codes are printer faults. Any other
            ' value matches no case, so the previous text stays on screen.
            Case 0
                Me.txtStatus.Text = "印刷受付無し"
            Case 1
                Me.txtStatus.Text = "印刷処理中"
            Case 2
                Me.txtStatus.Text = "ラベルデータ送信中"
            Case 3
                Me.txtStatus.Text = "完了待ち"
            Case -1
                Me.txtStatus.Text = "オフライン"
            Case -2
                Me.txtStatus.Text = "ヘッドオープン"
            Case -3
                Me.txtStatus.Text = "ペーパーエンド"
            Case -4
                Me.txtStatus.Text = "リボンエンド"
            Case -5
                Me.txtStatus.Text = "センサエラー"
            Case -6
                Me.txtStatus.Text = "カバーオープン"

        End Select

    End Sub

    ''' <summary>
    ''' Same steps as btn_stop_Click: ask PtLan to stop, then repaint and pull focus back to the
    ''' form.
    ''' </summary>
    Private Sub mniStop_Click(sender As Object, e As EventArgs)
        PtLan.stop()
        Refresh()
        Activate()
        Focus()
    End Sub

    '******************************************************************************
    '
    '　機能：キャンセル中止要求
    '
    '　引数：Sender : コントロール
    '      ：e      : イベント
    '
    '　戻値：なし
    '
    '　備考：
    '
    '******************************************************************************
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        ' Only stop is left enabled while sendCancel runs, so the user cannot start a print or
        ' close the connection in the middle of a cancel.
        btn_label.Enabled = False
        btn_Cancel.Enabled = False
        btn_stop.Enabled = True
        btn_close.Enabled = False

        Dim rcvdata As ST3CLS_VB.PtReceiveData

        rcvdata.Ret = &HFF


        'キャンセル送信
        rcvdata = PtLan.sendCancel()


        '終了コード別処理
        Select Case rcvdata.Ret

            ' 252 to 255 are the same error codes that outputLabel returns. A code not listed here
            ' leaves the status text unchanged.
            Case 0
                Me.txtStatus.Text = "キャンセル完了"

            Case 252
                Me.txtStatus.Text = "未接続"

            Case 253
                Me.txtStatus.Text = "中止"

            Case 254
                Me.txtStatus.Text = "タイムアウトエラー(要切断)"

            Case 255
                Me.txtStatus.Text = "システムエラー"

        End Select

        ' btn_open and btn_End are not touched here, so they keep the disabled state that a
        ' successful open gave them.
        btn_label.Enabled = True
        btn_stop.Enabled = False
        btn_Cancel.Enabled = True
        btn_close.Enabled = True
        Me.Refresh()
        Activate()
        Focus()
    End Sub


    '******************************************************************************
    '
    '　機能：接続要求
    '
    '　引数：Sender : コントロール
    '      ：e      : イベント
    '
    '　戻値：なし
    '
    '　備考：
    '
    '******************************************************************************
    Private Sub btn_open_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_open.Click

        ' A structure local: IPaddress and Timeout are set below, while Port is set only when the
        ' port box has text.
        Dim lanParam As ST3CLS_VB.PtLanParam
        ' Used as a gate: it stays 0 unless port parsing fails, and only 0 lets open be called.
        Dim lngRet As Integer = 0
        Dim strADDRESS As String


        ' Disabled before the connect attempt so it cannot be started twice, and Refresh repaints
        ' the form before the call blocks.
        btn_open.Enabled = False
        btn_End.Enabled = False
        btn_label.Enabled = False
        btn_close.Enabled = False
        Me.Refresh()

        '接続用パラメータにセット（LAN）
        strADDRESS = txtLanIpA.Text & "." & _
                     txtLanIpB.Text & "." & _
                     txtLanIpC.Text & "." & _
                     txtLanIpD.Text

        lanParam.IPaddress = strADDRESS

        'ポート未入力の場合はポート設定を行わない
        If txtLanPort.Text <> String.Empty Then
            ' Non-numeric text and values above 32767 give a parameter error without opening. The
            ' 1 to 9999 range shown on the form is not checked here. When the field is blank, Port
            ' keeps the structure's default.
            If Not Short.TryParse(txtLanPort.Text, lanParam.Port) Then lngRet = -2
        End If

        ' 30000 ms, which is 30 seconds.
        lanParam.Timeout = 30000   'タイムアウト値(msec)


        '接続オープン
        If lngRet = 0 Then lngRet = PtLan.open(lanParam)

        '終了コード別処理
        If lngRet = 0 Then

            ' Connected: only print, cancel and close are usable until a disconnect.
            txtStatus.Text = "接続成功"
            btn_open.Enabled = False
            btn_End.Enabled = False
            btn_label.Enabled = True
            btn_Cancel.Enabled = True
            btn_close.Enabled = True

        ElseIf lngRet = -1 Then
            ' -1 comes only from open. Any return value other than 0, -1 or -2 matches no branch,
            ' so the buttons keep the disabled state set at the start.
            txtStatus.Text = "接続失敗"
            btn_open.Enabled = True
            btn_End.Enabled = True
            btn_label.Enabled = False
            btn_Cancel.Enabled = False
            btn_close.Enabled = False

        ElseIf lngRet = -2 Then
            ' -2 comes either from the port parse above or from open itself.
            txtStatus.Text = "パラメータエラー"
            btn_open.Enabled = True
            btn_End.Enabled = True
            btn_label.Enabled = False
            btn_Cancel.Enabled = False
            btn_close.Enabled = False
        End If

        Me.Refresh()
        Activate()
        Focus()
    End Sub

    '******************************************************************************
    '
    '　機能：ラベル印刷要求
    '
    '　引数：Sender : コントロール
    '      ：e      : イベント
    '
    '　戻値：なし
    '
    '　備考：
    '
    '******************************************************************************
    Private Sub btn_label_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_label.Click

        Dim appPath As String
        appPath = System.IO.Path.GetDirectoryName( _
                        System.Reflection.Assembly.GetExecutingAssembly().Location)

        '固定データ発行の処理を追加
        If rdbPrnType1.Checked = True Then
            ' The telrivia.bmp check runs in fixed-data mode because LabelData reads that file.
            ' Exiting here happens before any button or timer change, so the form state is
            ' untouched.
            If System.IO.File.Exists(appPath + "\telrivia.bmp") = False Then
                MessageBox.Show("ラベル印刷用グラフィックファイルが存在しません。", "", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                Exit Sub
            End If
        Else
            ' In the other mode, Label.txt is sent unchanged as the label data.
            If System.IO.File.Exists(appPath + "\Label.txt") = False Then
                MessageBox.Show("ラベル印刷用ファイルが存在しません。", "", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                Exit Sub
            End If
        End If

        ' Only stop stays enabled, so the running job can be stopped but not cancelled or
        ' disconnected.
        btn_label.Enabled = False
        btn_stop.Enabled = True
        btn_close.Enabled = False
        btn_Cancel.Enabled = False

        Refresh()

        ' The timer runs only for the duration of the outputLabel call and is turned off right
        ' after it returns.
        Me.tmrOutputResult.Enabled = True

        Dim rcvdata As ST3CLS_VB.PtOutputResult

        rcvdata.Ret = &HFF

        Dim binLabelData() As Byte

        If rdbPrnType1.Checked = True Then
            ' Builds the fixed command stream with the bitmap embedded in it.
            binLabelData = LabelData()
        Else
            'バイナリファイル読込
            Dim fs As New System.IO.FileStream(appPath + "\Label.txt", _
                                    System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' reader オブジェクト作成
            Dim rd As New System.IO.BinaryReader(fs)

            ' ファイルをすべてバイナリで読み込み
            binLabelData = rd.ReadBytes(CInt(fs.Length))

            '終了処理
            fs.Close()
            ' The file bytes go to the printer exactly as stored, with no encoding step.
            ' CInt(fs.Length) limits this path to files under 2 GB.
            rd.Close()
        End If

        'ラベル印刷処理
        rcvdata = PtLan.outputLabel(binLabelData)

        Me.tmrOutputResult.Enabled = False

        '終了コード別処理
        Select Case rcvdata.Ret

            ' &H1 means still in progress, &H6 and &H15 are the ACK and NAK control codes, and 252
            ' to 255 share their meanings with cancel.
            Case &H1
                txtStatus.Text = "印刷処理中"

            Case &H6
                txtStatus.Text = "ラベル印刷完了(ACK)"

            Case &H15
                txtStatus.Text = "ラベル印刷完了(NAK)"

            Case 253
                txtStatus.Text = "ラベル印刷中止"

            Case 254
                txtStatus.Text = "タイムアウトエラー(要切断)"

            Case 255
                txtStatus.Text = "システムエラー"

            Case 252
                txtStatus.Text = "未接続"

        End Select

        ' Restores the connected-state buttons whatever the result code was.
        btn_label.Enabled = True
        btn_stop.Enabled = False
        btn_close.Enabled = True
        btn_Cancel.Enabled = True
        Refresh()
        Activate()
        Focus()
    End Sub

    ''' <summary>
    ''' Returns a byte stream in three parts: Shift_JIS command text that starts with STX, the raw
    ''' bytes of telrivia.bmp, and a Shift_JIS trailer that ends with ETX.
    ''' </summary>
    Private Function LabelData() As Byte()

        Dim strBuffer As String
        Dim STX As String
        Dim ESC As String
        Dim ETX As String
        Dim sndData As Byte()
        Dim picData As Byte()
        Dim picEndData As Byte()
        Dim rtnData As Byte()
        Dim bitmapPath As String
        Dim appPath As String
        Dim ms As System.IO.FileStream

        STX = Chr(&H2)
        ESC = Chr(&H1B)
        ETX = Chr(&H3)

        appPath = System.IO.Path.GetDirectoryName( _
                        System.Reflection.Assembly.GetExecutingAssembly().Location)

        bitmapPath = appPath & "\telrivia.bmp"

        strBuffer = STX

        strBuffer = strBuffer & ESC & "A"
        strBuffer = strBuffer & ESC & "A1V00424H0400"
        strBuffer = strBuffer & ESC & "KC1"
        strBuffer = strBuffer & ESC & "V0030" & ESC & "H0010"
        strBuffer = strBuffer & ESC & "FW0202V0389H0389"

        strBuffer = strBuffer & ESC & "V0140" & ESC & "H0040" & ESC & "P00" & ESC & "L0102"
        strBuffer = strBuffer & ESC & "K9B商品コード"

        strBuffer = strBuffer & ESC & "V0140" & ESC & "H0240" & ESC & "P00" & ESC & "L0102"
        strBuffer = strBuffer & ESC & "X22,SAT123"

        strBuffer = strBuffer & ESC & "V0200" & ESC & "H0040" & ESC & "P00" & ESC & "L0102"
        strBuffer = strBuffer & ESC & "K9B商品名"

        strBuffer = strBuffer & ESC & "V0200" & ESC & "H0240" & ESC & "P00" & ESC & "L0102"
        strBuffer = strBuffer & ESC & "X22,SG408R"

        strBuffer = strBuffer & ESC & "V0284" & ESC & "H0100"
        strBuffer = strBuffer & ESC & "D102080*SAT123*"

        strBuffer = strBuffer & ESC & "%0" & ESC & "V0370" & ESC & "H0100" & ESC & "P00" & ESC & "L0101"
        strBuffer = strBuffer & ESC & "X22,*SAT123*"
        strBuffer = strBuffer & ESC & "%0" & ESC & "V0060" & ESC & "H0080"
        ' The bitmap file length is written as at least five zero-padded digits. For example, a
        ' 1234-byte file gives "GM01234,"; files longer than 99999 bytes give more digits. The
        ' length comes from the same file that is read below, so the stated and embedded sizes
        ' agree.
        strBuffer = strBuffer & ESC & "GM" & Format(FileLen(bitmapPath), "00000") & ","

        'バイナリデータ設定
        sndData = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(strBuffer)

        'グラフィックデータ読込み
        ms = New System.IO.FileStream(bitmapPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        ' ReDim to Length - 1 allocates exactly Length elements, so the whole file is read into
        ' one array.
        ReDim picData(CInt(ms.Length - 1))
        ms.Read(picData, 0, picData.Length)
        ms.Close()

        'バッファ
        strBuffer = ESC & "Q1"
        strBuffer = strBuffer & ESC & "Z"
        strBuffer = strBuffer & ETX

        'バイナリデータ設定
        picEndData = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(strBuffer)

        '3つの配列をくっつけてrtnDataに入れる
        '配列の大きさを再定義する
        ReDim rtnData(sndData.Length + picData.Length + picEndData.Length - 1)

        '各配列をrtnDataにコピー
        Array.Copy(sndData, 0, rtnData, 0, sndData.Length)
        ' Offsets worked through: with 300 command bytes and a 1234-byte bitmap, the bitmap starts
        ' at index 300, and the 6-byte trailer (ESC Q1 ESC Z ETX) starts at 1534, giving 1540
        ' bytes in total.
        Array.Copy(picData, 0, rtnData, sndData.Length, picData.Length)
        Array.Copy(picEndData, 0, rtnData, sndData.Length + picData.Length, picEndData.Length)
        Return rtnData

    End Function

    ''' <summary>
    ''' Turns each Shift_JIS double-byte character into the four hex digits of its JIS code and
    ''' joins the results. For example, 0x889F becomes "3021".
    ''' </summary>
    Private Function KanjiConv(ByVal strSiftJis As String) As String

        Dim W_lefData As Byte
        Dim W_rigData As Byte
        Dim W_kanData As String
        Dim i As Integer
        Dim strBuffer As String = String.Empty

        For i = 1 To Len(strSiftJis)

            ' For a double-byte character, Asc gives a negative Integer, so Hex returns eight
            ' digits such as "FFFF889F". Substring(4, 4) then keeps the low four, "889F".
            W_kanData = Hex(Asc(Mid(strSiftJis, i, 1)))
            W_kanData = W_kanData.Substring(4, 4)

            If W_kanData = "20" Then
                Exit For
            End If

            W_lefData = CByte(Val("&h" & Mid(W_kanData, 1, 2)))
            W_rigData = CByte(Val("&h" & Mid(W_kanData, 3, 2)))

            ' Lead bytes from 0xE0 up are moved down by 64 to close the 0xA0 to 0xDF gap, so the
            ' lead values run on without a break.
            If W_lefData >= 224 Then
                W_lefData = CByte(W_lefData - 64)
            End If

            ' Each lead byte covers two JIS rows starting at 0x21. For 0x88, (136 - 129) * 2 + 33
            ' = 47, which is 0x2F.
            W_lefData = CByte((W_lefData - 129) * 2 + 33)

            ' 0x7F is never a trail byte, so trail bytes above it are shifted down by one to close
            ' the gap.
            If W_rigData > 127 Then
                W_rigData = CByte(W_rigData - 1)
            End If

            ' After that shift, a trail above 157 belongs to the second row of the pair. For 0x9F,
            ' the value 158 becomes row 0x30, column 158 - 125 = 33, which is 0x21.
            If W_rigData > 157 Then
                W_lefData = CByte(W_lefData + 1)
                W_rigData = CByte(W_rigData - 125)
            Else
                W_rigData = CByte(W_rigData - 31)
            End If

            ' JIS bytes fall between 0x21 and 0x7E, so each Hex call yields exactly two digits.
            strBuffer = strBuffer & Hex(W_lefData) & Hex(W_rigData)

        Next

        KanjiConv = strBuffer

    End Function

    '******************************************************************************
    '
    '　機能：切断要求
    '
    '　引数：Sender : コントロール
    '      ：e      : イベント
    '
    '　戻値：なし
    '
    '　備考：
    '
    '******************************************************************************
    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_close.Click

        Dim Ret As Boolean = False

        ' Every button is disabled while close runs, so nothing else can reach PtLan during the
        ' disconnect.
        btn_open.Enabled = False
        btn_End.Enabled = False
        btn_label.Enabled = False
        btn_stop.Enabled = False
        btn_Cancel.Enabled = False
        btn_close.Enabled = False
        Me.Refresh()


        '接続クローズ
        Ret = PtLan.close()

        '終了コード別処理
        If Ret = True Then
            txtStatus.Text = "切断成功"
            btn_open.Enabled = True
            btn_End.Enabled = True
            btn_label.Enabled = False
            btn_stop.Enabled = False
            btn_Cancel.Enabled = False
            btn_close.Enabled = False
            Refresh()
        ElseIf Ret = False Then
            ' On failure the connection is treated as still open, so the connected-state buttons
            ' come back along with stop.
            txtStatus.Text = "切断失敗"
            btn_open.Enabled = False
            btn_End.Enabled = False
            btn_label.Enabled = True
            btn_stop.Enabled = True
            btn_Cancel.Enabled = True
            btn_close.Enabled = True
            Refresh()
        End If

        Activate()
        Focus()
    End Sub

    ''' <summary>
    ''' Enabled only while cancel or print is in progress. The buttons are restored by those
    ''' handlers once their blocking call returns, not here.
    ''' </summary>
    Private Sub btn_stop_Click(sender As Object, e As EventArgs) Handles btn_stop.Click
        PtLan.stop()
        Refresh()
        Activate()
        Focus()
    End Sub

    Private Sub rdbPrnType1_CheckedChanged(sender As Object, e As EventArgs) Handles rdbPrnType1.CheckedChanged

    End Sub
End Class
