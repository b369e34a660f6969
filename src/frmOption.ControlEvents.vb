' Handles the settings form's control events: a folder picker for each year's data folder,
' layout-sample and enable/disable toggles for the option groups, a change flag for the year
' boxes, user-level and registration checks on the fifth tab, and drag and drop of template files
' into and out of the paper-format list. Each folder button sends its text box and year through
' OpenCommonDialog, which drives one shared FolderBrowserDialog and returns an empty string on
' cancel or error. The format list's mouse handlers share two recorded points: mouseTipsPoint
' holds the last pointer position for tooltip updates, and mouseDownPoint marks a left-button
' press so MouseMove can tell a click from a drag. Dropped templates are copied into the word or
' ICHITARO subfolder of strctMySubject.sInitTempDir, and items dragged out are read back from
' those same folders, so both directions depend on that layout.
Option Strict Off
Option Explicit On

Partial Public Class frmOption
    Inherits System.Windows.Forms.Form
    '--------------------------------------------------------------------------------
    '   クラス名    :  frmOption
    '
    '   処理概要    :  各種設定を行う
    '
    '   機能説明    :  
    '
    '   備考        :
    '
    '   作成環境    :  VB.NET Ver 1.0以降
    '
    '   改版履歴    :
    '               :  新規作成
    '                  
    '
    '--------------------------------------------------------------------------------

    Private Sub setObject(ByRef strctObject As SET_OPTION)
        ' Copies a reference to each option control into the structure. The parameter is ByRef so
        ' the assignments reach the caller's variable even if SET_OPTION is a value type. Every
        ' field takes the control of the same name except the last two, which take rdoOldBunrui
        ' and rdoNewBunrui.
        strctObject.txtDir2016 = Me.txtDir2016
        strctObject.txtDir2015 = Me.txtDir2015
        strctObject.txtDir2014 = Me.txtDir2014
        strctObject.txtDir2013 = Me.txtDir2013
        strctObject.txtDir2012 = Me.txtDir2012
        strctObject.txtDir2011 = Me.txtDir2011
        strctObject.txtDir2010 = Me.txtDir2010
        strctObject.txtDir2009 = Me.txtDir2009
        strctObject.txtDir2008 = Me.txtDir2008
        strctObject.txtDir2007 = Me.txtDir2007
        strctObject.txtDir2006 = Me.txtDir2006
        strctObject.txtDir2005 = Me.txtDir2005
        strctObject.txtDir2004 = Me.txtDir2004
        strctObject.txtDir2003 = Me.txtDir2003
        strctObject.txtDir2002 = Me.txtDir2002
        strctObject.txtDir2001 = Me.txtDir2001
        strctObject.txtDir2000 = Me.txtDir2000
        ' Only the update boxes for 2004 to 2015 are stored, while folders and year boxes cover 2000
        ' to 2016.
        strctObject.chkUpdate2015 = Me.chkUpdate2015
        strctObject.chkUpdate2014 = Me.chkUpdate2014
        strctObject.chkUpdate2013 = Me.chkUpdate2013
        strctObject.chkUpdate2012 = Me.chkUpdate2012
        strctObject.chkUpdate2011 = Me.chkUpdate2011
        strctObject.chkUpdate2010 = Me.chkUpdate2010
        strctObject.chkUpdate2009 = Me.chkUpdate2009
        strctObject.chkUpdate2008 = Me.chkUpdate2008
        strctObject.chkUpdate2007 = Me.chkUpdate2007
        strctObject.chkUpdate2006 = Me.chkUpdate2006
        strctObject.chkUpdate2005 = Me.chkUpdate2005
        strctObject.chkUpdate2004 = Me.chkUpdate2004
        ' A control added to the form is not picked up here on its own; each new option needs its
        ' own assignment line.
        strctObject.rdoWord = Me.rdoWord
        strctObject.rdoIchitaro = Me.rdoIchitaro
        strctObject.rdoAuto = Me.rdoAuto
        strctObject.rdoManual = Me.rdoManual
        ' The list box itself is handed over, so whoever reads the structure gets the current
        ' selection and items rather than a copy of them.
        strctObject.lboxSelectFormat = Me.lboxSelectFormat
        strctObject.rdoKougo = Me.rdoKougo
        strctObject.rdoBetubetu = Me.rdoBetubetu
        strctObject.rdoMondaiOnly = Me.rdoMondaiOnly
        strctObject.rdoKaitouOnly = Me.rdoKaitouOnly
        strctObject.chkHistory = Me.chkHistory
        strctObject.chkOPutFileNo = Me.chkOPutFileNo
        strctObject.chkOPutNendo = Me.chkOPutNendo
        strctObject.chkOPutNittei = Me.chkOPutNittei
        strctObject.chkOPutMemo = Me.chkOPutMemo
        strctObject.chkOPutJoken = Me.chkOPutJoken
        strctObject.chkOPutBunrui = Me.chkOPutBunrui
        strctObject.chkOPutBikou = Me.chkOPutBikou
        strctObject.chk2016 = Me.chk2016
        strctObject.chk2015 = Me.chk2015
        strctObject.chk2014 = Me.chk2014
        strctObject.chk2013 = Me.chk2013
        strctObject.chk2012 = Me.chk2012
        strctObject.chk2011 = Me.chk2011
        strctObject.chk2010 = Me.chk2010
        strctObject.chk2009 = Me.chk2009
        strctObject.chk2008 = Me.chk2008
        strctObject.chk2007 = Me.chk2007
        strctObject.chk2006 = Me.chk2006
        strctObject.chk2005 = Me.chk2005
        strctObject.chk2004 = Me.chk2004
        strctObject.chk2003 = Me.chk2003
        strctObject.chk2002 = Me.chk2002
        strctObject.chk2001 = Me.chk2001
        strctObject.chk2000 = Me.chk2000
        strctObject.rdoPreDspON = Me.rdoPreDspON
        strctObject.rdoPreDspOFF = Me.rdoPreDspOFF
        strctObject.rdoUpdateAuto = Me.rdoUpdateAuto
        strctObject.rdoUpdateDay = Me.rdoUpdateDay
        strctObject.rdoUpdateWeek = Me.rdoUpdateWeek
        strctObject.rdoUpdateMonth = Me.rdoUpdateMonth
        strctObject.rdoUpdateManual = Me.rdoUpdateManual
        strctObject.rdoTargetAll = Me.rdoTargetAll
        strctObject.rdoTargetNotAll = Me.rdoTargetNotAll
        strctObject.rdoUpdateFileAll = Me.rdoUpdateFileAll
        strctObject.rdoUpdateFileParts = Me.rdoUpdateFileParts
        strctObject.rdoUpdateFileManual = Me.rdoUpdateFileManual
        strctObject.chkUpdateFileWord = Me.chkUpdateFileWord
        strctObject.chkUpdateFileIchitaro = Me.chkUpdateFileIchitaro
        strctObject.chkUpdateFilePDF = Me.chkUpdateFilePDF
        strctObject.chkUpdateFileTXT = Me.chkUpdateFileTXT
        strctObject.chkUpdateFileTXT0 = Me.chkUpdateFileTXT0
        ' The proxy flag, address box and numeric port box are passed together so all three proxy
        ' settings can be read from the structure.
        strctObject.chkUseProxy = Me.chkUseProxy
        strctObject.txtProxyURL = Me.txtProxyURL
        strctObject.nudProxyPort = Me.nudProxyPort
        strctObject.rdoOldBunruiMode = Me.rdoOldBunrui
        strctObject.rdoNewBunruiMode = Me.rdoNewBunrui
    End Sub
    '--------------------------------------------------------------------------------
    '   機能        :  フォルダ選択画面を起動する
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub btnDirEdit2016_Click()
    '
    '   備考        :  Handles btnDirEdit2000.Click、btnDirEdit2001.Click
    '               :  Handles btnDirEdit2002.Click、btnDirEdit2003.Click
    '               :  Handles btnDirEdit2004.Click、btnDirEdit2005.Click
    '               :  Handles btnDirEdit2006.Click、btnDirEdit2007.Click
    '               :  Handles btnDirEdit2008.Click、btnDirEdit2009.Click
    '               :  Handles btnDirEdit2010.Click、btnDirEdit2011.Click
    '               :  Handles btnDirEdit2012.Click、btnDirEdit2013.Click
    '               :  Handles btnDirEdit2014.Click、btnDirEdit2015.Click
    '--------------------------------------------------------------------------------
    Private Sub btnDirEdit2016_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2016.Click
        ' Opens the folder picker at the path already in the 2016 box. An empty result, which
        ' OpenCommonDialog returns on cancel and after an error, leaves the box as it was. Every
        ' btnDirEdit handler below follows this pattern with its own box and year, and none of
        ' them sets pb_bChangeConfigFlag.
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2016.Text, 2016)
        ' The empty-string test is the only way a cancelled or failed dialog is told apart from a
        ' chosen folder.
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2016.Text = sCurrentDir
        End If

    End Sub
    ''' <summary>
    ''' Same as the 2016 handler, with the 2015 box and year.
    ''' </summary>
    Private Sub btnDirEdit2015_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2015.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2015.Text, 2015)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2015.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2014_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2014.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2014.Text, 2014)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2014.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2013_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2013.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2013.Text, 2013)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2013.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2012_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2012.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2012.Text, 2012)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2012.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2011_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2011.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2011.Text, 2011)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2011.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2010_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2010.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2010.Text, 2010)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2010.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2009_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2009.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2009.Text, 2009)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2009.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2008_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2008.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2008.Text, 2008)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2008.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2007_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2007.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2007.Text, 2007)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2007.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2006_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2006.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2006.Text, 2006)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2006.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2005_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2005.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2005.Text, 2005)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2005.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2004_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2004.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2004.Text, 2004)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2004.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2003_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2003.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2003.Text, 2003)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2003.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2002_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2002.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2002.Text, 2002)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2002.Text = sCurrentDir
        End If

    End Sub
    Private Sub btnDirEdit2001_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2001.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2001.Text, 2001)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2001.Text = sCurrentDir
        End If

    End Sub
    ''' <summary>
    ''' Last of the year handlers; the year passed must match the box, because it is the year the
    ''' dialog's prompt shows.
    ''' </summary>
    Private Sub btnDirEdit2000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDirEdit2000.Click
        Dim sCurrentDir As String

        '// ﾌｫﾙﾀﾞ選択
        sCurrentDir = OpenCommonDialog(txtDir2000.Text, 2000)
        If sCurrentDir <> "" Then
            '// テキストボックスにセット
            txtDir2000.Text = sCurrentDir
        End If

    End Sub
    '--------------------------------------------------------------------------------
    '   機能        :  フォルダ選択共通ダイアログ
    '
    '   機能説明    :  
    '
    '   返り値      :  選択されたフォルダのパス
    '
    '   機能定義    :   Private Function OpenCommonDialog(ByVal sCurrentDir As String, ByVal iYear As Integer) As String
    '
    '   備考        :
    '--------------------------------------------------------------------------------
    Private Function OpenCommonDialog(ByVal sCurrentDir As String, ByVal iYear As Integer) As String
        ' The result starts empty, so cancel, any button other than OK, and the exception path all
        ' return an empty string, which the callers read as no change.
        OpenCommonDialog = ""
        Try
            ' One FolderBrowserDialog serves every year. Description, new-folder button and
            ' starting path are set on each call, so the previous year's selection does not carry
            ' into the next dialog. The year is joined into the prompt, so for iYear 2010 the
            ' digits 2010 follow the leading text.
            With FolderBrowserDialog1
                .Description = "Xam" & CStr(iYear) & "データフォルダ（TestDoc_H）を指定してください。"
                .ShowNewFolderButton = True
                ' The box's current text becomes the starting selection, so reopening the dialog
                ' starts at the folder already chosen.
                .SelectedPath = sCurrentDir
            End With
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                '// パスを取得する
                OpenCommonDialog = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            ' Inside a Catch block the VB Err object holds the caught exception, so Err.Number and
            ' Err.Description report it. The function then returns the empty string set at the
            ' start.
            MsgBox("(OpenCommonDialog)エラー：" & Err.Number & vbCrLf & Err.Description)
        End Try

    End Function

    '--------------------------------------------------------------------------------
    '   機能        :  
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub rdoWord_Click()
    '
    '   備考        :
    '--------------------------------------------------------------------------------
    Private Sub rdoWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoWord.Click
        '// 用紙フォーマット選択リストの設定
        SetPaperSizeList(lboxSelectFormat, "Word")
    End Sub

    '--------------------------------------------------------------------------------
    '   機能        :  
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub rdoIchitaro_Click()
    '
    '   備考        :
    '--------------------------------------------------------------------------------
    Private Sub rdoIchitaro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoIchitaro.Click
        '// 用紙フォーマット選択リストの設定
        SetPaperSizeList(lboxSelectFormat, "Ichitaro")
    End Sub

    '--------------------------------------------------------------------------------
    '   機能        :  種別選択数をチェックする
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Function IsOverSelect() As Boolean
    '
    '   備考        :
    '--------------------------------------------------------------------------------
    Private Function IsOverSelect() As Boolean
        ' Returns False in every case; nothing here counts selections, so a caller always sees the
        ' limit as not exceeded.
        IsOverSelect = False
    End Function
    '--------------------------------------------------------------------------------
    '   機能        :  年度チェック時に設定フラグをオンにする
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub chk2016_CheckedChanged(
    '
    '   備考        :   Handles chk2000.CheckedChanged、chk2001.CheckedChanged
    '               :   Handles chk2002.CheckedChanged、chk2003.CheckedChanged
    '               :   Handles chk2004.CheckedChanged、chk2005.CheckedChanged
    '               :   Handles chk2006.CheckedChanged、chk2007.CheckedChanged
    '               :   Handles chk2008.CheckedChanged、chk2009.CheckedChanged
    '               :   Handles chk2010.CheckedChanged、chk2011.CheckedChanged
    '               :   Handles chk2012.CheckedChanged、chk2013.CheckedChanged
    '               :   Handles chk2014.CheckedChanged、chk2015.CheckedChanged
    '--------------------------------------------------------------------------------
    Private Sub chk2016_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2016.CheckedChanged
        ' Any change to a year box, whether checking or unchecking, marks the settings as changed.
        ' CheckedChanged also fires when code assigns Checked, so setting these boxes from code
        ' raises the flag as well. Nothing in these handlers sets the flag back to False, and each
        ' chk handler below does the same for its own year.
        pb_bChangeConfigFlag = True
    End Sub
    ''' <summary>
    ''' Same as chk2016, for the 2015 box.
    ''' </summary>
    Private Sub chk2015_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2015.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2014_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2014.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2013_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2013.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2012_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2012.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2011_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2011.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2010_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2010.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2009_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2009.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2008_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2008.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2007_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2007.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2006_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2006.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2005_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2005.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2004_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2004.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2003_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2003.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2002_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2002.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    Private Sub chk2001_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2001.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    ''' <summary>
    ''' The oldest year box; like the others it only raises the shared flag.
    ''' </summary>
    Private Sub chk2000_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2000.CheckedChanged
        pb_bChangeConfigFlag = True
    End Sub
    '--------------------------------------------------------------------------------
    '   機能        :  レイアウトサンプルを設定する
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub pic_Click()
    '
    '   備考        :   Handles picKougo.Click、picBetubetu.Click
    '               :   Handles picMondaiOnly.Click、picKaitouOnly.Click
    '--------------------------------------------------------------------------------
    Private Sub picKougo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picKougo.Click
        ' PerformClick checks the radio button as a user click would. That raises its
        ' CheckedChanged and redraws the layout sample, so clicking the picture ends the same way
        ' as clicking the button. PerformClick does nothing when the button cannot be selected,
        ' for example when it is disabled.
        rdoKougo.PerformClick()
    End Sub
    Private Sub picBetubetu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBetubetu.Click
        ' The Betubetu picture forwards to its radio button in the same way.
        rdoBetubetu.PerformClick()
    End Sub
    Private Sub picMondaiOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMondaiOnly.Click
        ' The MondaiOnly picture forwards to its radio button.
        rdoMondaiOnly.PerformClick()
    End Sub
    Private Sub picKaitouOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picKaitouOnly.Click
        ' The KaitouOnly picture forwards to its radio button.
        rdoKaitouOnly.PerformClick()
    End Sub
    '--------------------------------------------------------------------------------
    '   機能        :  レイアウトサンプルを設定する
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub rdoKougo_CheckedChanged(
    '
    '   備考        :   Handles rdoKougo.CheckedChanged、rdoBetubetu.CheckedChanged
    '               :   Handles rdoMondaiOnly.CheckedChanged、rdoKaitouOnly.CheckedChanged
    '--------------------------------------------------------------------------------
    Private Sub rdoKougo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoKougo.CheckedChanged
        '// 講座形式
        ViewOutputLayout(rchJunjoSample, 1)
    End Sub
    ''' <summary>
    ''' Like the other three layout handlers, this one does not read Checked, so it also runs when
    ''' its button loses the check. A switch from Kougo to Betubetu therefore calls ViewOutputLayout
    ''' twice, once with 1 and once with 2.
    ''' </summary>
    Private Sub rdoBetubetu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoBetubetu.CheckedChanged
        '// 種別形式
        ViewOutputLayout(rchJunjoSample, 2)
    End Sub
    ''' <summary>
    ''' Number 3 is passed whether this button is gaining or losing the check.
    ''' </summary>
    Private Sub rdoMondaiOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoMondaiOnly.CheckedChanged
        '// 問題のみ
        ViewOutputLayout(rchJunjoSample, 3)
    End Sub
    ''' <summary>
    ''' Number 4 is passed on both check and uncheck, like the other layout handlers.
    ''' </summary>
    Private Sub rdoKaitouOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoKaitouOnly.CheckedChanged
        '// 解答のみ
        ViewOutputLayout(rchJunjoSample, 4)
    End Sub

    '--------------------------------------------------------------------------------
    '   機能        :  更新タイミングの使用可を選択
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub rdoUpdateAuto_CheckedChanged()
    '
    '   備考        :
    '--------------------------------------------------------------------------------
    Private Sub rdoUpdateAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoUpdateAuto.CheckedChanged
        '// グループボックスのコントロールをEnabled = Trueとする
        rdoUpdateDay.Enabled = True
        ' Day, week and month become selectable together. Their Checked state is left alone, so
        ' the earlier choice comes back when automatic updating is picked again.
        rdoUpdateWeek.Enabled = True
        rdoUpdateMonth.Enabled = True
    End Sub
    ''' <summary>
    ''' Disabling rather than unchecking keeps the day, week or month choice in place while manual
    ''' updating is selected. Neither this handler nor the automatic one reads Checked, so each also
    ''' runs when its button loses the check.
    ''' </summary>
    Private Sub rdoUpdateManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoUpdateManual.CheckedChanged
        '// グループボックスのコントロールをEnabled = Falseとする
        rdoUpdateDay.Enabled = False
        rdoUpdateWeek.Enabled = False
        rdoUpdateMonth.Enabled = False
    End Sub

    '--------------------------------------------------------------------------------
    '   機能        :  更新対象、ダウンロードファイルを選択
    '
    '   機能説明    :  
    '
    '   返り値      :  なし
    '
    '   機能定義    :   Private Sub rdoUpdateFileAll_CheckedChanged(
    '
    '   備考        :   Handles rdoUpdateFileAll.CheckedChanged、rdoUpdateFileParts.CheckedChanged
    '               :   Handles rdoUpdateFileManual.CheckedChanged
    '--------------------------------------------------------------------------------
    Private Sub rdoUpdateFileAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoUpdateFileAll.CheckedChanged
        ' Choosing all files greys out the five file-type boxes without changing their check
        ' marks, so the selection survives a switch to Parts and back.
        chkUpdateFileWord.Enabled = False
        chkUpdateFileIchitaro.Enabled = False
        chkUpdateFilePDF.Enabled = False
        chkUpdateFileTXT.Enabled = False
        chkUpdateFileTXT0.Enabled = False
    End Sub
    ''' <summary>
    ''' Only the Parts choice makes the five file-type boxes editable; the All and Manual handlers
    ''' both disable them.
    ''' </summary>
    Private Sub rdoUpdateFileParts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoUpdateFileParts.CheckedChanged
        chkUpdateFileWord.Enabled = True
        chkUpdateFileIchitaro.Enabled = True
        chkUpdateFilePDF.Enabled = True
        chkUpdateFileTXT.Enabled = True
        chkUpdateFileTXT0.Enabled = True
    End Sub
    ''' <summary>
    ''' Manual download disables the same five boxes as All, again leaving their check marks as they
    ''' are.
    ''' </summary>
    Private Sub rdoUpdateFileManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoUpdateFileManual.CheckedChanged
        chkUpdateFileWord.Enabled = False
        chkUpdateFileIchitaro.Enabled = False
        chkUpdateFilePDF.Enabled = False
        chkUpdateFileTXT.Enabled = False
        chkUpdateFileTXT0.Enabled = False
    End Sub
    ''' <summary>
    ''' Runs when a different tab is selected and acts only on the fifth one. A user level of normal
    ''' is compared after ToLower, so Normal or NORMAL also match, and it disables four group boxes.
    ''' Any other level must have finished registration, checked through IsUserRegistDone; if not, a
    ''' message is shown and WriteRegistInfo is called with an empty string.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Index 4 is fixed, so adding or moving tabs before it makes this check act on a different
        ' page.
        If TabControl1.SelectedIndex = 4 Then
            If strctMySubject.sUserLevelWindows.ToLower = "normal" Then
                ' No code in these handlers enables GroupBox9, GroupBox11 or gboxProxy again, and
                ' the target handlers below leave GroupBox10 alone for a normal user, so these
                ' boxes stay disabled once this runs.
                GroupBox9.Enabled = False
                GroupBox10.Enabled = False
                GroupBox11.Enabled = False
                gboxProxy.Enabled = False

            Else
                ' Exit Sub only ends this handler; the fifth tab stays selected after the message.
                If IsUserRegistDone() = False Then
                    MessageBox.Show("キー登録が必要です。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    WriteRegistInfo("")
                    Exit Sub
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' For any level other than normal, choosing all targets enables GroupBox10. For a normal user
    ''' the branch is empty, so the state set when the fifth tab was shown stays.
    ''' </summary>
    Private Sub rdoTargetAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoTargetAll.CheckedChanged
        If strctMySubject.sUserLevelWindows.ToLower = "normal" Then

        Else
            GroupBox10.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Mirrors rdoTargetAll: not-all disables GroupBox10, again only for levels other than normal.
    ''' </summary>
    Private Sub rdoTargetNotAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoTargetNotAll.CheckedChanged
        If strctMySubject.sUserLevelWindows.ToLower = "normal" Then

        Else
            GroupBox10.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Copies each dropped template into the subfolder for its format, then rebuilds the list and
    ''' reselects the default template. A .dot or .dotx is copied only while Word is selected and a
    ''' .jtt or .jttc only while Ichitaro is selected. A mismatched template is skipped and the loop
    ''' goes on, while a missing path, a folder or any other extension ends the handler.
    ''' </summary>
    Private Sub lboxSelectFormat_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lboxSelectFormat.DragDrop
        Console.WriteLine("lboxSelectFormat.DragDrop")

        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            Dim fileNames() As String = e.Data.GetData(DataFormats.FileDrop)
            '複数のファイルがドロップされた時は、すべて追加する
            Dim fileName As String
            ' Stopping on a bad entry does not undo earlier copies. For a.dot, missing.dot, b.dot,
            ' the first file is copied, the loop ends at the second, and the list is not rebuilt.
            For Each fileName In fileNames
                'ファイルが存在するか調べる
                If System.IO.File.Exists(fileName) = False Then
                    '存在しないものや、フォルダがあれば
                    '処理の打ち切り
                    Exit Sub
                End If
                ' The extension is lowercased, so ".DOT" or ".Jtt" is taken as well.
                Select Case System.IO.Path.GetExtension(fileName).ToLower
                    Case ".dot", ".dotx"
                        If rdoWord.Checked = True Then
                            Try
                                ' AllDialogs shows the shell's progress and overwrite prompts.
                                ' With UICancelOption.DoNothing a user cancel returns quietly
                                ' instead of throwing, and the empty Catch discards any other copy
                                ' failure, so the drop simply goes on with the next file.
                                My.Computer.FileSystem.CopyFile(fileName, strctMySubject.sInitTempDir & "\word\" & System.IO.Path.GetFileName(fileName), Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                            Catch ex As Exception

                            End Try
                        End If
                    Case ".jtt", ".jttc"
                        If rdoIchitaro.Checked = True Then
                            Try
                                ' The folder names used here must match the ones MouseMove uses to
                                ' rebuild paths when an item is dragged out.
                                My.Computer.FileSystem.CopyFile(fileName, strctMySubject.sInitTempDir & "\ICHITARO\" & System.IO.Path.GetFileName(fileName), Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                            Catch ex As Exception

                            End Try
                        End If
                    Case Else
                        '対象外の拡張子
                        '処理の打ち切り
                        Exit Sub
                End Select
            Next fileName
            ' The list is rebuilt once, after all copies, for whichever format is selected. When
            ' Word is not checked it loads the Ichitaro list.
            If rdoWord.Checked = True Then
                'フォルダよりワードファイルをセットする。
                SetPaperSizeList(lboxSelectFormat, "Word")
            Else
                SetPaperSizeList(lboxSelectFormat, "Ichitaro")
            End If
            With lboxSelectFormat
                ' Selection first falls back to the first item, then moves to the item equal to
                ' sDefTemplate if one matches. A default of Nothing skips the search and keeps the
                ' first item.
                .SelectedIndex = 0
                If Not IsNothing(strctMySubject.sDefTemplate) Then
                    ' Exit For stops at the first match, so a name listed twice selects the
                    ' earlier one.
                    For i = 0 To .Items.Count - 1
                        '既定のテンプレートを選択する
                        If strctMySubject.sDefTemplate = .Items(i) Then
                            .SelectedIndex = i
                            Exit For
                        End If
                    Next i
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Sets the drag effect while files are held over the list: Copy only if every entry passes,
    ''' otherwise None, which shows a no-drop cursor and means DragDrop is not raised. Data that is
    ''' not a file list leaves Effect as it arrived. For example, A.DOTX is accepted with Word
    ''' selected and refused with Ichitaro selected.
    ''' </summary>
    Private Sub lboxSelectFormat_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lboxSelectFormat.DragEnter
        Console.WriteLine("lboxSelectFormat.DragEnter")

        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            Dim fileNames() As String = e.Data.GetData(DataFormats.FileDrop)
            '複数のファイルがドロップされた時は、すべて調べる
            Dim fileName As String
            ' One bad entry refuses the whole drop: a folder or missing path, an extension outside
            ' the four listed, or a template for the format not selected. The extension check
            ' ignores case, as in DragDrop.
            For Each fileName In fileNames
                '調べる
                If System.IO.File.Exists(fileName) = False Then
                    '存在しないものやフォルダはキャンセルする
                    e.Effect = DragDropEffects.None
                    '処理の打ち切り
                    Exit Sub
                End If
                Select Case System.IO.Path.GetExtension(fileName).ToLower
                    Case ".dot", ".dotx"
                        If rdoWord.Checked = False Then
                            e.Effect = DragDropEffects.None
                            '処理の打ち切り
                            Exit Sub
                        End If
                    Case ".jtt", ".jttc"
                        If rdoIchitaro.Checked = False Then
                            e.Effect = DragDropEffects.None
                            '処理の打ち切り
                            Exit Sub
                        End If
                    Case Else
                        '対象外の拡張子
                        e.Effect = DragDropEffects.None
                        '処理の打ち切り
                        Exit Sub
                End Select
            Next fileName

            'すべて対象のファイルなのでコピーを許可する
            e.Effect = DragDropEffects.Copy

        End If
    End Sub

    ''' <summary>
    ''' Resetting mouseTipsPoint to Point.Empty tells the next MouseMove that the pointer has just
    ''' arrived, so that move sets the tooltip without comparing against an old position.
    ''' </summary>
    Private Sub lboxSelectFormat_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxSelectFormat.MouseEnter
        Console.WriteLine("lboxSelectFormat.MouseEnter")
        'マウスが入ったことを記録
        mouseTipsPoint = Point.Empty
    End Sub

    Private Sub lboxSelectFormat_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxSelectFormat.MouseLeave
        Console.WriteLine("lboxSelectFormat.MouseLeave")
        'ToolTipの表示を消す
        With ToolTipPaperFormat
            ' Turning Active off and on again hides any tooltip now showing, while leaving the
            ' component ready for the next time the pointer enters.
            .Active = False
            .Active = True
        End With
        'マウスが出たことを記録
        mouseTipsPoint = Point.Empty
    End Sub

    ''' <summary>
    ''' Two jobs share this handler: keeping the tooltip on the item under the pointer, and starting
    ''' a drag out of the list once the pointer leaves a small box around a recorded left-button
    ''' press.
    ''' </summary>
    Private Sub lboxSelectFormat_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lboxSelectFormat.MouseMove
        Console.WriteLine("lboxSelectFormat.MouseMove")

        Dim nowPoint As New Point(e.X, e.Y)
        'ToolTipの表示を変更する
        If mouseTipsPoint.IsEmpty Then
            'マウスが入って最初のMouseMove
            Dim listBox1 As ListBox = CType(sender, ListBox)
            ' IndexFromPoint returns -1 below the last item, so the tooltip is only set over an
            ' actual item.
            Dim idx As Integer = listBox1.IndexFromPoint(nowPoint)
            If 0 <= idx Then
                With ToolTipPaperFormat
                    'ToolTipの表示を変更
                    .SetToolTip(lboxSelectFormat, lboxSelectFormat.Items(idx))
                    Console.WriteLine("SetToolTip [" & lboxSelectFormat.Items(idx) & "]")
                End With
            End If
            ' Point.Empty is (0, 0), so a move that lands exactly on the list's top-left pixel
            ' stores a value equal to the reset state, and the next move is handled as a first
            ' move again.
            mouseTipsPoint = nowPoint
        Else
            'マウスがコントロールに乗っている時のMouseMove
            Dim listBox1 As ListBox = CType(sender, ListBox)
            Dim idx As Integer = listBox1.IndexFromPoint(nowPoint)
            ' The tooltip text is rewritten only when the item under the pointer differs from the
            ' one under the previous position, so moving within one row keeps the current text.
            If 0 <= idx And idx <> listBox1.IndexFromPoint(mouseTipsPoint) Then
                'マウスの下のアイテムが前のマウスの下と異なっていればToolTipの表示を変更
                With ToolTipPaperFormat
                    'ToolTipの表示を変更
                    .SetToolTip(lboxSelectFormat, lboxSelectFormat.Items(idx))
                    Console.WriteLine("SetToolTip [" & lboxSelectFormat.Items(idx) & "]")
                End With
            End If
            '現在のマウスポインタの位置を記録
            mouseTipsPoint = nowPoint
        End If

        'ドラッグの開始位置が記録されているか調べる
        If Not mouseDownPoint.IsEmpty Then
            'マウスの左ボタンが押されたままなので、ドラッグ開始か調べる
            'ドラッグ開始と判断する大きさを取得
            Dim dragSize As Size = SystemInformation.DragSize
            'ドラッグ開始と判断される大きさのRectangleを作成
            Dim dragRect As New Rectangle( _
                    CInt(mouseDownPoint.X - dragSize.Width / 2), _
                    CInt(mouseDownPoint.Y - dragSize.Height / 2), _
                    dragSize.Width, dragSize.Height)

            'マウスカーソルがRectangleからはみ出した時ドラッグ開始
            If Not dragRect.Contains(e.X, e.Y) Then

                'ドラッグするデータのある場所にカーソル下のアイテムがあるか
                '調べる
                Dim listBox1 As ListBox = CType(sender, ListBox)
                ' The box is SystemInformation.DragSize centred on the press. For a 4 by 4 size
                ' and a press at (50, 20) it spans x 48 to 51 and y 18 to 21, so a move to (52,
                ' 20) starts a drag while (51, 21) does not. The item is taken at the current
                ' point, not the press point, so a fast move can drag the neighbouring row.
                Dim idx As Integer = listBox1.IndexFromPoint(e.X, e.Y)
                'アイテムのインデックスをチェック
                If idx < 0 Then
                    'アイテム上でない時は終了
                    Exit Sub
                End If
                'ドラッグされるデータからファイル名を作成する
                Dim filename = CStr(listBox1.Items(idx))
                ' Each item is treated as a bare file name, and its full path is rebuilt from the
                ' extension using the same word and ICHITARO subfolders that DragDrop copies into.
                ' An item with any other extension cannot be dragged out.
                Select Case System.IO.Path.GetExtension(filename).ToLower
                    Case ".dot", ".dotx"
                        filename = strctMySubject.sInitTempDir & "\word\" & filename
                    Case ".jtt", ".jttc"
                        filename = strctMySubject.sInitTempDir & "\ICHITARO\" & filename
                    Case Else
                        '対象外の拡張子
                        Exit Sub
                End Select
                ' The FileDrop format carries an array of paths, so the single path is wrapped in
                ' a one-element array.
                Dim fns As String() = New String(0) {}
                fns(0) = filename
                'ドラッグの準備。dataオブジェクトに追加したいデータをセット
                Dim data As DataObject = New DataObject(DataFormats.FileDrop, fns)
                ' DoDragDrop blocks until the drop completes or is cancelled. Clearing
                ' mouseDownPoint afterwards means a later move without a new press cannot start a
                ' second drag.
                listBox1.DoDragDrop(data, DragDropEffects.Copy)

                'ドラッグが終了もしくはキャンセルされたので
                'ドラッグの開始位置をクリアする
                mouseDownPoint = Point.Empty
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the left button records a start point; right or middle presses leave mouseDownPoint as
    ''' it was, so they do not begin a drag.
    ''' </summary>
    Private Sub lboxSelectFormat_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lboxSelectFormat.MouseDown
        Console.WriteLine("lboxSelectFormat.MouseDown")
        'マウスの左ボタンが押されたので、ドラッグの開始位置を記録する
        If e.Button = MouseButtons.Left Then
            ' A press at exactly (0, 0) equals Point.Empty, so MouseMove treats it as no press.
            mouseDownPoint = New Point(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Releasing the button before the pointer leaves the drag box clears the start point, so the
    ''' press ends as a plain click on the item.
    ''' </summary>
    Private Sub lboxSelectFormat_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lboxSelectFormat.MouseUp
        Console.WriteLine("lboxSelectFormat.MouseUp")
        'マウスが離されたので、ドラッグの開始位置をクリアする
        mouseDownPoint = Point.Empty
    End Sub

    Private Sub lboxSelectFormat_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles lboxSelectFormat.QueryContinueDrag
        Console.WriteLine("lboxSelectFormat.QueryContinueDrag")

        ' In KeyState the value 2 is the right mouse button. Pressing it at any moment during the
        ' drag cancels the drag, while other keys and buttons leave Action as it was.
        If (e.KeyState And 2) = 2 Then
            'マウスの右ボタンが押されていればキャンセル
            e.Action = DragAction.Cancel
        End If
    End Sub

End Class
