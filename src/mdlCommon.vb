Imports System.Runtime.InteropServices
Imports Microsoft.Win32

'--------------------------------------------------------------------------------
'   モジュール名 :  mdlCommon
'
'   処理概要    :  共通の設定値と設定レジストリの読み書き
'--------------------------------------------------------------------------------
Module mdlCommon

    '設定レジストリのキー（値の名前は SET_OPTION のフィールド名）
    Private Const REG_KEY As String = "SOFTWARE\Xam16HS"

    ''' <summary>
    ''' The live controls of the options dialog, one field for each, named as the control.
    ''' </summary>
    Public Structure SET_OPTION
        ''' <summary>
        ''' Each field name doubles as the registry value name that SetOption reads and
        ''' WriteRegistry writes, so renaming a field moves its setting to a new value name. Any
        ''' field that is not a TextBox, NumericUpDown or ListBox is handled through its Checked
        ''' property and stored as 1 or 0.
        ''' </summary>
        Dim txtDir2016 As TextBox
        Dim txtDir2015 As TextBox
        Dim txtDir2014 As TextBox
        Dim txtDir2013 As TextBox
        Dim txtDir2012 As TextBox
        Dim txtDir2011 As TextBox
        Dim txtDir2010 As TextBox
        Dim txtDir2009 As TextBox
        Dim txtDir2008 As TextBox
        Dim txtDir2007 As TextBox
        Dim txtDir2006 As TextBox
        Dim txtDir2005 As TextBox
        Dim txtDir2004 As TextBox
        Dim txtDir2003 As TextBox
        Dim txtDir2002 As TextBox
        Dim txtDir2001 As TextBox
        Dim txtDir2000 As TextBox
        Dim chkUpdate2015 As CheckBox
        Dim chkUpdate2014 As CheckBox
        Dim chkUpdate2013 As CheckBox
        Dim chkUpdate2012 As CheckBox
        Dim chkUpdate2011 As CheckBox
        Dim chkUpdate2010 As CheckBox
        Dim chkUpdate2009 As CheckBox
        Dim chkUpdate2008 As CheckBox
        Dim chkUpdate2007 As CheckBox
        Dim chkUpdate2006 As CheckBox
        Dim chkUpdate2005 As CheckBox
        Dim chkUpdate2004 As CheckBox
        Dim rdoWord As RadioButton
        Dim rdoIchitaro As RadioButton
        Dim rdoAuto As RadioButton
        Dim rdoManual As RadioButton
        Dim lboxSelectFormat As ListBox
        Dim rdoKougo As RadioButton
        Dim rdoBetubetu As RadioButton
        Dim rdoMondaiOnly As RadioButton
        Dim rdoKaitouOnly As RadioButton
        Dim chkHistory As CheckBox
        Dim chkOPutFileNo As CheckBox
        Dim chkOPutNendo As CheckBox
        Dim chkOPutNittei As CheckBox
        Dim chkOPutMemo As CheckBox
        Dim chkOPutJoken As CheckBox
        Dim chkOPutBunrui As CheckBox
        Dim chkOPutBikou As CheckBox
        Dim chk2016 As CheckBox
        Dim chk2015 As CheckBox
        Dim chk2014 As CheckBox
        Dim chk2013 As CheckBox
        Dim chk2012 As CheckBox
        Dim chk2011 As CheckBox
        Dim chk2010 As CheckBox
        Dim chk2009 As CheckBox
        Dim chk2008 As CheckBox
        Dim chk2007 As CheckBox
        Dim chk2006 As CheckBox
        Dim chk2005 As CheckBox
        Dim chk2004 As CheckBox
        Dim chk2003 As CheckBox
        Dim chk2002 As CheckBox
        Dim chk2001 As CheckBox
        Dim chk2000 As CheckBox
        Dim rdoPreDspON As RadioButton
        Dim rdoPreDspOFF As RadioButton
        Dim rdoUpdateAuto As RadioButton
        Dim rdoUpdateDay As RadioButton
        Dim rdoUpdateWeek As RadioButton
        Dim rdoUpdateMonth As RadioButton
        Dim rdoUpdateManual As RadioButton
        Dim rdoTargetAll As RadioButton
        Dim rdoTargetNotAll As RadioButton
        Dim rdoUpdateFileAll As RadioButton
        Dim rdoUpdateFileParts As RadioButton
        Dim rdoUpdateFileManual As RadioButton
        Dim chkUpdateFileWord As CheckBox
        Dim chkUpdateFileIchitaro As CheckBox
        Dim chkUpdateFilePDF As CheckBox
        Dim chkUpdateFileTXT As CheckBox
        Dim chkUpdateFileTXT0 As CheckBox
        Dim chkUseProxy As CheckBox
        Dim txtProxyURL As TextBox
        Dim nudProxyPort As NumericUpDown
        Dim rdoOldBunruiMode As RadioButton
        Dim rdoNewBunruiMode As RadioButton
    End Structure

    ''' <summary>
    ''' Filled by Set_SubjectCode before the form opens and shared through strctMySubject with the
    ''' template handlers, which build folder paths from sInitTempDir and match list items against
    ''' sDefTemplate.
    ''' </summary>
    Public Structure MY_SUBJECT
        Dim sUserLevelWindows As String
        Dim sDataDir() As String
        Dim sInitTempDir As String
        Dim sDefTemplate As String
    End Structure

    Public strctMySubject As MY_SUBJECT
    Public pb_bChangeConfigFlag As Boolean
    Public pb_bChangeConfigFlag2 As Boolean
    Public pb_bConfigWriteSuccess As Boolean
    Public pb_sBunruiMode As String

    '標準で添付するテンプレート（拡張子なし）
    Public pv_csSystemTemplate() As String = {"A4横段組", "A4縦", "A4縦段組", "B4横", "B4横段組", "B4縦", "B4縦段組", "B5横", "B5縦"}

    ''' <summary>
    ''' Plain Win32 SendMessage, used here only by SetShieldIconButton to send BCM_SETSHIELD to a
    ''' button.
    ''' </summary>
    <DllImport("USER32.DLL", EntryPoint:="SendMessage")> _
    Private Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    Private Const BCM_SETSHIELD As Integer = &H160C

    ''' <summary>
    ''' The settings are loaded before the form is created, so strctMySubject is already filled when
    ''' the form starts. Application.Run then blocks until the form closes, which the tests rely on.
    ''' </summary>
    Public Sub Main()
        Call Set_SubjectCode()
        Application.Run(New frmOption())
    End Sub

    '--------------------------------------------------------------------------------
    '   機能        :  設定レジストリを strctMySubject に読み込む
    '--------------------------------------------------------------------------------
    Public Sub Set_SubjectCode()
        Dim i As Integer

        With strctMySubject
            ' There are seventeen slots, and index i stands for the year 2000 + i, so sDataDir(3)
            ' holds the 2003 folder. A year with no stored value gets an empty string, and every
            ' path is lower-cased.
            ReDim .sDataDir(16)
            For i = 0 To 16
                .sDataDir(i) = CStr(GetReg("txtDir" & CStr(2000 + i), "")).ToLower
            Next i
            .sUserLevelWindows = GetReg("UserLevelWindows", "admin")
            ' Without a stored InitTempDir, templates live in a Template folder beside the
            ' executable. Callers append the word or ICHITARO subfolder to it.
            .sInitTempDir = GetReg("InitTempDir", System.IO.Path.Combine(Application.StartupPath, "Template"))
            ' This stays Nothing when no default template is stored, and the list code then has no
            ' item to reselect.
            .sDefTemplate = GetReg("lboxSelectFormat", Nothing)
        End With
        ' Only a stored value of 1 gives "New". A 0, any other number or no value at all gives
        ' "Old".
        If GetReg("rdoNewBunruiMode", 0) = 1 Then
            pb_sBunruiMode = "New"
        Else
            pb_sBunruiMode = "Old"
        End If
    End Sub

    ''' <summary>
    ''' Values are read from HKEY_LOCAL_MACHINE under REG_KEY. Registry.GetValue returns Nothing
    ''' both when the value is absent and when the key does not exist, and either case returns
    ''' oDefault. A stored value keeps its registry type, so a DWORD comes back boxed as an Integer.
    ''' </summary>
    Private Function GetReg(ByVal sName As String, ByVal oDefault As Object) As Object
        Dim oValue As Object = Registry.GetValue("HKEY_LOCAL_MACHINE\" & REG_KEY, sName, Nothing)
        If oValue Is Nothing Then Return oDefault
        Return oValue
    End Function

    '--------------------------------------------------------------------------------
    '   機能        :  設定レジストリを画面の各コントロールに表示する
    '--------------------------------------------------------------------------------
    Public Sub SetOption(ByVal udtOption As SET_OPTION)
        Dim oValue As Object
        Dim oControl As Object

        ' Public fields are walked by reflection, and each field's stored value is looked up by
        ' the field's own name.
        For Each fInfo As System.Reflection.FieldInfo In GetType(SET_OPTION).GetFields()
            oValue = GetReg(fInfo.Name, Nothing)
            oControl = fInfo.GetValue(udtOption)
            ' A missing value leaves the control as the designer set it. The ListBox is skipped
            ' here because it is filled and selected after the loop.
            If oValue Is Nothing Or TypeOf oControl Is ListBox Then
                '未設定の値はデザイナーの状態のまま
            ElseIf TypeOf oControl Is TextBox Then
                oControl.Text = CStr(oValue)
            ElseIf TypeOf oControl Is NumericUpDown Then
                oControl.Value = CDec(oValue)
            Else
                ' Check boxes and radio buttons are checked only when the stored value is 1. For
                ' example, chk2005 stored as 1 ticks it and 0 clears it.
                oControl.Checked = (CInt(oValue) = 1)
            End If
        Next

        '用紙名称のListBox作成と既定のテンプレートの選択
        If udtOption.rdoWord.Checked Then
            SetPaperSizeList(udtOption.lboxSelectFormat, "Word")
        Else
            SetPaperSizeList(udtOption.lboxSelectFormat, "Ichitaro")
        End If
        With udtOption.lboxSelectFormat
            ' The first item is selected, then replaced by the stored default if the rebuilt list
            ' contains it. With "B4縦.jtt" stored and Ichitaro chosen, that item ends up selected.
            ' An empty list leaves nothing selected.
            If .Items.Count > 0 Then .SelectedIndex = 0
            If strctMySubject.sDefTemplate IsNot Nothing AndAlso .Items.Contains(strctMySubject.sDefTemplate) Then .SelectedItem = strctMySubject.sDefTemplate
        End With
    End Sub

    '--------------------------------------------------------------------------------
    '   機能        :  画面の各コントロールの状態を設定レジストリに書き込む
    '--------------------------------------------------------------------------------
    Public Sub WriteRegistry(ByVal udtOption As SET_OPTION)
        Dim oControl As Object

        Try
            ' CreateSubKey opens the key or creates it, and it needs write access to
            ' HKEY_LOCAL_MACHINE. A failure here or in any SetValue goes to the Catch.
            Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(REG_KEY)
                For Each fInfo As System.Reflection.FieldInfo In GetType(SET_OPTION).GetFields()
                    oControl = fInfo.GetValue(udtOption)
                    If TypeOf oControl Is ListBox Then
                        ' When nothing is selected nothing is written, so the previously stored
                        ' default template stays.
                        If oControl.SelectedItem IsNot Nothing Then oKey.SetValue(fInfo.Name, CStr(oControl.SelectedItem))
                    ElseIf TypeOf oControl Is TextBox Then
                        oKey.SetValue(fInfo.Name, oControl.Text)
                    ElseIf TypeOf oControl Is NumericUpDown Then
                        ' The value is stored as an Integer, and CInt rounds any fraction.
                        oKey.SetValue(fInfo.Name, CInt(oControl.Value))
                    Else
                        ' The value is stored as 1 or 0, the same form that SetOption reads back.
                        oKey.SetValue(fInfo.Name, IIf(oControl.Checked, 1, 0))
                    End If
                Next
                oKey.Flush()
            End Using
            ' This is set only after every value is written and the key is closed. The flag is the
            ' only report of the outcome, because the Sub returns nothing.
            pb_bConfigWriteSuccess = True
        Catch ex As Exception
            ' The error text is shown and the flag is cleared. Values written before the failure
            ' stay written.
            MsgBox("設定を保存できませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "エラー")
            pb_bConfigWriteSuccess = False
        End Try
    End Sub

    Public Function IsExistDataDir(ByVal iYear As Integer, ByVal sDir As String) As Boolean
        ' The result depends only on whether the folder exists.
        Return System.IO.Directory.Exists(sDir)
    End Function

    '--------------------------------------------------------------------------------
    '   機能        :  テンプレートフォルダのファイル名を並べてリストに表示する
    '--------------------------------------------------------------------------------
    Public Sub SetPaperSizeList(ByVal lbox As ListBox, ByVal sWapuro As String)
        Dim sDir As String
        Dim csExt() As String
        Dim sNames As New List(Of String)

        ' Any sWapuro other than "Word" selects the ICHITARO folder and the Ichitaro extensions.
        If sWapuro = "Word" Then
            sDir = strctMySubject.sInitTempDir & "\word\"
            csExt = {".dot", ".dotx"}
        Else
            sDir = strctMySubject.sInitTempDir & "\ICHITARO\"
            csExt = {".jtt", ".jttc"}
        End If
        ' A missing folder gives an empty list rather than an error.
        If System.IO.Directory.Exists(sDir) Then
            For Each sFile As String In System.IO.Directory.GetFiles(sDir)
                ' Extensions are compared lower-cased, so "Letter.DOTX" is listed, while files
                ' with other extensions are left out.
                If Array.IndexOf(csExt, System.IO.Path.GetExtension(sFile).ToLower) >= 0 Then
                    sNames.Add(System.IO.Path.GetFileName(sFile))
                End If
            Next
        End If
        ' The sort is ordinal, by code point. "A4横段組.jtt" comes before "A4縦.jtt" because 横 sorts
        ' below 縦, and "A4縦.jtt" comes before "A4縦段組.jtt" because "." sorts below 段.
        sNames.Sort(StringComparer.Ordinal)
        ' Clearing the list drops its selection, so callers reselect an item afterwards.
        lbox.Items.Clear()
        lbox.Items.AddRange(sNames.ToArray())
    End Sub

    '--------------------------------------------------------------------------------
    '   機能        :  問題・解答の出力順序のサンプルを表示する
    '
    '   備考        :  1 交互, 2 別々, 3 問題のみ, 4 解答のみ
    '--------------------------------------------------------------------------------
    Public Sub ViewOutputLayout(ByVal rch As RichTextBox, ByVal iLayout As Integer)
        ' Any iLayout outside 1 to 4 leaves the box text as it was.
        Select Case iLayout
            Case 1
                rch.Text = "問題1" & vbLf & "解答1" & vbLf & "問題2" & vbLf & "解答2" & vbLf & "問題3" & vbLf & "解答3"
            Case 2
                rch.Text = "問題1" & vbLf & "問題2" & vbLf & "問題3" & vbLf & "解答1" & vbLf & "解答2" & vbLf & "解答3"
            Case 3
                rch.Text = "問題1" & vbLf & "問題2" & vbLf & "問題3"
            Case 4
                rch.Text = "解答1" & vbLf & "解答2" & vbLf & "解答3"
        End Select
    End Sub

    'OKボタンヘシールドアイコン設定
    Public Sub SetShieldIconButton(ByVal hWnd As IntPtr)
        ' BCM_SETSHIELD is sent with lParam 1, which turns the shield icon on. hWnd must be the
        ' handle of a button.
        SendMessage(hWnd, BCM_SETSHIELD, IntPtr.Zero, New IntPtr(1))
    End Sub

    'キー登録済みか（登録キーの確認は登録サービスが行う）
    Public Function IsUserRegistDone() As Boolean
        ' A missing RegistKey is passed on as an empty string, and clsRegistKey.IsValidKey alone
        ' decides the result.
        Return clsRegistKey.IsValidKey(CStr(GetReg("RegistKey", "")))
    End Function

    Public Sub WriteRegistInfo(ByVal sKey As String)
        ' Registry.SetValue creates the key if needed and writes a string under the same value
        ' name that IsUserRegistDone reads. It throws if HKEY_LOCAL_MACHINE cannot be written.
        Registry.SetValue("HKEY_LOCAL_MACHINE\" & REG_KEY, "RegistKey", sKey)
    End Sub

End Module
