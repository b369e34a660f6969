' Manages the template files kept in the word and ICHITARO subfolders of
' strctMySubject.sInitTempDir, with rdoWord choosing which subfolder and which extensions apply.
' The add button copies the picked files into that subfolder, and the Delete menu item sends the
' selected file to the recycle bin. Before the context menu opens, its Opening handler disables
' Delete when nothing is selected or the selection is the default or a built-in template. After
' each add or delete, the list is rebuilt through SetPaperSizeList and the selection goes back to
' the default template when it is still listed.
Option Explicit On

Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

    'アーカイブ（集合画面内）：削除メニュー-----------------------------------------------
    Private Sub ToolStripMenuItemDelete_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemDelete.Click

        Dim sMsg As String
        Dim sTemplate As String
        Dim i As Integer

        'メッセージの表示
        sTemplate = CType(Me.lboxSelectFormat.SelectedItem, String)
        sMsg = "本当に「" & sTemplate & "」を削除しますか？"
        ' Button2 is the default button, so pressing Enter cancels and only an explicit OK goes on
        ' to delete.
        If MessageBox.Show(sMsg, "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            If rdoWord.Checked Then
                Try
                    ' AllDialogs lets the shell show its own delete dialogs and the file goes to
                    ' the recycle bin; a user cancel is ignored, while any exception skips the
                    ' list rebuild and is swallowed by the empty Catch.
                    My.Computer.FileSystem.DeleteFile(strctMySubject.sInitTempDir & "\word\" & sTemplate, UIOption.AllDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing)

                    '用紙名称のListBox作成
                    Call SetPaperSizeList(Me.lboxSelectFormat, "Word")

                    With Me.lboxSelectFormat
                        ' The first entry is the fallback selection, and the loop below moves it
                        ' to the item that equals sDefTemplate when there is one.
                        .SelectedIndex = 0
                        If Not IsNothing(strctMySubject.sDefTemplate) Then
                            For i = 0 To .Items.Count - 1
                                If strctMySubject.sDefTemplate = .Items(i) Then
                                    .SelectedIndex = i
                                    Exit For
                                End If
                            Next
                        End If
                    End With
                Catch ex As Exception
                End Try
            Else
                Try
                    ' Same sequence as the word branch, run against the ICHITARO subfolder and
                    ' list.
                    My.Computer.FileSystem.DeleteFile(strctMySubject.sInitTempDir & "\ICHITARO\" & sTemplate, UIOption.AllDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing)

                    '用紙名称のListBox作成
                    Call SetPaperSizeList(Me.lboxSelectFormat, "Ichitaro")

                    With Me.lboxSelectFormat
                        .SelectedIndex = 0
                        If Not IsNothing(strctMySubject.sDefTemplate) Then
                            For i = 0 To .Items.Count - 1
                                If strctMySubject.sDefTemplate = .Items(i) Then
                                    .SelectedIndex = i
                                    Exit For
                                End If
                            Next
                        End If
                    End With
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    'アーカイブ（集合画面内）：コンテクストメニュー---------------------------------------
    Private Sub ContextMenuStripPaperFormat_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripPaperFormat.Opening

        ' Stays True, leaving Delete enabled, unless no item is selected or the selected item is
        ' the default or a built-in template.
        Dim bCanDelete As Boolean = True
        Dim sTemplate As String
        Dim sSysTemplate As String

        ' sDefTemplate is Nothing when no default is set, and then matches no item.
        sTemplate = CType(lboxSelectFormat.SelectedItem, String)
        ' With no selection there is nothing to delete.
        If IsNothing(sTemplate) Then
            bCanDelete = False
        Else
            ' The current default template can never be deleted from this menu.
            If strctMySubject.sDefTemplate = sTemplate Then
                bCanDelete = False
            Else
                ' pv_csSystemTemplate holds bare names, so the mode's extension is appended and
                ' both sides are lowered; with rdoWord checked, a built-in A4 blocks both a4.dot
                ' and A4.DOT, though not A4.dotx.
                For Each sSysTemplate In pv_csSystemTemplate
                    If rdoWord.Checked Then
                        If (sSysTemplate & ".dot").ToLower = sTemplate.ToLower Then
                            bCanDelete = False
                            Exit For
                        End If
                    Else
                        If (sSysTemplate & ".jtt").ToLower = sTemplate.ToLower Then
                            bCanDelete = False
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        ' The menu item is looked up by its Name key.
        ContextMenuStripPaperFormat.Items("ToolStripMenuItemDelete").Enabled = bCanDelete
    End Sub

    'オブションタブ：テンプレート追加 Click-----------------------------------------------
    Private Sub btnAddTemplate_Click(sender As System.Object, e As System.EventArgs) Handles btnAddTemplate.Click
        Dim sFName As String
        Dim i As Integer

        'ダイアログボックスインスタンス生成
        Dim OpenFileDialog1 As OpenFileDialog = New OpenFileDialog()

        'はじめのファイル名を指定する
        '何も指定しない場合、空の文字列
        OpenFileDialog1.FileName = ""

        'はじめに表示されるフォルダを指定
        '指定しない（空の文字列）の時は、現在のディレクトリが表示
        OpenFileDialog1.InitialDirectory = _
            System.Environment.GetFolderPath( _
                System.Environment.SpecialFolder.Personal)

        'Wordの場合
        If rdoWord.Checked Then
            OpenFileDialog1.Filter = _
                "Wordのﾃﾝﾌﾟﾚｰﾄ(*.dot;*.dotx)|*.dot;*.dotx"
            'タイトルの設定
            OpenFileDialog1.Title = "追加するテンプレートを選択してください"
        Else
            OpenFileDialog1.Filter = _
                "一太郎のﾃﾝﾌﾟﾚｰﾄ(*.jtt;*.jttc)|*.jtt;*.jttc"
            'タイトルの設定
            OpenFileDialog1.Title = "追加するテンプレートを選択してください"
        End If

        'ダイアログボックスを閉じる前に現在のディレクトリを復元するようにする
        OpenFileDialog1.RestoreDirectory = True

        'ファイルが存在しないときに警告を表示する
        OpenFileDialog1.CheckFileExists = True

        '存在しないパスが指定されたとき警告を表示する
        'デフォルトでTrueなので指定する必要はない
        OpenFileDialog1.CheckPathExists = True

        '複数のファイルを選択するときは選択できるようにする
        OpenFileDialog1.Multiselect = True

        '自動アップグレード機能を無効
        OpenFileDialog1.AutoUpgradeEnabled = False

        'ダイアログボックスを表示し、戻り値が[OK]の時は、選択したファイル名を表示する
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            For Each sFName In OpenFileDialog1.FileNames
                System.Console.WriteLine(sFName)
                ' A missing file ends the whole handler, so later files are not copied and the
                ' list is not rebuilt.
                If System.IO.File.Exists(sFName) = False Then Exit Sub
                ' A file is copied only when its lower-cased extension matches the current mode;
                ' for example Foo.DOTX with rdoWord checked is copied to word\Foo.DOTX, while a
                ' .jtt file is skipped without notice.
                If ".dot" = System.IO.Path.GetExtension(sFName).ToLower OrElse ".dotx" = System.IO.Path.GetExtension(sFName).ToLower Then
                    If rdoWord.Checked Then
                        Try
                            ' AllDialogs lets the shell show its own copy dialogs; a cancel copies
                            ' nothing, and any exception is ignored so the loop goes on to the
                            ' next file.
                            My.Computer.FileSystem.CopyFile(sFName, strctMySubject.sInitTempDir & "\word\" & System.IO.Path.GetFileName(sFName), UIOption.AllDialogs, UICancelOption.DoNothing)
                        Catch ex As Exception
                        End Try
                    End If
                ElseIf ".jtt" = System.IO.Path.GetExtension(sFName).ToLower OrElse ".jttc" = System.IO.Path.GetExtension(sFName).ToLower Then
                    If rdoIchitaro.Checked Then
                        Try
                            My.Computer.FileSystem.CopyFile(sFName, strctMySubject.sInitTempDir & "\ICHITARO\" & System.IO.Path.GetFileName(sFName), UIOption.AllDialogs, UICancelOption.DoNothing)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next

            ' The list is rebuilt once, after all the copies, for whichever mode is active.
            If rdoWord.Checked Then
                '用紙名称のListBox作成
                Call SetPaperSizeList(Me.lboxSelectFormat, "Word")
            Else
                '用紙名称のListBox作成
                Call SetPaperSizeList(Me.lboxSelectFormat, "Ichitaro")
            End If
            ' Same selection restore as after a delete: first the top item, then the default
            ' template if it is listed.
            With Me.lboxSelectFormat
                .SelectedIndex = 0
                If Not IsNothing(strctMySubject.sDefTemplate) Then
                    For i = 0 To .Items.Count - 1
                        If strctMySubject.sDefTemplate = .Items(i) Then
                            .SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
            End With
        End If
    End Sub
End Class
