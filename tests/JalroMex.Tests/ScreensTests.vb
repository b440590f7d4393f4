' The session and elective choosers, the support window, the filtering text box.
Public Class ScreensTests
    ' Sessions 1..n as the program makes them, no print flags yet.
    Private Sub SetSessions(ByVal n As Integer)
        ' Clears all tables, then sizes Sessions to 0..n and initialises each entry. Each test
        ' sizes gintPrnOptJyu itself; leaving only element 0 means no session is flagged for
        ' printing.
        subInitTBL()
        LastSessionIndex = n
        ReDim Sessions(n)
        InitTbJYUGYO(Sessions)
        ReDim PrintSettings.gintPrnOptJyu(0)
    End Sub

    <Fact>
    Public Sub JyuSenWritesTheTickedSessions()
        SetSessions(3)
        ' Session 2 is flagged before the form is shown, so its box should open already ticked.
        ReDim PrintSettings.gintPrnOptJyu(3)
        PrintSettings.gintPrnOptJyu(2).FLG = 1
        Dim f As New frmJyuSen
        f.Show()
        Assert.True(f.chkSenPrn3(2).Checked)
        f.chkSenPrn3(3).Checked = True
        f.cmdOK.PerformClick()
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Assert.True(f.IsDisposed)
        Assert.Equal({0, 1, 1}, {1, 2, 3}.Select(Function(i) PrintSettings.gintPrnOptJyu(i).FLG))
        ' Element 0 is expected to hold how many sessions are flagged, here 2 and 3.
        Assert.Equal(2, PrintSettings.gintPrnOptJyu(0).iNum)
    End Sub

    <Fact>
    Public Sub JyuSenRefusesMoreThanFiftyAndCancelWritesNothing()
        ' gintPrnOptJyu keeps only element 0 here, so the form has no prior flags to show.
        SetSessions(51)
        Dim f As New frmJyuSen
        f.Show()
        For i As Integer = 1 To 51
            f.chkSenPrn3(i).Checked = True
        Next
        ' Fifty-one ticks is one more than the limit. The OK button shows the message, sets
        ' DialogResult to Cancel and leaves the form open.
        Dim shown = MsgBoxes.Answer(Sub() f.cmdOK.PerformClick())
        Assert.Equal({"選択授業へ変換できる項目数は、50項目までです。"}, shown)
        Assert.Equal(DialogResult.Cancel, f.DialogResult)
        Assert.False(f.IsDisposed)
        f.chkSenPrn3(1).Checked = False
        f.cmdCancel.PerformClick()
        Assert.True(f.IsDisposed)
        ' Session 1's flag is still 1 after its box was unticked and Cancel pressed, so Cancel
        ' does not write the boxes back.
        Assert.Equal(1, PrintSettings.gintPrnOptJyu(1).FLG)
    End Sub

    <Fact>
    Public Sub SenCheckListsTheElectives()
        SetSessions(0)
        ChoiceCount = 2
        ReDim Sentaku(2)
        InitTbGOUDO(Sentaku)
        Sentaku(2).strName = "芸術"
        Dim f = frmSenCheck.Instance
        f.Show()
        ' The check boxes are indexed by elective number, so the upper bound equals ChoiceCount
        ' and index 0 is unused.
        Assert.Equal(2, UBound(f.chkSenPrn3))
        Assert.Contains("芸術", f.chkSenPrn3(2).Text)
        f.chkSenPrn3(2).Checked = True
        f.cmdOK.PerformClick()
        Assert.True(f.IsDisposed)
        Assert.Equal(1, PrintSettings.gintPrnOptJyu(2).FLG)
    End Sub

    <Fact>
    Public Sub AboutSupportShowsTheTrialTextAndTheReleaseIsRefused()
        gintUpdateFlg = 0
        Dim f As New FrmAboutSupport
        f.Show()
        Assert.Equal("製品版ではここにライセンスキーの" & vbCrLf & "一部が表示されます。", f.LabelLicense.Text)
        ' More than one message may appear, so only the last one is checked.
        Dim shown = MsgBoxes.Answer(Sub() f.ButtonLicenseRelease.PerformClick())
        Assert.Equal("ライセンスキーの使用を解除できませんでした。", shown.Last)
        f.Close()
    End Sub

    <Fact>
    Public Sub TextBoxDropsLineBreaksQuotesAndCommasByForm()
        ' The same text box refuses commas on a plain form but accepts them inside frmSetteiWZ, so
        ' the host form decides the comma rule.
        Dim f As New Form, s As New frmSetteiWZ
        Dim t As New REMOVEcrlfTextBox, u As New REMOVEcrlfTextBox
        f.Controls.Add(t) : s.Controls.Add(u)
        f.Show() : s.Show()
        ' Setting Text strips the quotes and the line break at once.
        t.Text = """1年"" A" & vbCrLf
        Assert.Equal("1年 A", t.Text)
        Dim shown = MsgBoxes.Answer(Sub() t.Text = "1,2")
        Assert.Equal({"データにコンマ文字を含めることはできません。"}, shown)
        Assert.Equal("12", t.Text)
        u.Text = "1,2"
        Assert.Equal("1,2", u.Text)
        f.Close() : s.Close()
    End Sub
End Class
