' Drives Form1 as a user does (run under Xvfb with TZ=Asia/Tokyo). Its fetches reach the time
' stand-in of stubs/ through a proxy on 127.0.0.1; each test ends the server it started.
Public Class Form1Tests
    Implements IDisposable

    Private server As NictTimeServer
    Private form As Form1

    ' Starts the time stand-in at the given offset and shows a Form1 with the check boxes as they
    ' first are (an earlier test's settings set aside).
    Private Sub Open(offsetSeconds As Double)
        server = New NictTimeServer(0, offsetSeconds)
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", server.Port)
        form = New Form1()
        form.Show()
        SetBoxes(False, True, False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        server.Stop()
    End Sub

    Private Function Ctl(Of T As Control)(name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    Private Sub SetBoxes(mill As Boolean, pc As Boolean, auto As Boolean)
        Ctl(Of CheckBox)("CBShowMill").Checked = mill
        Ctl(Of CheckBox)("CBShowPC").Checked = pc
        Ctl(Of CheckBox)("CBAutoCheck").Checked = auto
    End Sub

    ' Pumps the message loop, so that the timer ticks, until the condition holds or 10 s pass.
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim limit As DateTime = Now.AddSeconds(10)
        Do Until condition() OrElse Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ' Clicks 手動更新する once the timer has enabled it, and returns the lag's text.
    Private Function FetchByHand() As String
        Dim button As Button = Ctl(Of Button)("BGetLagTime")
        Assert.True(WaitFor(Function() button.Enabled))
        button.PerformClick()
        Return Ctl(Of Label)("LLagTime").Text
    End Function

    ' Points CBURLList's items at another path of the stand-in (one that it answers 404, say).
    Private Sub ReplaceInUrls(oldPath As String, newPath As String)
        Dim urls As ComboBox.ObjectCollection = Ctl(Of ComboBox)("CBURLList").Items
        For i As Integer = 0 To urls.Count - 1
            urls(i) = urls(i).Replace(oldPath, newPath)
        Next
    End Sub

    <Theory>
    <InlineData(30, " 秒遅れています。")>
    <InlineData(-30, " 秒進んでいます。")>
    Public Sub ManualFetchShowsTheLagAndTheNextFetch(offsetSeconds As Double, tail As String)
        Open(offsetSeconds)
        Dim lag As String = FetchByHand()
        Assert.EndsWith(tail, lag)
        Assert.InRange(Val(lag), Math.Abs(offsetSeconds) - 1, Math.Abs(offsetSeconds) + 1)
        Assert.Contains("次接続" & Now.AddDays(1).ToString("MM月dd日"), Ctl(Of GroupBox)("GBNictTime").Text)
        Assert.False(Ctl(Of Button)("BGetLagTime").Enabled)
    End Sub

    ' The stand-in 1 s past the midnight nearer to the PC clock's time of day.
    <Fact>
    Public Sub ALagAcrossMidnightIsNotADayOff()
        Dim pcSeconds As Double = Now.TimeOfDay.TotalSeconds
        Dim offsetSeconds As Double = If(pcSeconds < 12 * 60 * 60, -pcSeconds - 1, 24 * 60 * 60 - pcSeconds + 1)
        Open(offsetSeconds)
        Assert.InRange(Val(FetchByHand()), Math.Abs(offsetSeconds) - 1, Math.Abs(offsetSeconds) + 1)
    End Sub

    <Fact>
    Public Sub AutomaticUpdateFetchesOnATick()
        Open(30)
        Ctl(Of CheckBox)("CBAutoCheck").Checked = True
        Assert.True(WaitFor(Function() Ctl(Of Label)("LLagTime").Text.EndsWith(" 秒遅れています。")))
    End Sub

    ' After a failed automatic fetch the next ticks don't fetch again at once, even from a server
    ' that answers again.
    <Fact>
    Public Sub AFailedAutomaticFetchIsNotRepeatedOnEveryTick()
        Open(30)
        ReplaceInUrls("/cgi-bin/ntp", "/cgi-bin/none")
        Ctl(Of CheckBox)("CBAutoCheck").Checked = True
        Assert.True(WaitFor(Function() Ctl(Of Label)("LLagTime").Text = "時刻の取得に失敗しました。"))
        ReplaceInUrls("/cgi-bin/none", "/cgi-bin/ntp")
        Dim oneSecondOn As DateTime = Now.AddSeconds(1)
        WaitFor(Function() Now > oneSecondOn)
        Assert.Equal("時刻の取得に失敗しました。", Ctl(Of Label)("LLagTime").Text)
    End Sub

    <Fact>
    Public Sub AnErrorStatusForEveryUrlShowsTheFailure()
        Open(0)
        ReplaceInUrls("/cgi-bin/ntp", "/cgi-bin/none")
        Assert.Equal("時刻の取得に失敗しました。", FetchByHand())
    End Sub

    <Fact>
    Public Sub MillisecondsAreShownOnlyWhileChecked()
        Open(0)
        Dim nictTime As Label = Ctl(Of Label)("LNictTime")
        Ctl(Of CheckBox)("CBShowMill").Checked = True
        Assert.True(WaitFor(Function() nictTime.Text Like "##時##分##秒###"))
        Ctl(Of CheckBox)("CBShowMill").Checked = False
        Assert.True(WaitFor(Function() nictTime.Text Like "##時##分##秒"))
    End Sub

    <Fact>
    Public Sub PCTimeBoxShowsTheGroupAndSetsTheHeight()
        Open(0)
        Ctl(Of CheckBox)("CBShowPC").Checked = False
        Assert.False(Ctl(Of GroupBox)("GBPCTime").Visible)
        Assert.Equal(163, form.Height)
        Ctl(Of CheckBox)("CBShowPC").Checked = True
        Assert.True(Ctl(Of GroupBox)("GBPCTime").Visible)
        Assert.Equal(216, form.Height)
    End Sub

    <Fact>
    Public Sub CheckBoxesComeBackInTheNextForm()
        Open(0)
        SetBoxes(True, False, True)
        form.Close()
        form = New Form1()
        form.Show()
        Assert.True(Ctl(Of CheckBox)("CBShowMill").Checked)
        Assert.False(Ctl(Of CheckBox)("CBShowPC").Checked)
        Assert.True(Ctl(Of CheckBox)("CBAutoCheck").Checked)
    End Sub

    ' As root, which CI is: the clock's stand-in takes the time, and the lag is zeroed.
    <Fact>
    Public Sub SettingThePCClockZeroesTheLag()
        Open(30)
        FetchByHand()
        Ctl(Of Button)("BSetPCTime").PerformClick()
        Assert.Equal("合っています", Ctl(Of Label)("LLagTime").Text)
    End Sub

End Class
