''' <summary>The web-update tab's key check and the layout tab's order sample.</summary>
Public Class WebUpdateAndLayoutTests

    <Fact>
    Public Sub WebUpdateTabAsksForTheKeyAndClearsTheStoredOneEveryTime()
        Store("RegistKey", "1234-5678")
        Dim f = Open()

        ' Selecting tab 4 asks for the key and blanks the stored key.
        Assert.Equal({"キー登録が必要です。"}, Messages(Sub() f.TabControl1.SelectedIndex = 4))
        Assert.Equal("", Stored("RegistKey"))
        f.TabControl1.SelectedIndex = 0
        ' Leaving the tab and selecting it again asks once more.
        Assert.Equal({"キー登録が必要です。"}, Messages(Sub() f.TabControl1.SelectedIndex = 4))
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub EachLayoutShowsItsOrderOfQuestionsAndAnswers()
        ' These settings start in questions-only order.
        Store("rdoKougo", 0, "rdoMondaiOnly", 1)
        Dim f = Open()
        Dim sample = Function() f.rchJunjoSample.Text.Split(ChrW(10))

        Assert.Equal({"問題1", "問題2", "問題3"}, sample())
        f.TabControl1.SelectedIndex = 2
        f.rdoKougo.PerformClick()
        Assert.Equal({"問題1", "解答1", "問題2", "解答2", "問題3", "解答3"}, sample())
        ' The picture boxes are clicked by raising their protected OnClick through reflection.
        Raise(f.picBetubetu, "OnClick", EventArgs.Empty)
        Assert.Equal({"問題1", "問題2", "問題3", "解答1", "解答2", "解答3"}, sample())
        Raise(f.picKaitouOnly, "OnClick", EventArgs.Empty)
        Assert.Equal({"解答1", "解答2", "解答3"}, sample())
        f.btnCan.PerformClick()
    End Sub

End Class
