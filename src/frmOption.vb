' Defines an options dialog form with four tab pages and nine labels. The constructor first builds
' the controls through InitializeComponent, then strips the Close command from the window's system
' menu with two USER32 calls. Dispose releases the designer's component container before the base
' form cleans up.
Imports System.Runtime.InteropServices

Partial Public Class frmOption
    Inherits Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label

    Private bFinished As Boolean = False

    '分類処理モード - 設定変更前の設定を保持する
    Private pv_sBunruiModeBefore As String = ""

    Private mouseDownPoint As System.Drawing.Point = System.Drawing.Point.Empty
    Private mouseTipsPoint As System.Drawing.Point = System.Drawing.Point.Empty

    <DllImport("USER32.DLL", EntryPoint:="GetSystemMenu")> _
    Private Shared Function GetSystemMenu(ByVal hWnd As IntPtr, ByVal bRevert As Integer) As IntPtr
    End Function

    <DllImport("USER32.DLL", EntryPoint:="RemoveMenu")> _
    Private Shared Function RemoveMenu(ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
    End Function

    ''' <summary>
    ''' SC_CLOSE is the system-menu command ID for Close. MF_BYCOMMAND (0) makes RemoveMenu read
    ''' nPosition as a command ID, not as a zero-based item position.
    ''' </summary>
    Private Shared SC_CLOSE As Integer = &HF060
    Private Shared MF_BYCOMMAND As Integer = &H0

    ''****************************************************************
    '' 機能      : ダイアログの初期処理を行う
    '' 
    '' 返り値    : 
    '' 機能説明  : 
    '' 備考      : 
    ''****************************************************************
    Public Sub New()
        MyBase.New()
        '
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        '
        InitializeComponent()
        '
        ' InitializeComponent の呼び出しの後で初期化を追加

        Dim menu As IntPtr
        ' Reading Handle creates the window if it does not exist yet. A bRevert of 0 returns the
        ' form's own modifiable copy of the system menu instead of resetting it.
        menu = GetSystemMenu(Handle, 0)
        ' Removing SC_CLOSE also disables the title-bar close button.
        RemoveMenu(menu, SC_CLOSE, MF_BYCOMMAND)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing unless the designer created container-managed components, so
        ' this check prevents a null call.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
