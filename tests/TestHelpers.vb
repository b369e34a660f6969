Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Steps the tests share: the settings key in a registry of their own, a fresh copy of the
''' shipped templates, the dialog opened as the start opens it, and answers to the modal
''' windows it shows.
''' </summary>
Module TestHelpers

    Public Const SettingsKey As String = "SOFTWARE\Xam16HS"
    Public ReadOnly TempRoot As String = MakeTempRoot()
    Public TemplateDir As String

    Private Function MakeTempRoot() As String
        Dim sRoot = IO.Path.Combine(IO.Path.GetTempPath(), "xam16hs-tests-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sRoot)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(sRoot, "registry"))
        Return sRoot
    End Function

    ''' <summary>Stores only the given name, value pairs, with the templates in a fresh folder.</summary>
    Public Sub Store(ParamArray pairs() As Object)
        Registry.LocalMachine.DeleteSubKeyTree(SettingsKey, False)
        TemplateDir = NewFolder()
        FileIO.FileSystem.CopyDirectory(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmOption).Assembly.Location), "Template"), TemplateDir)
        Using oKey = Registry.LocalMachine.CreateSubKey(SettingsKey)
            oKey.SetValue("InitTempDir", TemplateDir)
            For i = 0 To pairs.Length - 1 Step 2
                oKey.SetValue(CStr(pairs(i)), pairs(i + 1))
            Next
        End Using
    End Sub

    Public Function Stored(sName As String) As Object
        Return Registry.GetValue("HKEY_LOCAL_MACHINE\" & SettingsKey, sName, Nothing)
    End Function

    Public Function NewFolder() As String
        Dim sDir = IO.Path.Combine(TempRoot, Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    Public Function Open() As frmOption
        Set_SubjectCode()
        Dim f As New frmOption()
        f.Show()
        Return f
    End Function

    ''' <summary>Runs action; every modal window it opens is handed to answer. Returns the texts of the message boxes.</summary>
    Public Function Modal(action As Action, answer As Action(Of Form)) As List(Of String)
        Dim shown As New List(Of String)
        Dim seen As New List(Of Form)
        Dim failure As Exception = Nothing
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each f In Application.OpenForms.OfType(Of Form)().Where(Function(o) o.Modal AndAlso Not seen.Contains(o)).ToArray()
                        seen.Add(f)
                        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text IsNot Nothing Then shown.Add(CStr(text.GetValue(f)))
                        Try
                            answer(f)
                        Catch ex As Exception
                            failure = ex
                            f.DialogResult = DialogResult.Cancel
                        End Try
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        If failure IsNot Nothing Then Throw failure
        Return shown
    End Function

    ''' <summary>Answers each message box with the given result.</summary>
    Public Function Messages(action As Action, Optional result As DialogResult = DialogResult.OK) As List(Of String)
        Return Modal(action, Sub(f) f.DialogResult = result)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On method.</summary>
    Public Sub Raise(c As Object, sOnMethod As String, e As EventArgs)
        c.GetType().GetMethod(sOnMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

End Module
