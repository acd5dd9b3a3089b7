''' <summary> One test for each job the program does, through the settings window as it starts. </summary>
Public Class JobTests

    <Fact>
    Public Sub StartUpBuildsTheMenuFromTheStartFolder()
        OnUi(Sub(root)
                 ' Folders are created out of name order and Beta gets a subfolder, so the
                 ' assertions below can check sorting and nesting; Hidden and DESKTOP.INI exist
                 ' only to be left out.
                 For Each folder As String In {"Gamma", "Alpha", "Beta/Inner", "Hidden"}
                     Directory.CreateDirectory(Path.Combine(root, "Menu", folder))
                 Next
                 For Each file As String In {"b.lnk", "a.lnk", "notes.txt", "DESKTOP.INI"}
                     IO.File.WriteAllText(Path.Combine(root, "Menu", file), "")
                 Next
                 ' The hidden list is written in lower case while the folder and file names are
                 ' not, so the expected menu shows that names match regardless of case; with
                 ' ShowAllFlg off, notes.txt is expected to drop out while both .lnk files stay.
                 WriteSettings(root, "BL,ShowAllFlg=False", "ST,HiddenFile=hidden;desktop.ini")
                 Dim form As SettingsForm = LoadForm()

                 Dim items As ToolStripItemCollection = form.TrayContextMenu.Items
                 ' Folders come first, then files, each in name order (Alpha, Beta, Gamma, then
                 ' a.lnk, b.lnk), although Gamma and b.lnk were created first.
                 Assert.Equal({"Alpha", "Beta", "Gamma", "a.lnk", "b.lnk"}, items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
                 ' Beta is a folder, so its entry is a ToolStripMenuItem whose drop-down holds the
                 ' Inner subfolder.
                 Assert.Equal("Inner", DirectCast(Item(items, "Beta"), ToolStripMenuItem).DropDownItems(0).Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub LeftClickOnAnEntryStartsIt()
        OnUi(Sub(root)
                 Script(Path.Combine(root, "Menu", "run.sh"), Path.Combine(root, "ran.txt"))
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()

                 Press(Item(form.TrayContextMenu.Items, "run.sh"), MouseButtons.Left)

                 ' An empty text in ran.txt is the expected result of a start with no arguments;
                 ' compare args.txt below, which receives the typed parameters.
                 Assert.Equal("", WaitForText(Path.Combine(root, "ran.txt")))
                 Assert.Empty(Shown(form))
             End Sub)
    End Sub

    <Fact>
    Public Sub ActionMenuRunsWithTheTypedParameters()
        OnUi(Sub(root)
                 Script(Path.Combine(root, "Menu", "run.sh"), Path.Combine(root, "args.txt"))
                 Dim shortcut = New IWshRuntimeLibrary.WshShell().CreateShortcut(Path.Combine(root, "Menu", "tool.lnk"))
                 shortcut.TargetPath = Path.Combine(root, "Menu", "run.sh")
                 shortcut.Save()
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 Dim app As MenuConfig = form.App

                 ' A right click opens the action menu instead of starting the entry; for a .lnk
                 ' entry it is expected to list messages 1, 2 and 3.
                 Press(Item(form.TrayContextMenu.Items, "tool.lnk"), MouseButtons.Right)
                 Assert.Equal({app.GetMessage(1), app.GetMessage(2), app.GetMessage(3)}, form.ProgramMenu.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))

                 ' The Apps key on the selected entry does what a right-click does.
                 form.TrayContextMenu.Show()
                 Item(form.TrayContextMenu.Items, "run.sh").Select()
                 ' ProcessCmdKey is not public on ToolStripItem, so reflection is used to deliver
                 ' the Apps key to the selected run.sh entry as if it had been typed.
                 GetType(ToolStripItem).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Item(form.TrayContextMenu.Items, "run.sh"), {New Message(), Keys.Apps})
                 ' For the plain script only messages 1 and 2 are expected, so the third action
                 ' appears only for shortcuts.
                 Assert.Equal({app.GetMessage(1), app.GetMessage(2)}, form.ProgramMenu.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
                 ' The handler is queued before the click that opens ParamInputForm, so it is
                 ' already in place to type the parameters and press OK when the dialog appears.
                 WhenShown(Of ParamInputForm)(Sub(dialog)
                                                  dialog.TextBoxParam.Text = "one two"
                                                  dialog.ButtonOK.PerformClick()
                                              End Sub)
                 form.RunWithParamItem.PerformClick()

                 ' The run goes to run.sh, the entry last selected, and args.txt must hold exactly
                 ' the typed text.
                 Assert.Equal("one two", WaitForText(Path.Combine(root, "args.txt")))
             End Sub)
    End Sub

    <Fact>
    Public Sub RunAsAdministratorStartsProgramsAndOpensDocumentsWithTheirProgram()
        OnUi(Sub(root)
                 ' The upper-case name with an .EXE extension is expected to be started directly
                 ' as a program, not through a file association.
                 Script(Path.Combine(root, "Menu", "TOOL.EXE"), Path.Combine(root, "tool.txt"))
                 ' The program is not on the search path, and the two spaces survive only as one argument.
                 Dim opener As String = Script(Path.Combine(root, "bin", "open.sh"), Path.Combine(root, "opened.txt"))
                 IO.File.WriteAllText(Path.Combine(root, "Menu", "my  doc.apptest"), "")
                 Try
                     Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".apptest").SetValue("", "AppTestFile")
                     ' The .apptest extension maps to the AppTestFile class, whose open command is
                     ' the opener script followed by %1, the place for the document path.
                     Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("AppTestFile\shell\open\command").SetValue("", opener & " %1")
                     WriteSettings(root)
                     Dim form As SettingsForm = LoadForm()

                     For Each entry As String In {"TOOL.EXE", "my  doc.apptest"}
                         Press(Item(form.TrayContextMenu.Items, entry), MouseButtons.Right)
                         form.RunAsAdminItem.PerformClick()
                     Next

                     Assert.Equal("", WaitForText(Path.Combine(root, "tool.txt")))
                     ' The document goes through its association, and opened.txt must hold its
                     ' full path with both spaces intact.
                     Assert.Equal(Path.Combine(root, "Menu", "my  doc.apptest"), WaitForText(Path.Combine(root, "opened.txt")))
                     Assert.Empty(Shown(form))
                     ' A file with no extension has no association, so the lookup is expected to
                     ' give an empty string.
                     Assert.Equal("", form.ProgramLocator.GetAssociatedProgramPath(Path.Combine(root, "Menu", "noext")))
                 Finally
                     ' Passing False keeps cleanup from throwing when a key was never created, for
                     ' instance after a failed CreateSubKey above.
                     Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(".apptest", False)
                     Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("AppTestFile", False)
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub OkSavesTheSettingsAndCancelRestoresThem()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 OpenSettings(form)
                 form.CheckBoxShowAll.Checked = False
                 form.CheckBoxExtension.Checked = True
                 form.TextBoxFontSize.Text = "12"
                 form.TextBoxMenuLevel.Text = "3"
                 form.RadioButtonDate.Checked = True
                 form.TextBoxHiddenFile.Text = "x;;y"
                 form.ButtonOK.PerformClick()
                 Assert.Empty(Shown(form))
                 Assert.False(form.Visible)

                 ' A second form reads the file again, so BackupSettings shows what OK wrote: the
                 ' date radio button is stored as FileSort 2, and the empty hidden entry is
                 ' dropped, turning x;;y into x;y.
                 Dim reloaded As SettingsForm = LoadForm()
                 Dim saved As MenuConfig.AppSettings = reloaded.BackupSettings
                 Assert.Equal({"False", "True", "12", "3", "2", "x;y"}, {saved.ShowAllFlag.ToString(), saved.ExtHiddenFlag.ToString(), saved.FontSize.ToString(), saved.MenuLevel.ToString(), saved.FileSort.ToString(), saved.HiddenFileList})

                 OpenSettings(reloaded)
                 reloaded.TextBoxFontSize.Text = "20"
                 ' Cancel must discard the typed 20: Serial keeps 12, and the box shows 12 again
                 ' once the window reopens.
                 reloaded.ButtonCancel.PerformClick()
                 Assert.Equal(12, reloaded.Serial.FontSize)
                 OpenSettings(reloaded)
                 Assert.Equal("12", reloaded.TextBoxFontSize.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub StartUpShortcutIsWrittenAndRemovedOnOk()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 Dim link As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup) & Path.DirectorySeparatorChar & ProductName() & ".lnk"
                 Try
                     OpenSettings(form)
                     form.CheckBoxStartup.Checked = True
                     form.ButtonOK.PerformClick()
                     ' The link is read back through the stub shortcut, so only its LinkInfo
                     ' target is compared with the running executable's path.
                     Assert.Equal(Application.ExecutablePath, New IWshRuntimeLibrary.WshShell().CreateShortcut(link).TargetPath)

                     OpenSettings(form)
                     form.CheckBoxStartup.Checked = False
                     form.ButtonOK.PerformClick()
                     Assert.False(IO.File.Exists(link))
                     Assert.Empty(Shown(form))
                 Finally
                     ' File.Delete raises no error for a file that is already gone, so this
                     ' cleanup also runs after the link was removed above.
                     IO.File.Delete(link)
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub HotKeyIsRegisteredAndTogglesTheMenu()
        OnUi(Sub(root)
                 IO.File.WriteAllText(Path.Combine(root, "Menu", "a.lnk"), "")
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 OpenSettings(form)
                 form.CheckBoxShortCutKeyFlg.Checked = True
                 Raise(form, "ShortCutKeyKeyDown", New KeyEventArgs(Keys.Control Or Keys.Shift Or Keys.M))
                 Assert.Equal("[Ctrl]+[Shift]+M", form.TextBoxShortCutKey.Text)
                 form.ButtonOK.PerformClick()
                 Assert.Empty(Shown(form))

                 ' The hot key message carries the id kept in State; the first one shows the tray
                 ' menu, the second hides it again.
                 SendHotKey(form, form.State.HotKeyId)
                 Assert.True(form.TrayContextMenu.Visible)
                 SendHotKey(form, form.State.HotKeyId)
                 Assert.False(form.TrayContextMenu.Visible)
             End Sub)
    End Sub

    <Fact>
    Public Sub RegistrationWithAMadeUpSerialLeavesTheExtraOptionsHidden()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 OpenSettings(form)
                 For Each text As String In {"SerialID=0102030405060708" & vbCrLf & "SerialPS=12345678", "", "Serial=1"}
                     WhenShown(Of RegistrationForm)(Sub(dialog)
                                                        dialog.TextBoxSerial.Text = text
                                                        dialog.ButtonOK.PerformClick()
                                                    End Sub)
                     form.ButtonRegist.PerformClick()
                     ' Mono leaves the owner disabled when a modal dialog is hidden rather than closed.
                     form.Enabled = True
                 Next

                 Assert.True(form.ButtonRegist.Visible)
                 Assert.False(form.CheckBoxCacheMode.Visible)
                 ' Three texts are tried but only two copies of message 302 are expected, so one
                 ' attempt is expected to end without that message, and none unlocks the extra
                 ' options.
                 Assert.Equal({form.App.GetMessage(302), form.App.GetMessage(302)}, Shown(form))
             End Sub)
    End Sub
End Class
