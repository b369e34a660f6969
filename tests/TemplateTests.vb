''' <summary>The test templates of the word-processor tab: list, add, drop, delete and drag out.</summary>
Public Class TemplateTests

    Private ReadOnly WordTemplates As String() = {"A4横段組.dot", "A4縦.dot", "A4縦段組.dot", "B4横.dot", "B4横段組.dot", "B4縦.dot", "B4縦段組.dot", "B5横.dot", "B5縦.dot"}

    Private Function Listed(f As frmOption) As String()
        Return f.lboxSelectFormat.Items.Cast(Of String)().ToArray()
    End Function

    Private Function NewFile(sName As String) As String
        Dim sFile = IO.Path.Combine(NewFolder(), sName)
        IO.File.WriteAllText(sFile, "template")
        Return sFile
    End Function

    ''' <summary>
    ''' Replays a file drop the way Windows Forms does: DragEnter decides the effect, and DragDrop
    ''' is raised only if that effect is Copy. The args are returned so the caller can check whether
    ''' the drop was accepted.
    ''' </summary>
    Private Function Drop(f As frmOption, ParamArray files() As String) As DragEventArgs
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        Raise(f.lboxSelectFormat, "OnDragEnter", e)
        If e.Effect = DragDropEffects.Copy Then Raise(f.lboxSelectFormat, "OnDragDrop", e)
        Return e
    End Function

    <Fact>
    Public Sub ChoosingTheWordProcessorListsItsTemplates()
        Store()
        ' A user .dotx template is listed after the built-in ones, but the .txt file beside it is
        ' not.
        IO.File.WriteAllText(IO.Path.Combine(TemplateDir, "word", "Mine.dotx"), "")
        IO.File.WriteAllText(IO.Path.Combine(TemplateDir, "word", "notes.txt"), "")
        Dim f = Open()
        f.TabControl1.SelectedIndex = 1

        f.rdoIchitaro.PerformClick()
        Assert.Equal(WordTemplates.Select(Function(s) s.Replace(".dot", ".jtt")), Listed(f))
        f.rdoWord.PerformClick()
        Assert.Equal(WordTemplates.Concat({"Mine.dotx"}), Listed(f))
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub AddTemplateCopiesTheChosenFileAndKeepsTheDefaultSelected()
        Dim sFile = NewFile("Mine.dot")
        Store("lboxSelectFormat", "B4縦.dot")
        Dim f = Open()
        f.TabControl1.SelectedIndex = 1

        Modal(Sub() f.btnAddTemplate.PerformClick(),
              Sub(d)
                  ' Only a ComboBox of exactly that type whose text is still empty is picked,
                  ' which skips derived combo types on the dialog; it receives the source path
                  ' before the dialog is accepted.
                  d.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = sFile
                  d.AcceptButton.PerformClick()
              End Sub)

        Assert.True(IO.File.Exists(IO.Path.Combine(TemplateDir, "word", "Mine.dot")))
        Assert.Contains("Mine.dot", Listed(f))
        ' The stored default stays selected after the new template is added.
        Assert.Equal("B4縦.dot", f.lboxSelectFormat.SelectedItem)
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub DroppedTemplatesAreCopiedAndListed()
        Store()
        Dim f = Open()
        f.TabControl1.SelectedIndex = 1
        f.rdoIchitaro.PerformClick()

        ' Both .jtt and .jttc are accepted for Ichitaro, and both dropped files are copied.
        Assert.Equal(DragDropEffects.Copy, Drop(f, NewFile("Mine.jtt"), NewFile("Yours.jttc")).Effect)
        Assert.True(IO.File.Exists(IO.Path.Combine(TemplateDir, "ICHITARO", "Yours.jttc")))
        Assert.Contains("Mine.jtt", Listed(f))
        Assert.Contains("Yours.jttc", Listed(f))
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub DropIsRefusedForFoldersMissingFilesOtherTypesAndTheOtherWordProcessor()
        Store()
        Dim f = Open()
        f.TabControl1.SelectedIndex = 1
        Dim sGood = NewFile("Good.dot")

        For Each sBad In {NewFolder(), IO.Path.Combine(TempRoot, "missing.dot"), NewFile("Mine.txt"), NewFile("Mine.jtt")}
            Assert.Equal(DragDropEffects.None, Drop(f, sGood, sBad).Effect)
        Next
        Assert.Equal(WordTemplates, Listed(f))
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub DeleteRemovesAUserTemplateAfterTheQuestion()
        Store("lboxSelectFormat", "B4縦.dot")
        IO.File.WriteAllText(IO.Path.Combine(TemplateDir, "word", "Mine.dot"), "")
        Dim f = Open()
        f.TabControl1.SelectedIndex = 1
        f.lboxSelectFormat.SelectedItem = "Mine.dot"

        ' Opening the menu is what sets whether Delete is enabled, so the item must be selected
        ' first.
        f.ContextMenuStripPaperFormat.Show(f.lboxSelectFormat, New Point(5, 5))
        Assert.True(f.ToolStripMenuItemDelete.Enabled)
        ' Messages answers OK to the confirmation, which carries out the deletion.
        Dim shown = Messages(Sub() f.ToolStripMenuItemDelete.PerformClick())

        Assert.Equal({"本当に「Mine.dot」を削除しますか？"}, shown)
        Assert.False(IO.File.Exists(IO.Path.Combine(TemplateDir, "word", "Mine.dot")))
        Assert.Equal(WordTemplates, Listed(f))
        ' After the deletion the selection returns to the stored default.
        Assert.Equal("B4縦.dot", f.lboxSelectFormat.SelectedItem)
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub DeleteIsDisabledForNoSelectionTheDefaultAndTheBuiltInTemplates()
        Store("lboxSelectFormat", "B4縦.dot")
        Dim f = Open()
        f.TabControl1.SelectedIndex = 1

        ' Choosing the word processor leaves no item selected.
        f.rdoIchitaro.PerformClick()
        f.ContextMenuStripPaperFormat.Show(f.lboxSelectFormat, New Point(5, 5))
        Assert.False(f.ToolStripMenuItemDelete.Enabled, "no selection")
        f.ContextMenuStripPaperFormat.Close()
        f.rdoWord.PerformClick()

        ' The stored default and a built-in template both keep Delete disabled.
        For Each sTemplate In {"B4縦.dot", "A4縦.dot"}
            f.lboxSelectFormat.SelectedItem = sTemplate
            f.ContextMenuStripPaperFormat.Show(f.lboxSelectFormat, New Point(5, 5))
            Assert.False(f.ToolStripMenuItemDelete.Enabled, sTemplate)
            f.ContextMenuStripPaperFormat.Close()
        Next
        f.btnCan.PerformClick()
    End Sub

    <Fact>
    Public Sub PointingShowsTheNameAndDraggingOutOffersTheFile()
        Store()
        Dim f = Open()
        f.TabControl1.SelectedIndex = 1
        ' A separate window at a fixed screen spot acts as the drop target, accepts a copy and
        ' records the dropped file list.
        Dim target As New Form With {.AllowDrop = True, .StartPosition = FormStartPosition.Manual, .Location = New Point(700, 100)}
        Dim dropped As String() = Nothing
        AddHandler target.DragEnter, Sub(s, e) e.Effect = DragDropEffects.Copy
        AddHandler target.DragDrop, Sub(s, e) dropped = CType(e.Data.GetData(DataFormats.FileDrop), String())
        target.Show()
        Application.DoEvents()
        ' Index 1 is A4縦.dot in the Word list.
        Dim item = f.lboxSelectFormat.GetItemRectangle(1)
        Dim p = f.lboxSelectFormat.PointToScreen(New Point(item.X + 20, item.Y + item.Height \ 2))
        Dim q = target.PointToScreen(New Point(50, 50))

        ' The pointer rests on the item, then the left button drags it onto the other window.
        Dim xdotool = Process.Start("xdotool", String.Format("mousemove {0} {1} sleep 0.3 mousemove {0} {2} sleep 0.3 mousedown 1 sleep 0.2 mousemove {3} {4} sleep 0.2 mousemove {5} {6} sleep 0.3 mousemove {7} {6} sleep 0.3 mouseup 1",
                                                             p.X, p.Y, p.Y + 1, p.X + 10, p.Y + 1, q.X - 5, q.Y, q.X))
        Dim sTip As String = ""
        Dim watch = Stopwatch.StartNew()
        ' Pumps messages until the drop arrives or 10 seconds pass. The first non-empty tooltip is
        ' kept.
        While dropped Is Nothing AndAlso watch.ElapsedMilliseconds < 10000
            Application.DoEvents()
            If sTip = "" Then sTip = f.ToolTipPaperFormat.GetToolTip(f.lboxSelectFormat)
            Threading.Thread.Sleep(10)
        End While
        ' Waiting ensures the pointer script has finished before the target closes.
        xdotool.WaitForExit()
        target.Close()

        Assert.Equal("A4縦.dot", sTip)
        ' The expected path joins the template folder and word with a backslash.
        Assert.Equal({TemplateDir & "\word\A4縦.dot"}, dropped)
        Assert.True(IO.File.Exists(dropped(0)))
        f.btnCan.PerformClick()
    End Sub

End Class
