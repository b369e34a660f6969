' Runs the options dialog's load, save and close steps. Load fills the controls through DspReg,
' resets the two change flags and disables editing for the "normal" Windows user level. OK first
' validates the input: folders and proxy for the "admin" level, then the year and file choices for
' every level. It may then offer to sync the year boxes with changed folders, and finally calls
' PutReg and Set_SubjectCode. The shared bFinished flag lets the form close only after a
' successful save or a Cancel, and pb_bConfigWriteSuccess decides whether OK closes the form.
Imports System.ComponentModel
Imports System
Imports System.Net
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

#Region "フォームClosingプロシージャ"
    ''' <summary>
    ''' Handles every close request, including the title-bar button and Me.Close. The form stays
    ''' open unless bFinished is already True.
    ''' </summary>
    Private Sub frmOption_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        ' bFinished is set to True only just before Me.Close in btnOK_Click, after a successful
        ' write, and in btnCan_Click. Any other attempt to close is cancelled, so the dialog can
        ' only be left through OK or Cancel.
        If bFinished = True Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub
#End Region
#Region "OKボタンClickプロシージャ"
    ''' <summary>
    ''' Validates the input in a fixed order and stops at the first failure, leaving the form open.
    ''' The order is folders from 2016 down to 2000, then the proxy, then at least one search year,
    ''' then at least one update file type. Next comes the optional folder and year sync. Only after
    ''' that are the settings written by PutReg and Set_SubjectCode, and the form closes only if
    ''' pb_bConfigWriteSuccess is True.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sWork As String
        Dim myProxy As System.Net.WebProxy = Nothing

        With strctMySubject
            ' The level is compared in lower case, so "Admin" and "ADMIN" also match. Only this
            ' level has its folder boxes and proxy checked. Other levels skip straight to the year
            ' and file checks, which apply to every level.
            If .sUserLevelWindows.ToLower = "admin" Then

                ' Each year's box gets the same treatment. The trimmed text is written back into
                ' the box, so the later comparisons with sDataDir and the saved settings see the
                ' trimmed value. An empty box means no folder for that year and skips the
                ' existence check. A failed check switches to tab 0, shows the error, focuses that
                ' box and exits without saving.
                sWork = Trim(txtDir2016.Text)
                txtDir2016.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2016, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2016.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2015.Text)
                txtDir2015.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2015, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2015.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2014.Text)
                txtDir2014.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2014, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2014.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2013.Text)
                txtDir2013.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2013, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2013.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2012.Text)
                txtDir2012.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2012, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2012.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2011.Text)
                txtDir2011.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2011, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2011.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2010.Text)
                txtDir2010.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2010, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2010.Focus()
                        Exit Sub
                    End If
                Else
                    ' From 2010 down to 2004, an empty folder also clears that year's update box.
                    ' The box is cleared as soon as its year is reached. If a later year then
                    ' fails its check and exits, the box stays cleared on screen.
                    chkUpdate2010.Checked = False
                End If

                sWork = Trim(txtDir2009.Text)
                txtDir2009.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2009, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2009.Focus()
                        Exit Sub
                    End If
                Else
                    chkUpdate2009.Checked = False
                End If

                sWork = Trim(txtDir2008.Text)
                txtDir2008.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2008, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2008.Focus()
                        Exit Sub
                    End If
                Else
                    chkUpdate2008.Checked = False
                End If

                sWork = Trim(txtDir2007.Text)
                txtDir2007.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2007, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2007.Focus()
                        Exit Sub
                    End If
                Else
                    chkUpdate2007.Checked = False
                End If

                sWork = Trim(txtDir2006.Text)
                txtDir2006.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2006, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2006.Focus()
                        Exit Sub
                    End If
                Else
                    chkUpdate2006.Checked = False
                End If

                sWork = Trim(txtDir2005.Text)
                txtDir2005.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2005, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2005.Focus()
                        Exit Sub
                    End If
                Else
                    chkUpdate2005.Checked = False
                End If

                sWork = Trim(txtDir2004.Text)
                txtDir2004.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2004, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2004.Focus()
                        Exit Sub
                    End If
                Else
                    chkUpdate2004.Checked = False
                End If

                ' From 2003 down to 2000 no update box is cleared when the folder is empty; only
                ' the trim and the existence check apply.
                sWork = Trim(txtDir2003.Text)
                txtDir2003.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2003, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2003.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2002.Text)
                txtDir2002.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2002, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2002.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2001.Text)
                txtDir2001.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2001, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2001.Focus()
                        Exit Sub
                    End If
                End If

                sWork = Trim(txtDir2000.Text)
                txtDir2000.Text = sWork
                If sWork <> "" Then
                    If IsExistDataDir(2000, sWork) = False Then
                        TabControl1.SelectedIndex = 0
                        MsgBox("設定したデータフォルダは存在しません。", MsgBoxStyle.Exclamation, "エラー")
                        txtDir2000.Focus()
                        Exit Sub
                    End If
                End If

                ' The proxy is checked only when its box is ticked. An empty or blank host is
                ' rejected before any URL is built.
                If chkUseProxy.Checked = True Then
                    If Trim(txtProxyURL.Text) = "" Then
                        MsgBox("プロキシサーバーが正しく指定されていません。", MsgBoxStyle.Exclamation, "エラー")
                        txtProxyURL.Focus()
                        Exit Sub
                    Else
                        Try
                            Dim myProxyUrl As New Uri("http://" & Trim(txtProxyURL.Text) & ":" & nudProxyPort.Value.ToString)
                            ' The proxy is set for the whole process only once the settings are
                            ' saved below, so a later check that stops the save leaves it as it was.
                            myProxy = New System.Net.WebProxy(myProxyUrl)
                        Catch ex As Exception
                            ' On a bad proxy the handler exits, so no proxy object is created and
                            ' no settings are saved.
                            MsgBox("プロキシサーバーが正しく指定されていません。", MsgBoxStyle.Exclamation, "エラー")
                            txtProxyURL.Focus()
                            Exit Sub
                        End Try
                    End If
                End If

            End If
        End With

        ' At least one search year must be ticked, whatever the user level. If none is, tab 3,
        ' which holds the year boxes, is shown so the user can tick one.
        If chk2016.Checked = False And _
           chk2015.Checked = False And _
           chk2014.Checked = False And _
           chk2013.Checked = False And _
           chk2012.Checked = False And _
           chk2011.Checked = False And _
           chk2010.Checked = False And _
           chk2009.Checked = False And _
           chk2008.Checked = False And _
           chk2007.Checked = False And _
           chk2006.Checked = False And _
           chk2005.Checked = False And _
           chk2004.Checked = False And _
           chk2003.Checked = False And _
           chk2002.Checked = False And _
           chk2001.Checked = False And _
           chk2000.Checked = False Then
            TabControl1.SelectedIndex = 3
            MsgBox("検索対象とする年度が選択されていません。" & vbCrLf & _
                   "いずれかの年度にチェックを入れてください。", MsgBoxStyle.Exclamation, "エラー")
            Exit Sub
        Else
            ' This check applies only when both rdoTargetAll and rdoUpdateFileParts are selected.
            ' In that case at least one of the five update file types must be ticked, and tab 4 is
            ' shown if none is.
            If rdoTargetAll.Checked = True And rdoUpdateFileParts.Checked = True Then
                If chkUpdateFileWord.Checked = False And _
                    chkUpdateFileIchitaro.Checked = False And _
                    chkUpdateFilePDF.Checked = False And _
                    chkUpdateFileTXT.Checked = False And _
                    chkUpdateFileTXT0.Checked = False Then
                    TabControl1.SelectedIndex = 4
                    MsgBox("Webアップデート対象とするファイルが選択されていません。" & vbCrLf & _
                           "いずれかのファイルにチェックを入れてください。", MsgBoxStyle.Exclamation, "エラー")
                    Exit Sub
                End If
            End If
        End If

        ' sDataDir is indexed by year minus 2000, so 2016 is 16 and 2000 is 0. The box text is
        ' lowercased, as Set_SubjectCode lowercases the stored entry. The prompt appears when any
        ' year has a changed folder and an unticked search box.
        If (Trim(txtDir2016.Text).ToLower <> strctMySubject.sDataDir(16) And chk2016.Checked = False) Or _
            (Trim(txtDir2015.Text).ToLower <> strctMySubject.sDataDir(15) And chk2015.Checked = False) Or _
            (Trim(txtDir2014.Text).ToLower <> strctMySubject.sDataDir(14) And chk2014.Checked = False) Or _
            (Trim(txtDir2013.Text).ToLower <> strctMySubject.sDataDir(13) And chk2013.Checked = False) Or _
            (Trim(txtDir2012.Text).ToLower <> strctMySubject.sDataDir(12) And chk2012.Checked = False) Or _
            (Trim(txtDir2011.Text).ToLower <> strctMySubject.sDataDir(11) And chk2011.Checked = False) Or _
            (Trim(txtDir2010.Text).ToLower <> strctMySubject.sDataDir(10) And chk2010.Checked = False) Or _
            (Trim(txtDir2009.Text).ToLower <> strctMySubject.sDataDir(9) And chk2009.Checked = False) Or _
            (Trim(txtDir2008.Text).ToLower <> strctMySubject.sDataDir(8) And chk2008.Checked = False) Or _
            (Trim(txtDir2007.Text).ToLower <> strctMySubject.sDataDir(7) And chk2007.Checked = False) Or _
            (Trim(txtDir2006.Text).ToLower <> strctMySubject.sDataDir(6) And chk2006.Checked = False) Or _
            (Trim(txtDir2005.Text).ToLower <> strctMySubject.sDataDir(5) And chk2005.Checked = False) Or _
            (Trim(txtDir2004.Text).ToLower <> strctMySubject.sDataDir(4) And chk2004.Checked = False) Or _
            (Trim(txtDir2003.Text).ToLower <> strctMySubject.sDataDir(3) And chk2003.Checked = False) Or _
            (Trim(txtDir2002.Text).ToLower <> strctMySubject.sDataDir(2) And chk2002.Checked = False) Or _
            (Trim(txtDir2001.Text).ToLower <> strctMySubject.sDataDir(1) And chk2001.Checked = False) Or _
            (Trim(txtDir2000.Text).ToLower <> strctMySubject.sDataDir(0) And chk2000.Checked = False) Then
            ' Shows tab 3 so the year choices can be seen while the question is open.
            TabControl1.SelectedIndex = 3
            ' Yes sets the search box of every year whose folder changed: ticked if the folder is
            ' filled, unticked if it was cleared. This applies to boxes that were already ticked
            ' as well. No saves the choices as they are. This step runs after the
            ' at-least-one-year check, so that rule is checked again after Yes.
            If MsgBoxResult.Yes = MsgBox("データフォルダと検索対象年度の設定の同期をとりますか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "確認") Then
                ' The box text is lowercased before the comparison. For example, if the box holds
                ' "C:\Data" and the stored entry is "c:\data", the two match and chk2016 is left
                ' alone. If the box holds "D:\New", the two differ and chk2016 is ticked. If the
                ' box was cleared, chk2016 is unticked.
                If Trim(txtDir2016.Text).ToLower <> strctMySubject.sDataDir(16) Then
                    ' Not applies to the blank test, so a non-empty folder gives True and ticks
                    ' the box, and an empty folder gives False and unticks it.
                    chk2016.Checked = Not (Trim(txtDir2016.Text) = "")
                End If
                If Trim(txtDir2015.Text).ToLower <> strctMySubject.sDataDir(15) Then
                    chk2015.Checked = Not (Trim(txtDir2015.Text) = "")
                End If
                If Trim(txtDir2014.Text).ToLower <> strctMySubject.sDataDir(14) Then
                    chk2014.Checked = Not (Trim(txtDir2014.Text) = "")
                End If
                If Trim(txtDir2013.Text).ToLower <> strctMySubject.sDataDir(13) Then
                    chk2013.Checked = Not (Trim(txtDir2013.Text) = "")
                End If
                If Trim(txtDir2012.Text).ToLower <> strctMySubject.sDataDir(12) Then
                    chk2012.Checked = Not (Trim(txtDir2012.Text) = "")
                End If
                If Trim(txtDir2011.Text).ToLower <> strctMySubject.sDataDir(11) Then
                    chk2011.Checked = Not (Trim(txtDir2011.Text) = "")
                End If
                If Trim(txtDir2010.Text).ToLower <> strctMySubject.sDataDir(10) Then
                    chk2010.Checked = Not (Trim(txtDir2010.Text) = "")
                End If
                If Trim(txtDir2009.Text).ToLower <> strctMySubject.sDataDir(9) Then
                    chk2009.Checked = Not (Trim(txtDir2009.Text) = "")
                End If
                If Trim(txtDir2008.Text).ToLower <> strctMySubject.sDataDir(8) Then
                    chk2008.Checked = Not (Trim(txtDir2008.Text) = "")
                End If
                If Trim(txtDir2007.Text).ToLower <> strctMySubject.sDataDir(7) Then
                    chk2007.Checked = Not (Trim(txtDir2007.Text) = "")
                End If
                If Trim(txtDir2006.Text).ToLower <> strctMySubject.sDataDir(6) Then
                    chk2006.Checked = Not (Trim(txtDir2006.Text) = "")
                End If
                If Trim(txtDir2005.Text).ToLower <> strctMySubject.sDataDir(5) Then
                    chk2005.Checked = Not (Trim(txtDir2005.Text) = "")
                End If
                If Trim(txtDir2004.Text).ToLower <> strctMySubject.sDataDir(4) Then
                    chk2004.Checked = Not (Trim(txtDir2004.Text) = "")
                End If
                If Trim(txtDir2003.Text).ToLower <> strctMySubject.sDataDir(3) Then
                    chk2003.Checked = Not (Trim(txtDir2003.Text) = "")
                End If
                If Trim(txtDir2002.Text).ToLower <> strctMySubject.sDataDir(2) Then
                    chk2002.Checked = Not (Trim(txtDir2002.Text) = "")
                End If
                If Trim(txtDir2001.Text).ToLower <> strctMySubject.sDataDir(1) Then
                    chk2001.Checked = Not (Trim(txtDir2001.Text) = "")
                End If
                If Trim(txtDir2000.Text).ToLower <> strctMySubject.sDataDir(0) Then
                    chk2000.Checked = Not (Trim(txtDir2000.Text) = "")
                End If
                ' Unticking years during the sync can leave no year ticked even though the earlier
                ' check passed. This repeats that check. It does not switch tabs because tab 3 is
                ' already shown for the question.
                If Not (chk2016.Checked Or chk2015.Checked Or chk2014.Checked Or chk2013.Checked Or chk2012.Checked Or chk2011.Checked Or chk2010.Checked Or chk2009.Checked Or chk2008.Checked Or chk2007.Checked Or chk2006.Checked Or chk2005.Checked Or chk2004.Checked Or chk2003.Checked Or chk2002.Checked Or chk2001.Checked Or chk2000.Checked) Then
                    MsgBox("検索対象とする年度が選択されていません。" & vbCrLf & _
                           "いずれかの年度にチェックを入れてください。", MsgBoxStyle.Exclamation, "エラー")
                    Exit Sub
                End If
            End If
        End If

        ' PutReg writes the form's values through WriteRegistry, and then Set_SubjectCode runs.
        ' pb_bConfigWriteSuccess is read only after both calls. If it is False, the form stays
        ' open and the new proxy is not applied.
        Call PutReg()

        Call Set_SubjectCode()

        If pb_bConfigWriteSuccess = True Then
            ' myProxy is still Nothing when the proxy box is unticked or the level is not "admin".
            ' In that case the current process-wide proxy is kept. Otherwise the new proxy
            ' replaces it, but only after the settings were written.
            If Not IsNothing(myProxy) Then System.Net.GlobalProxySelection.Select = myProxy
            bFinished = True
            Me.Close()
        Else
            ' bFinished is still False here, so the Closing handler would refuse a close anyway.
            ' The user can correct the values and press OK again, or press Cancel.
            Exit Sub
        End If

    End Sub
#End Region
#Region "キャンセルボタンClickプロシージャ"
    ''' <summary>
    ''' Writes nothing. It clears both change flags, so the dialog's values are not treated as a
    ''' configuration change, and then allows the close.
    ''' </summary>
    Private Sub btnCan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCan.Click

        pb_bChangeConfigFlag = False
        pb_bChangeConfigFlag2 = False

        bFinished = True
        Me.Close()

    End Sub
#End Region
#Region "フォームLoadプロシージャ"
    ''' <summary>
    ''' Sets up the dialog each time it is opened: it fills the controls, resets the change flags,
    ''' records the current bunrui mode and applies the user level's limits.
    ''' </summary>
    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The controls are filled first. The two change flags are cleared after this call, so
        ' whatever they hold once the controls are filled is reset to False.
        Call DspReg()

        pb_bChangeConfigFlag = False
        pb_bChangeConfigFlag2 = False

        ' pb_sBunruiMode as it is at load time is kept in pv_sBunruiModeBefore, so it can be
        ' compared with the mode after editing.
        pv_sBunruiModeBefore = pb_sBunruiMode

        ' The level is compared in lower case. For "normal", the folder boxes and their edit
        ' buttons for 2016 to 2000, the update boxes for 2015 to 2004 and the proxy group are
        ' disabled, so the values DspReg loaded cannot be edited. Any other level keeps them
        ' enabled and gets the shield icon on OK.
        If strctMySubject.sUserLevelWindows.ToLower = "normal" Then
            txtDir2016.Enabled = False
            txtDir2015.Enabled = False
            txtDir2014.Enabled = False
            txtDir2013.Enabled = False
            txtDir2012.Enabled = False
            txtDir2011.Enabled = False
            txtDir2010.Enabled = False
            txtDir2009.Enabled = False
            txtDir2008.Enabled = False
            txtDir2007.Enabled = False
            txtDir2006.Enabled = False
            txtDir2005.Enabled = False
            txtDir2004.Enabled = False
            txtDir2003.Enabled = False
            txtDir2002.Enabled = False
            txtDir2001.Enabled = False
            txtDir2000.Enabled = False
            btnDirEdit2016.Enabled = False
            btnDirEdit2015.Enabled = False
            btnDirEdit2014.Enabled = False
            btnDirEdit2013.Enabled = False
            btnDirEdit2012.Enabled = False
            btnDirEdit2011.Enabled = False
            btnDirEdit2010.Enabled = False
            btnDirEdit2009.Enabled = False
            btnDirEdit2008.Enabled = False
            btnDirEdit2007.Enabled = False
            btnDirEdit2006.Enabled = False
            btnDirEdit2005.Enabled = False
            btnDirEdit2004.Enabled = False
            btnDirEdit2003.Enabled = False
            btnDirEdit2002.Enabled = False
            btnDirEdit2001.Enabled = False
            btnDirEdit2000.Enabled = False

            chkUpdate2015.Enabled = False
            chkUpdate2014.Enabled = False
            chkUpdate2013.Enabled = False
            chkUpdate2012.Enabled = False
            chkUpdate2011.Enabled = False
            chkUpdate2010.Enabled = False
            chkUpdate2009.Enabled = False
            chkUpdate2008.Enabled = False
            chkUpdate2007.Enabled = False
            chkUpdate2006.Enabled = False
            chkUpdate2005.Enabled = False
            chkUpdate2004.Enabled = False

            gboxProxy.Enabled = False
        Else
            '↓↓2014.12 仕分け対応------------------------------------------------------------------------------
            'OKボタンヘシールドアイコン設定
            SetShieldIconButton(btnOK.Handle)
            '↑↑2014.12 仕分け対応------------------------------------------------------------------------------
        End If


        '▽▽2014.09 Edit Start -----------------------------------------------------------------------------------
        GroupBox12.Visible = False
        ' GroupBox12 has been hidden, so Label13 and Label14 are given fixed Top values in pixels,
        ' and Label14 gets new text. lblMaxSelect is hidden along with the group.
        Label13.Top = 32
        Label14.Top = 79
        Label14.Text = "検索対象とする年度は少ないほうが検索が早くなります。"
        lblMaxSelect.Visible = False
        '△△2014.09 Edit End -----------------------------------------------------------------------------------

        '20141003 ｱｯﾌﾟﾃﾞｰﾄ時のｳｨﾝｸﾞにすべてを追加による対応 -------------------------------------------------
        If rdoWord.Enabled = False And rdoIchitaro.Enabled = False Then
            ' GroupBox1 is disabled only when both rdoWord and rdoIchitaro are already disabled at
            ' this point. Their state is whatever it was after DspReg.
            GroupBox1.Enabled = False
        End If
        '20141003 ｱｯﾌﾟﾃﾞｰﾄ時のｳｨﾝｸﾞにすべてを追加による対応 ------------------------------------------------ 

    End Sub
#End Region
#Region "設定レジストリを画面に表示するプロシージャ"
    ''' <summary>
    ''' Builds a fresh SET_OPTION and passes it to setObject, then passes it to SetOption. Load
    ''' calls this method first, so the controls hold the stored settings before the flags are reset
    ''' and the user-level limits are applied.
    ''' </summary>
    Private Sub DspReg()
        Dim w_udtSetOption As mdlCommon.SET_OPTION

        w_udtSetOption = New mdlCommon.SET_OPTION
        Call setObject(w_udtSetOption)

        Call SetOption(w_udtSetOption)

    End Sub
#End Region
#Region "設定レジストリを書き込むプロシージャ"
    ''' <summary>
    ''' Runs the same setObject step as DspReg on a fresh SET_OPTION, but passes the result to
    ''' WriteRegistry instead of SetOption. btnOK_Click calls this method only after every
    ''' validation and the optional sync have passed, so the written values match the boxes as they
    ''' stand after the sync.
    ''' </summary>
    Private Sub PutReg()
        Dim w_udtSetOption As mdlCommon.SET_OPTION

        w_udtSetOption = New mdlCommon.SET_OPTION
        Call setObject(w_udtSetOption)

        Call WriteRegistry(w_udtSetOption)

    End Sub
#End Region
End Class
