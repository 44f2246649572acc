' Compares the PC clock with a time value fetched over HTTP from the URLs listed in CBURLList,
' keeps the difference in seconds in NLagTime, and shows both clocks on every timer tick.
' Timer1_Tick drives the display and decides when to fetch: automatically once dTNextTime has
' passed, or by re-enabling the manual button. GetLagTime tries the list entries in turn until one
' succeeds, then ShowLagTime reports the difference and SetNextTime schedules the next fetch.
' Checkbox states are loaded from My.Settings on load and saved back on close.
Imports System.Net
Imports System.Security.Principal

Public Class Form1

    ''' <summary>
    ''' Time after which a new fetch is due; it is set to Now at load, so the first tick already
    ''' qualifies.
    ''' </summary>
    Dim dTNextTime As DateTime
    ''' <summary>
    ''' Server time minus PC time in seconds, so a positive value means the PC is behind; it stays 0
    ''' until a fetch succeeds.
    ''' </summary>
    Dim NLagTime As Double = 0

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '初期設定
        CBURLList.Text = CBURLList.Items(0)
        dTNextTime = Now()
        LLagTime.Text = "時刻データが未取得です。"
        ' CheckedChanged fires only when the value actually changes, so the handler texts update
        ' only if the saved value differs from the designer value.
        CBShowMill.Checked = My.Settings.CBMill
        CBShowPC.Checked = My.Settings.CBPC
        CBAutoCheck.Checked = My.Settings.CBAuto

    End Sub

    Private Sub Form1_Close(sender As Object, e As EventArgs) Handles MyBase.FormClosing
        ' Settingsに設定を記録する
        My.Settings.CBMill = CBShowMill.Checked
        My.Settings.CBPC = CBShowPC.Checked
        My.Settings.CBAuto = CBAutoCheck.Checked

    End Sub


    Private Sub CBShowMill_CheckedChanged(sender As Object, e As EventArgs) Handles CBShowMill.CheckedChanged
        '表示時刻の秒座標を切り替える
        If CBShowMill.Checked = True Then
            CBShowMill.Text = "ミリ秒表示する"
        Else
            CBShowMill.Text = "ミリ秒表示しない"
        End If

    End Sub

    Private Sub CBShowPC_CheckedChanged(sender As Object, e As EventArgs) Handles CBShowPC.CheckedChanged
        'PC時刻の表示を切り替える
        If CBShowPC.Checked = True Then
            CBShowPC.Text = "PC時刻を表示する"
            GBPCTime.Visible = True
            ' The form height switches between its maximum and minimum sizes so the PC time group
            ' is shown or cut off.
            Me.Height = Me.MaximumSize.Height
        Else
            CBShowPC.Text = "PC時刻を表示しない"
            GBPCTime.Visible = False
            Me.Height = Me.MinimumSize.Height

        End If

    End Sub

    Private Sub CBAutoCheck_CheckedChanged(sender As Object, e As EventArgs) Handles CBAutoCheck.CheckedChanged
        '時刻の自動更新を切り替える
        If CBAutoCheck.Checked = True Then
            CBAutoCheck.Text = "時刻の自動更新する"
        Else
            CBAutoCheck.Text = "時刻の自動更新しない"
        End If
    End Sub

    'タイマーが発火したら、時刻を表示する
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' NICT時刻を表示する
        Call ShowNictTime()
        Call ShowPCTime()

        'NextTimeと現在時刻を比較して、NextTimeより新しくなっていたら時刻を更新する
        '自動更新OFFの場合の処理（手動更新ボタンを有効化する）
        If CBAutoCheck.Checked = False Then
            ' A failed manual fetch leaves dTNextTime in the past, so the button disabled by the
            ' click is re-enabled on the next tick.
            If dTNextTime < Now() Then
                BGetLagTime.Enabled = True
            End If

            '自動更新ON（NICT時刻を取得する）
        Else
            If dTNextTime < Now() Then
                '取得に失敗しても毎回接続しないよう、1分後を次の更新時刻にしておく（成功すればSetNextTimeで翌日になる）
                dTNextTime = Now.AddMinutes(1)
                Call GetLagTime()

            End If
        End If

    End Sub

    Public Sub GetLagTime()
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse
        Dim i As Integer

        'まず取得中であることをアナウンスする
        LLagTime.Text = "ただいま時刻を取得しています"

        '指定回数繰り返し時刻を取得する
        For i = 0 To 3
            '指定したURL（CBURLList）からrequestを作成する
            request = WebRequest.Create(CBURLList.Items(i))
            ' This is cleared before each attempt so Finally closes only this attempt's response.
            response = Nothing

            Try
                '時刻の取得
                response = request.GetResponse()

                'status が200（成功）の場合
                If response.StatusCode = HttpStatusCode.OK Then

                    Dim stm As System.IO.Stream = response.GetResponseStream()
                    Dim sr As New System.IO.StreamReader(stm)

                    Dim aResults As String
                    Dim aLines As String()

                    '取得したデータを改行位置で配列に区切り、時刻を求める
                    aResults = sr.ReadToEnd()
                    ' The body is split on LF, and the fourth line is used as a seconds count,
                    ' converted from the string by the addition below. Example: if the value plus
                    ' 32400 is 36000.5 s into the day and the PC is at 36000.0, then
                    ' (36000.5+43200−36000) Mod 86400 − 43200 = 0.5, so the PC is 0.5 s behind.
                    aLines = Split(aResults, vbLf)

                    'ズレ秒数を求める（日付をまたいでも±12時間に収める）
                    NLagTime = (aLines(3) + 9 * 60 * 60 + 12 * 60 * 60 - Now.TimeOfDay.TotalSeconds) Mod (24 * 60 * 60) - 12 * 60 * 60

                    'ストリームを閉じる
                    sr.Close()
                    ' Exit For below still passes through Finally, which closes the response.
                    stm.Close()

                    '時刻差を表示する
                    Call ShowLagTime()

                    'NextTimeに次の更新時刻を設定する
                    Call SetNextTime()

                    '時刻取得が完了したので、ループを抜ける
                    Exit For

                End If

            Catch ex As WebException
                ' A later successful attempt in the same loop overwrites this message through
                ' ShowLagTime.
                LLagTime.Text = "時刻の取得に失敗しました。"
                If ex.Status = WebExceptionStatus.ProtocolError Then
                    ' A protocol error carries the server's error response; its status goes to
                    ' debug output and the response is closed.
                    Dim errRes As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                    If errRes IsNot Nothing Then
                        Debug.Print(CStr(errRes.StatusCode))
                        errRes.Close()
                    End If

                    'クエリが失敗していたら、次のタグを取得する（何もしないでいい）

                End If
            Finally
                If response IsNot Nothing Then response.Close()
            End Try


        Next


    End Sub


    'NextTimeに次の更新時刻を設定する
    Public Sub SetNextTime()

        ' After a success the next fetch is a day away, replacing the one-minute retry set in
        ' Timer1_Tick.
        dTNextTime = Now.AddDays(1)
        GBNictTime.Text = "現在時刻(nict.go.jp)(次接続" & dTNextTime.ToString("MM月dd日HH時mm分") & ")"

    End Sub

    'Nict取得ボタンが押された場合、手動で時刻を取得する
    Private Sub BGetLagTime_Click(sender As Object, e As EventArgs) Handles BGetLagTime.Click

        Call GetLagTime()
        ' The button is disabled whatever the outcome; Timer1_Tick enables it again once
        ' dTNextTime has passed.
        BGetLagTime.Enabled = False

    End Sub

    Public Sub ShowTime(ByRef LOutput As Label, ByVal dT As DateTime)
        '表示時刻の秒座標を切り替える
        If CBShowMill.Checked = True Then
            LOutput.Text = dT.ToString("HH時mm分ss秒fff")
        Else
            LOutput.Text = dT.ToString("HH時mm分ss秒")
        End If

    End Sub

    Public Sub ShowNictTime()
        ' The server clock is not fetched each tick; it is derived as the PC clock plus the stored
        ' lag.
        Call ShowTime(LNictTime, Now.AddSeconds(NLagTime))
    End Sub

    Public Sub ShowPCTime()
        Call ShowTime(LPCTime, Now)
    End Sub

    '遅れ時間を分かりやすくして、表示する
    Public Sub ShowLagTime()

        ' The test uses the raw value, so a lag of 0.0004 prints as 0.000 with the "behind"
        ' wording.
        If NLagTime > 0 Then
            LLagTime.Text = NLagTime.ToString("F3") & " 秒遅れています。"
        ElseIf NLagTime < 0 Then
            LLagTime.Text = (-NLagTime).ToString("F3") & " 秒進んでいます。"
        Else
            LLagTime.Text = "合っています"
        End If

    End Sub

    'Nict時刻を設定する（要管理者権限）
    Private Sub BSetPCTime_Click(sender As Object, e As EventArgs) Handles BSetPCTime.Click

        Dim newTime As DateTime
        Dim userIden As WindowsIdentity
        Dim userPrin As WindowsPrincipal
        Dim isAdministrator As Boolean

        userIden = WindowsIdentity.GetCurrent()
        userPrin = New WindowsPrincipal(userIden)

        isAdministrator = userPrin.IsInRole(WindowsBuiltInRole.Administrator)

        '管理者権限の確認
        If isAdministrator Then
            ' Rebuilding the DateTime below drops the fractional seconds, so the clock is set to a
            ' whole second.
            newTime = Now.AddSeconds(NLagTime)
            'OSのPC時刻に設定
            TimeOfDay = New DateTime(newTime.Year, newTime.Month, newTime.Day, newTime.Hour, newTime.Minute, newTime.Second)
            ' The lag is zeroed because the PC clock is taken to match the server now, until the
            ' next fetch measures it again.
            NLagTime = 0
            Call ShowLagTime()

        Else
            MsgBox("管理者権限がありません。")
        End If

    End Sub


End Class
