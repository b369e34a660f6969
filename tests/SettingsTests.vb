''' <summary>The options dialog shows, checks and saves the stored settings.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub StartShowsEveryStoredSetting()
        Dim sDir = NewFolder()
        ' Each radio pair is stored with one side 1 and the other 0. The list entry names an
        ' Ichitaro template, so the list must be built for Ichitaro before that item can be
        ' selected.
        Store("txtDir2005", sDir, "chk2005", 1, "chkUpdate2005", 1, "rdoWord", 0, "rdoIchitaro", 1,
              "lboxSelectFormat", "B4縦.jtt", "rdoAuto", 0, "rdoManual", 1, "chkOPutMemo", 1,
              "chkOPutNendo", 0, "rdoMondaiOnly", 1, "chkHistory", 0, "rdoPreDspOFF", 1,
              "rdoUpdateManual", 1, "rdoTargetNotAll", 1, "rdoUpdateFileParts", 1,
              "chkUpdateFilePDF", 0, "chkUseProxy", 1, "txtProxyURL", "proxy.example", "nudProxyPort", 8080)
        Dim failure As Exception = Nothing
        ' Main does not return until the form closes, so the checks run from a timer tick on the
        ' UI thread. The tick waits until the form is visible, stops itself so it runs only once,
        ' and then clicks Cancel so Main can return.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    Dim f = Application.OpenForms.OfType(Of frmOption)().FirstOrDefault()
                    If f Is Nothing OrElse Not f.Visible Then Exit Sub
                    timer.Stop()
                    Try
                        ShowsTheStoredSettings(f, sDir)
                    Catch ex As Exception
                        ' A failed assertion is held here and rethrown after Main returns, so the
                        ' form is still closed by Cancel first.
                        failure = ex
                    End Try
                    f.btnCan.PerformClick()
                End Sub
            timer.Start()
            mdlCommon.Main()
        End Using
        If failure IsNot Nothing Then Throw failure
    End Sub

    Private Sub ShowsTheStoredSettings(f As frmOption, sDir As String)
        Assert.Equal(5, f.TabControl1.TabPages.Count)
        Assert.Equal(sDir, f.txtDir2005.Text)
        Assert.True(f.chk2005.Checked And f.chkUpdate2005.Checked And f.rdoIchitaro.Checked And f.rdoManual.Checked)
        ' The items keep the ordinal order that SetPaperSizeList gives them.
        Assert.Equal({"A4横段組.jtt", "A4縦.jtt", "A4縦段組.jtt", "B4横.jtt", "B4横段組.jtt", "B4縦.jtt", "B4縦段組.jtt", "B5横.jtt", "B5縦.jtt"}, f.lboxSelectFormat.Items.Cast(Of String)())
        Assert.Equal("B4縦.jtt", f.lboxSelectFormat.SelectedItem)
        ' chkOPutFileNo was never stored, so it keeps the checked state the designer gave it.
        Assert.True(f.chkOPutMemo.Checked And Not f.chkOPutNendo.Checked And f.chkOPutFileNo.Checked)
        Assert.True(f.rdoMondaiOnly.Checked And Not f.chkHistory.Checked And f.rdoPreDspOFF.Checked)
        Assert.True(f.rdoUpdateManual.Checked And f.rdoTargetNotAll.Checked And f.rdoUpdateFileParts.Checked)
        Assert.False(f.chkUpdateFilePDF.Checked)
        Assert.True(f.chkUseProxy.Checked)
        Assert.Equal("proxy.example", f.txtProxyURL.Text)
        ' NumericUpDown.Value is a Decimal, hence the 8080D.
        Assert.Equal(8080D, f.nudProxyPort.Value)
    End Sub

    <Fact>
    Public Sub OkSavesTheSettingsReloadsThemAndCloses()
        Dim sDir = NewFolder()
        Store("txtDir2016", "", "chk2016", 1)
        Dim f = Open()
        ' The folder is padded with spaces, yet the stored value below equals sDir, so OK stores
        ' the trimmed text.
        f.txtDir2003.Text = "  " & sDir & " "
        f.chk2003.Checked = True
        f.nudProxyPort.Value = 3128
        f.lboxSelectFormat.SelectedItem = "B5縦.dot"

        Assert.Empty(Messages(Sub() f.btnOK.PerformClick()))

        Assert.False(f.Visible)
        Assert.True(pb_bConfigWriteSuccess)
        Assert.Equal(sDir, Stored("txtDir2003"))
        Assert.Equal(1, Stored("chk2003"))
        ' chk2004 was neither stored nor ticked but is written as 0, because every field is
        ' written.
        Assert.Equal(0, Stored("chk2004"))
        Assert.Equal(3128, Stored("nudProxyPort"))
        Assert.Equal("B5縦.dot", Stored("lboxSelectFormat"))
        ' After saving, the settings are read back into strctMySubject: the 2003 folder arrives
        ' lower-cased in slot 3, and the list selection becomes the default template.
        Assert.Equal(sDir.ToLower, strctMySubject.sDataDir(3))
        Assert.Equal("B5縦.dot", strctMySubject.sDefTemplate)
    End Sub

    <Fact>
    Public Sub OkRefusesBadInputAndKeepsTheDialogOpen()
        Store("txtDir2016", "", "chk2016", 1)
        Dim f = Open()
        Dim shown As List(Of String)

        ' Each bad input is cleared before the next one is tried, so every click meets one
        ' refusal. SelectedIndex shows which tab is brought forward: 0 for folders, 3 for years
        ' and 4 for updates.
        f.txtDir2003.Text = IO.Path.Combine(TempRoot, "missing")
        shown = Messages(Sub() f.btnOK.PerformClick())
        Assert.Equal({"設定したデータフォルダは存在しません。"}, shown)
        Assert.Equal(0, f.TabControl1.SelectedIndex)
        Assert.Same(f.txtDir2003, f.ActiveControl)
        f.txtDir2003.Text = ""

        f.chkUseProxy.Checked = True
        For Each sProxy In {" ", "bad host"}
            f.txtProxyURL.Text = sProxy
            ' Both a blank host and a host containing a space are refused.
            Assert.Equal({"プロキシサーバーが正しく指定されていません。"}, Messages(Sub() f.btnOK.PerformClick()))
        Next
        f.chkUseProxy.Checked = False

        f.chk2016.Checked = False
        shown = Messages(Sub() f.btnOK.PerformClick())
        Assert.Equal({"検索対象とする年度が選択されていません。" & vbCrLf & "いずれかの年度にチェックを入れてください。"}, shown)
        Assert.Equal(3, f.TabControl1.SelectedIndex)
        f.chk2016.Checked = True

        f.rdoUpdateFileParts.Checked = True
        For Each chk In {f.chkUpdateFileWord, f.chkUpdateFileIchitaro, f.chkUpdateFilePDF, f.chkUpdateFileTXT, f.chkUpdateFileTXT0}
            chk.Checked = False
        Next
        shown = Messages(Sub() f.btnOK.PerformClick())
        ' Only the last message shown is checked here.
        Assert.Equal("Webアップデート対象とするファイルが選択されていません。" & vbCrLf & "いずれかのファイルにチェックを入れてください。", shown.Last())
        Assert.Equal(4, f.TabControl1.SelectedIndex)

        Assert.True(f.Visible)
        ' The refusals wrote nothing, so this value is still absent.
        Assert.Null(Stored("chkUpdateFileWord"))
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub OkWhenTheSettingsCannotBeWrittenShowsAnErrorAndStaysOpen()
        Store("txtDir2016", "", "chk2016", 1)
        Dim f = Open()
        ' A folder where the key keeps its values makes every write to the key fail.
        Dim sValues = IO.Path.Combine(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "LocalMachine", "software", "xam16hs", "values.xml")
        IO.File.Delete(sValues)
        IO.Directory.CreateDirectory(sValues)
        Dim shown As List(Of String)
        Try
            shown = Messages(Sub() f.btnOK.PerformClick())
        Finally
            ' The folder is removed even if the click throws, so later tests can still write the
            ' key.
            IO.Directory.Delete(sValues)
        End Try

        Assert.Single(shown)
        Assert.StartsWith("設定を保存できませんでした。", shown(0))
        Assert.False(pb_bConfigWriteSuccess)
        Assert.True(f.Visible)
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub OkAsksToMatchTheYearsToChangedFoldersOnTheYearTab()
        Dim sOld = NewFolder(), sNew = NewFolder()
        Store("txtDir2016", "", "chk2016", 1, "txtDir2002", sOld, "chk2002", 1)
        Dim f = Open()
        f.txtDir2003.Text = sNew
        f.txtDir2002.Text = ""
        Dim iTab = -1

        ' The callback records the tab shown while the question is up and answers Yes. After that,
        ' chk2003 is set for the new folder, chk2002 is cleared for the emptied one, and chk2016
        ' is left as it was.
        Dim shown = Modal(Sub() f.btnOK.PerformClick(),
                          Sub(m)
                              iTab = f.TabControl1.SelectedIndex
                              m.DialogResult = DialogResult.Yes
                          End Sub)

        Assert.Equal({"データフォルダと検索対象年度の設定の同期をとりますか？"}, shown)
        Assert.Equal(3, iTab)
        Assert.Equal(1, Stored("chk2003"))
        Assert.Equal(0, Stored("chk2002"))
        Assert.Equal(1, Stored("chk2016"))
    End Sub

    <Fact>
    Public Sub CancelClosesWithoutWritingAndTheTitleBarCloseIsRefused()
        Store("chk2016", 1)
        Dim f = Open()
        f.chk2005.Checked = True

        ' A title-bar close is refused and the form stays visible. Cancel hides it, leaves the
        ' change flag False and writes nothing.
        f.Close()
        Assert.True(f.Visible)

        f.btnCan.PerformClick()
        Assert.False(f.Visible)
        Assert.False(pb_bChangeConfigFlag)
        Assert.Null(Stored("chk2005"))
    End Sub

    <Fact>
    Public Sub NormalLevelCannotChangeFoldersUpdatesOrProxyAndSkipsTheFolderCheck()
        ' The stored 2003 folder does not exist, yet OK succeeds below, because at this level the
        ' folder check is skipped.
        Store("UserLevelWindows", "normal", "txtDir2016", "", "txtDir2003", "/missing/xam2003", "chk2003", 1)
        Dim f = Open()

        For Each c As Control In {f.txtDir2000, f.txtDir2016, f.btnDirEdit2000, f.btnDirEdit2016, f.chkUpdate2004, f.chkUpdate2015, f.gboxProxy}
            Assert.False(c.Enabled, c.Name)
        Next
        ' Opening the update tab at this level shows no message, and its three groups stay
        ' disabled.
        Assert.Empty(Messages(Sub() f.TabControl1.SelectedIndex = 4))
        Assert.False(f.GroupBox9.Enabled Or f.GroupBox10.Enabled Or f.GroupBox11.Enabled)

        f.chk2005.Checked = True
        Assert.Empty(Messages(Sub() f.btnOK.PerformClick()))
        Assert.False(f.Visible)
        Assert.Equal(1, Stored("chk2005"))
    End Sub

    <Fact>
    Public Sub ChangeButtonPutsTheChosenFolderInItsBox()
        Dim sDir = NewFolder()
        Store()
        Dim f = Open()

        ' The callback sets FolderBrowserDialog1's path and accepts the dialog, and the chosen
        ' path then lands in txtDir2008.
        Modal(Sub() f.btnDirEdit2008.PerformClick(),
              Sub(d)
                  f.FolderBrowserDialog1.SelectedPath = sDir
                  d.AcceptButton.PerformClick()
              End Sub)

        Assert.Equal(sDir, f.txtDir2008.Text)
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub YearTicksAndUpdateChoicesSetTheFlagAndTheirControls()
        Store()
        Dim f = Open()
        ' The timing choices are enabled only with rdoUpdateAuto, the file boxes only with
        ' rdoUpdateFileParts, and GroupBox10 only with rdoTargetAll.
        Dim timing = {f.rdoUpdateDay, f.rdoUpdateWeek, f.rdoUpdateMonth}
        Dim files = {f.chkUpdateFileWord, f.chkUpdateFileIchitaro, f.chkUpdateFilePDF, f.chkUpdateFileTXT, f.chkUpdateFileTXT0}

        f.chk2009.Checked = True
        Assert.True(pb_bChangeConfigFlag)

        f.rdoUpdateManual.Checked = True
        Assert.All(timing, Sub(r) Assert.False(r.Enabled))
        f.rdoUpdateAuto.Checked = True
        Assert.All(timing, Sub(r) Assert.True(r.Enabled))

        f.rdoUpdateFileParts.Checked = True
        Assert.All(files, Sub(c) Assert.True(c.Enabled))
        f.rdoUpdateFileManual.Checked = True
        Assert.All(files, Sub(c) Assert.False(c.Enabled))

        f.rdoTargetNotAll.Checked = True
        Assert.False(f.GroupBox10.Enabled)
        f.rdoTargetAll.Checked = True
        Assert.True(f.GroupBox10.Enabled)
        f.btnCan.PerformClick()
    End Sub

End Class
