''' <summary>
''' Tests drive the window through its controls, each one inside WithWindow, which takes INI text
''' (or Nothing) and hands the open form to a lambda. Boxes runs a click and returns the message
''' texts shown, or lets a second lambda work the dialog that opens. TextFile writes a file and
''' returns its path. Settings are checked both ways: INI text going into a new window, and a quit
''' writing INI text that a later window reads back.
''' </summary>
Public Class WindowTests

    <Fact>
    Public Sub Start_RestoresSettingsFromIni()
        ' Section and keys in another case; PoListB, CheckBoxA and the form's Top are missing.
        Dim longPath As String = "/tmp/" & New String("a"c, 150) & ".txt"
        Dim ini As String = "[erase]" & vbLf & "polista=" & longPath & vbLf & "CheckBoxB=1" & vbLf & "OptionButton=1" & vbLf & "DropDown=4" & vbLf &
            "[Form]" & vbLf & "left=1500" & vbLf & "Width=9000" & vbLf & "Height=6000" & vbLf & "WindowState=0" & vbLf
        WithWindow(ini,
            Sub(form)
                ' The key "polista" fills box 0 even though its case differs, while the absent
                ' PoListB leaves box 1 empty.
                Assert.Equal(longPath, form.txtPoList(0).Text)
                Assert.Equal("", form.txtPoList(1).Text)
                ' A missing CheckBoxA reads as unchecked, and CheckBoxB=1 checks box 1.
                Assert.False(form.CbxPoList(0).Checked)
                Assert.True(form.CbxPoList(1).Checked)
                Assert.True(form.optChoice(1).Checked)
                Assert.Equal(4, form.cmbWeek.SelectedIndex)
                ' The missing Top gives 0, and the twip values become pixels: at 96 DPI, 15 twips
                ' make a pixel, so left=1500 gives 100.
                Assert.Equal(New Drawing.Rectangle(CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(1500)), 0, CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(9000)), CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(6000))), form.Bounds)
                ' The drop-down shows 10 rows.
                Assert.Equal(form.cmbWeek.ItemHeight * 10 + 2, form.cmbWeek.DropDownHeight)
            End Sub)
    End Sub

    <Fact>
    Public Sub Quit_SavesSettingsAndStartRestoresThem()
        ' Nothing means no INI text, so the window opens with its defaults.
        WithWindow(Nothing,
            Sub(form)
                form.txtPoList(1).Text = "/tmp/b.txt"
                form.CbxPoList(1).Checked = True
                form.optChoice(1).Checked = True
                form.cmbWeek.SelectedIndex = 6
                form.Bounds = New Drawing.Rectangle(30, 40, 600, 400)
                ' Quit both writes the settings and closes the window, which is why the form is
                ' disposed straight after.
                form.cmdQuit.PerformClick()
                Assert.True(form.IsDisposed)
            End Sub)
        Dim saved As String = File.ReadAllText(IniPath)
        Assert.Contains("PoListB=/tmp/b.txt", saved)
        Assert.Contains("DropDown=6", saved)
        ' The file just written is fed back in, so every value set above must survive the round
        ' trip.
        WithWindow(saved,
            Sub(form)
                Assert.Equal("/tmp/b.txt", form.txtPoList(1).Text)
                Assert.True(form.CbxPoList(1).Checked)
                ' Box 0 was never checked, and the round trip must not turn it on.
                Assert.False(form.CbxPoList(0).Checked)
                Assert.True(form.optChoice(1).Checked)
                Assert.Equal(6, form.cmbWeek.SelectedIndex)
                Assert.Equal(New Drawing.Rectangle(30, 40, 600, 400), form.Bounds)
            End Sub)
    End Sub

    <Fact>
    Public Sub Browse_FillsPathFromDialog_CancelKeepsOldPath()
        ' The file exists on disk, so the dialog's Open is accepted.
        Dim list As String = TextFile("browse.txt", "ホース,オーナー")
        WithWindow(Nothing,
            Sub(form)
                form.txtPoList(1).Text = "/tmp/old.txt"
                ' Cancel must leave the earlier text untouched.
                Boxes(AddressOf form.cmdPoListRef(1).PerformClick, Sub(dialog) dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
                Assert.Equal("/tmp/old.txt", form.txtPoList(1).Text)

                Boxes(AddressOf form.cmdPoListRef(1).PerformClick,
                    Sub(dialog)
                        ' The editable combo is the dialog's file-name field, so typing the full
                        ' path and pressing Open picks that file.
                        dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = list
                        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                    End Sub)
                Assert.Equal(list, form.txtPoList(1).Text)
                ' Only the row whose button was clicked changes.
                Assert.Equal("", form.txtPoList(0).Text)

                ' A cancel after that pick leaves box A as it was.
                Boxes(AddressOf form.cmdPoListRef(0).PerformClick, Sub(dialog) dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
                Assert.Equal("", form.txtPoList(0).Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Show_OpensListWithItsProgram_OrSaysWhyNot()
        ' The associated program is a script of the test's own, found on PATH as xdg-open.
        Dim opened As String = Path.Combine(Path.GetTempPath(), "ErasePickUpTests", "opened")
        ' The script writes its working directory and its argument, so the test sees both where
        ' and what was opened.
        Dim opener As String = TextFile("xdg-open", "#!/bin/sh", "echo ""$PWD $1"" > " & opened)
        Process.Start("chmod", "+x " & opener).WaitForExit()
        ' Removing any leftover output makes the wait below depend on this run alone.
        File.Delete(opened)
        ' Putting the folder first on PATH makes this script win over any system xdg-open.
        Environment.SetEnvironmentVariable("PATH", Path.GetDirectoryName(opener) & ":" & Environment.GetEnvironmentVariable("PATH"))
        Dim list As String = TextFile("show.txt", "ホース,オーナー")
        WithWindow(Nothing,
            Sub(form)
                ' An empty box gives a message and launches nothing.
                Assert.Equal({"PO馬一覧テキストが指定されていません。"}, Boxes(AddressOf form.cmdPoListExe(0).PerformClick))
                form.txtPoList(0).Text = list & ".missing"
                ' For a missing file, the message shows the path in brackets on a second line.
                Assert.Equal({"PO馬一覧テキストが見つかりません。" & vbCrLf & "[" & list & ".missing]"}, Boxes(AddressOf form.cmdPoListExe(0).PerformClick))

                form.txtPoList(0).Text = list
                ' No message box appears when the file exists.
                Assert.Empty(Boxes(AddressOf form.cmdPoListExe(0).PerformClick))
                Dim limit As Date = Now.AddSeconds(10)
                ' The program runs on its own, so this polls every 50 ms for up to 10 seconds. The
                ' file may appear before its text does, hence the check for a non-empty read.
                Do Until File.Exists(opened) AndAlso File.ReadAllText(opened) <> "" OrElse Now > limit
                    Thread.Sleep(50)
                Loop
                ' The opener ran in ProgramFolder and got the list path as its only argument.
                Assert.Equal(ProgramFolder & " " & list, File.ReadAllText(opened).Trim())
            End Sub)
    End Sub

    <Fact>
    Public Sub Copy_PutsTheResultOnTheClipboard()
        WithWindow(Nothing,
            Sub(form)
                form.txtPickList.Text = "2026/12/10抹消 オーナー ホース"
                form.cmdCopy.PerformClick()
                ' The clipboard gets the box's text exactly.
                Assert.Equal("2026/12/10抹消 オーナー ホース", Clipboard.GetText())
            End Sub)
    End Sub

    <Fact>
    Public Sub CtrlA_SelectsTheWholeResult()
        WithWindow(Nothing,
            Sub(form)
                form.txtPickList.Text = "line one" & vbCrLf & vbCrLf & "----" & vbCrLf & vbCrLf & "line two" & vbCrLf
                ' The keys reach the box's KeyDown as the window gets them; Ctrl+Shift+A selects nothing.
                Dim keyDown = Sub(args As KeyEventArgs) GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.txtPickList, {args})
                keyDown(New KeyEventArgs(Keys.A Or Keys.Control Or Keys.Shift))
                Assert.Equal(0, form.txtPickList.SelectionLength)
                Dim ctrlA As New KeyEventArgs(Keys.A Or Keys.Control)
                keyDown(ctrlA)
                ' The selection covers all of the text, including the blank lines and the final
                ' line break.
                Assert.Equal(form.txtPickList.Text, form.txtPickList.SelectedText)
                ' Handled, so the box's own Ctrl+A does not take the selection back.
                Assert.True(ctrlA.Handled)
            End Sub)
    End Sub

    <Fact>
    Public Sub Resize_MovesControlsAndKeepsMinimumSize()
        WithWindow(Nothing,
            Sub(form)
                ' 100×100 is below the minimum, so the size snaps to 7200 × 3200 twips, which at
                ' 96 DPI is 480 × 213 pixels.
                form.Size = New Drawing.Size(100, 100)
                Assert.Equal(CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(7200)), form.Width)
                Assert.Equal(CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(3200)), form.Height)

                form.Size = New Drawing.Size(900, 700)
                ' The margin is 120 twips, which is 8 pixels at 96 DPI.
                Dim right As Integer = form.ClientSize.Width - CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(120))
                Assert.Equal(right, form.cmdPoListExe(1).Right)
                ' The browse button sits flush against the left edge of the show button.
                Assert.Equal(form.cmdPoListExe(1).Left, form.cmdPoListRef(1).Right)
                Assert.Equal(right, form.cmdQuit.Right)
                Assert.Equal(right, form.txtPickList.Right)
                Assert.Equal(form.ClientSize.Height - CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(120)), form.cmdQuit.Bottom)
            End Sub)
    End Sub

    <Fact>
    Public Sub Drop_OnPathBoxB_SetsBoxBToTheFirstFile()
        Dim list As String = TextFile("drop.txt", "ホース,オーナー")
        WithWindow(Nothing,
            Sub(form)
                Dim raise = Sub(name As String, data As DataObject, effect As DragDropEffects)
                                Dim args As New DragEventArgs(data, 0, 10, 10, DragDropEffects.All, DragDropEffects.None)
                                ' Calling the protected OnDragEnter or OnDragDrop raises the event
                                ' as a real drag would. The effect the handler leaves is then
                                ' checked.
                                GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form._txtPoList_1, {args})
                                Assert.Equal(effect, args.Effect)
                            End Sub
                Assert.True(form._txtPoList_1.AllowDrop)
                ' Plain text is refused: the effect stays None and the drop changes nothing.
                raise("OnDragEnter", New DataObject(DataFormats.Text, "not a file"), DragDropEffects.None)
                raise("OnDragDrop", New DataObject(DataFormats.Text, "not a file"), DragDropEffects.None)
                Assert.Equal("", form.txtPoList(1).Text)

                ' Only the first dropped file is used, so the second need not exist.
                Dim files As New DataObject(DataFormats.FileDrop, {list, list & ".second"})
                raise("OnDragEnter", files, DragDropEffects.Copy)
                ' The drop leaves Effect at the None the arguments started with, and the text
                ' shows on box 1, the same box as _txtPoList_1.
                raise("OnDragDrop", files, DragDropEffects.None)
                Assert.Equal(list, form.txtPoList(1).Text)
                Assert.Equal("", form.txtPoList(0).Text)
            End Sub)
    End Sub

End Class
