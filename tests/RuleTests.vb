''' <summary> The rules that the jobs rest on. </summary>
Public Class RuleTests

    <Fact>
    Public Sub LoadSettingsClampsBoundsAndFallsBackToDefaults()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim app As MenuConfig = LoadForm().App
                 ' Low values: FontSize 0 and MenuLevel 0 rise to 1, FileSort 3 is out of range
                 ' and gives 0 rather than 2, and ShowMode -1 gives 0.
                 Dim low As MenuConfig.AppSettings = app.LoadSettings(New Dictionary(Of String, String) From {{"IN,FontSize", "0"}, {"IN,MenuLevel", "0"}, {"IN,FileSort", "3"}, {"IN,ShowMode", "-1"}})
                 Assert.Equal({1, 1, 0, 0}, {low.FontSize, low.MenuLevel, low.FileSort, low.ShowMode})
                 ' High values: FontSize 10000 stops at 9999 and MenuLevel 200 at 126, while
                 ' FileSort 2 and ShowMode 1 are in range and kept.
                 Dim high As MenuConfig.AppSettings = app.LoadSettings(New Dictionary(Of String, String) From {{"IN,FontSize", "10000"}, {"IN,MenuLevel", "200"}, {"IN,FileSort", "2"}, {"IN,ShowMode", "1"}})
                 Assert.Equal({9999, 126, 2, 1}, {high.FontSize, high.MenuLevel, high.FileSort, high.ShowMode})

                 ' A foreign Software name or an empty Version makes the whole map count as wrong,
                 ' so the given FontSize 20 is ignored and the default 9 comes back.
                 For Each wrong As KeyValuePair(Of String, String) In {New KeyValuePair(Of String, String)("ST,Software", "Other"), New KeyValuePair(Of String, String)("ST,Version", "")}
                     Dim loaded As MenuConfig.AppSettings = app.LoadSettings(New Dictionary(Of String, String) From {{"IN,FontSize", "20"}, {wrong.Key, wrong.Value}})
                     Assert.Equal(9, loaded.FontSize)
                 Next
             End Sub)
    End Sub

    <Fact>
    Public Sub SettingsFileRoundTrip()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 Dim settings As New MenuConfig.AppSettings
                 form.App.ApplyDefaultSettings(settings)
                 ' Fields are moved off their defaults, including a hidden list holding an equals
                 ' sign and a key text with brackets, so the round trip shows these survive the
                 ' file format.
                 settings.ShortCutKeyFlag = True
                 settings.ShortCutKey = "[Alt]+F5"
                 settings.StartPath = Path.Combine(root, "Menu")
                 settings.ShowAllFlag = False
                 settings.FontSize = 14
                 settings.FileSort = 1
                 settings.HiddenFileList = "a=b;c"
                 settings.IconPointX = 40
                 settings.SerialId = "1234"
                 ' The new folder does not exist yet, so WriteIniSection is expected to create it
                 ' before writing.
                 Dim file As String = Path.Combine(root, "new", "settings.dat")

                 Assert.True(form.Messages.WriteIniSection(file, form.App.BuildSettingsMap(settings)))
                 Dim read As New Dictionary(Of String, String) From {{"stale", "1"}}
                 Assert.True(form.Messages.TryReadSettings(file, read, True))
                 Assert.Equal(settings, form.App.LoadSettings(read))
                 Assert.Empty(Shown(form))

                 Assert.True(form.Messages.TryReadSettings(Path.Combine(root, "missing.dat"), read, True))
                 ' A missing file counts as success with nothing read, and the stale entry put in
                 ' earlier is gone too, so the dictionary is emptied rather than added to.
                 Assert.Empty(read)
                 ' FileShare.None blocks every other open of the file while this stream lives, so
                 ' the read is expected to fail and report False.
                 Using locked As New FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                     Assert.False(form.Messages.TryReadSettings(file, read, True))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub KeyTextIsRegisteredAsTyped()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim helper As AppHelper = LoadForm().Messages
                 Dim text As String = helper.GetKeyString(New KeyEventArgs(Keys.Control Or Keys.Shift Or Keys.M))
                 Assert.Equal("[Ctrl]+[Shift]+M", text)
                 ' Alt together with the Menu key, which is Alt itself, gives just [Alt]: a
                 ' modifier key adds no key name of its own.
                 Assert.Equal("[Alt]", helper.GetKeyString(New KeyEventArgs(Keys.Alt Or Keys.Menu)))
                 Assert.True(helper.RegisterShortcut(1, text))
                 ' A key name that is not known cannot be registered, so the result is False.
                 Assert.False(helper.RegisterShortcut(1, "[Ctrl]+NoSuchKey"))
             End Sub)
    End Sub

    <Fact>
    Public Sub FontSizeAndMenuLevelBoxesKeepTheirRanges()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 OpenSettings(form)
                 ' Font box: 0 and abc are replaced by 9, and 250 is capped at 100, a narrower
                 ' range than the 9999 that loading allows.
                 For Each pair As String() In {({"0", "9"}), ({"250", "100"}), ({"abc", "9"})}
                     form.TextBoxFontSize.Text = pair(0)
                     Assert.Equal(pair(1), form.TextBoxFontSize.Text)
                 Next
                 ' Menu level box: 0 rises to 1, 200 stops at 126, and abc falls back to 7.
                 For Each pair As String() In {({"0", "1"}), ({"200", "126"}), ({"abc", "7"})}
                     form.TextBoxMenuLevel.Text = pair(0)
                     Assert.Equal(pair(1), form.TextBoxMenuLevel.Text)
                 Next
                 ' Serial follows the boxes, holding the values left by the last entry of each
                 ' list.
                 Assert.Equal({9, 7}, {form.Serial.FontSize, form.Serial.MenuLevel})
             End Sub)
    End Sub

    <Fact>
    Public Sub OkRefusesInvalidSettings()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 Dim app As MenuConfig = form.App
                 OpenSettings(form)
                 form.CheckBoxShortCutKeyFlg.Checked = True
                 form.ButtonOK.PerformClick()
                 Raise(form, "ShortCutKeyKeyDown", New KeyEventArgs(Keys.M))
                 form.ButtonOK.PerformClick()
                 form.CheckBoxShortCutKeyFlg.Checked = False
                 form.TextBoxMenuLevel.Text = ""
                 form.ButtonOK.PerformClick()
                 form.TextBoxMenuLevel.Text = "7"
                 form.TextBoxStartPath.Text = "relative"
                 form.ButtonOK.PerformClick()

                 ' One message per refused OK, in click order: hot key on with no key, a key
                 ' without a modifier, an empty menu level, a relative start path.
                 Assert.Equal({app.GetMessage(201), app.GetMessage(202), app.GetMessage(209), app.GetMessage(204)}, Shown(form))
                 Assert.True(form.Visible)
             End Sub)
    End Sub

    <Fact>
    Public Sub SpaceOnTheLauncherTogglesAnEmptyMenu()
        OnUi(Sub(root)
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()
                 For Each open As Boolean In {True, False, True}
                     ' The key press is raised directly on the launcher button; each space flips
                     ' IsPressed, even though the menu has no entries.
                     Raise(form, "RunButtonKeyPress", New KeyPressEventArgs(" "c))
                     Assert.Equal(open, form.State.IsPressed)
                 Next
                 Assert.Empty(Shown(form))
             End Sub)
    End Sub

    <Fact>
    Public Sub HashWrapsAt32Bits()
        Assert.Equal(&HBF9CF968UI, ComputeHash("foobar"))
    End Sub

    <Fact>
    Public Sub MenuLevelAndHiddenNamesLimitTheMenu()
        OnUi(Sub(root)
                 Directory.CreateDirectory(Path.Combine(root, "Menu", "Top", "Inner"))
                 For Each file As String In {"Thumbs.DB", "thumbs.db.bak"}
                     IO.File.WriteAllText(Path.Combine(root, "Menu", file), "")
                 Next
                 WriteSettings(root, "IN,MenuLevel=1")
                 Dim form As SettingsForm = LoadForm()

                 ' Thumbs.DB is left out but thumbs.db.bak stays, so the hidden name matches a
                 ' whole file name regardless of case; Top is listed, but at MenuLevel 1 its
                 ' drop-down stays empty.
                 Assert.Equal({"Top", "thumbs.db.bak"}, form.TrayContextMenu.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
                 Assert.Empty(DirectCast(form.TrayContextMenu.Items(0), ToolStripMenuItem).DropDownItems)
             End Sub)
    End Sub

    <Fact>
    Public Sub ShortcutToAMissingX86TargetStartsTheTargetWithoutX86()
        OnUi(Sub(root)
                 Script(Path.Combine(root, "Prog", "run.sh"), Path.Combine(root, "ran.txt"))
                 For Each name As String In {"moved", "gone"}
                     Dim shortcut = New IWshRuntimeLibrary.WshShell().CreateShortcut(Path.Combine(root, "Menu", name & ".lnk"))
                     ' moved points into Prog (x86), which does not exist, while the script sits
                     ' in Prog; gone points into Gone (x86), which has no counterpart at all.
                     shortcut.TargetPath = Path.Combine(root, If(name = "moved", "Prog (x86)", "Gone (x86)"), "run.sh")
                     shortcut.Save()
                 Next
                 WriteSettings(root)
                 Dim form As SettingsForm = LoadForm()

                 ' Starting moved.lnk is expected to fall back to the path without (x86) and run
                 ' the script in Prog.
                 Press(Item(form.TrayContextMenu.Items, "moved.lnk"), MouseButtons.Left)
                 Assert.Equal("", WaitForText(Path.Combine(root, "ran.txt")))
                 Assert.Empty(Shown(form))
                 Press(Item(form.TrayContextMenu.Items, "gone.lnk"), MouseButtons.Left)
                 ' For gone.lnk neither path exists, so exactly one message is expected.
                 Assert.Single(Shown(form))
             End Sub)
    End Sub
End Class
