<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test on one STA thread, where the forms live, in a temp folder that stands in for
''' the user's config folder (XDG_CONFIG_HOME) and holds the menu folder; Mono's machine registry,
''' where the file types live, is a temp folder too (MONO_REGISTRY_PATH).
''' </summary>
Friend Module TestSupport
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly UiThread As Threading.Thread = StartUiThread()

    Private Function StartUiThread() As Threading.Thread
        Dim thread As New Threading.Thread(Sub()
                                               For Each item As Action In Work.GetConsumingEnumerable()
                                                   item()
                                               Next
                                           End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        Return thread
    End Function

    ''' <summary> Runs body on the UI thread with a new temp root, closes its forms, rethrows its failure. </summary>
    Friend Sub OnUi(body As Action(Of String))
        Dim failure As Exception = Nothing
        Using done As New Threading.ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             Dim root As String = Path.Combine(Path.GetTempPath(), "AppTests", Guid.NewGuid().ToString("N"))
                             Directory.CreateDirectory(Path.Combine(root, "Menu"))
                             Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(root, "config"))
                             Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "AppTests", "registry"))
                             body(root)
                         Catch ex As Exception
                             failure = ex
                         Finally
                             For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                 form.Dispose()
                             Next
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary> Writes the settings file: the root's menu folder, no single-copy check, then lines. </summary>
    Friend Sub WriteSettings(root As String, ParamArray lines As String())
        Dim state As New MenuConfig.RuntimeState
        Call New MenuConfig(Nothing).InitRuntimeState(state)
        Dim file As String = state.SettingsFilePath
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllLines(file, {"[Test]", "ST,StartPath=" & Path.Combine(root, "Menu"), "BL,MultiProcFlg=True"}.Concat(lines))
    End Sub

    ''' <summary> Creates the settings window and lets its Load run; messages are recorded from then on. </summary>
    Friend Function LoadForm() As SettingsForm
        Dim form As New SettingsForm()
        form.Show()
        form.Messages = New RecordingHelper(form)
        Return form
    End Function

    ''' <summary> The product name as the program reads it: the App assembly's. </summary>
    Friend Function ProductName() As String
        Return Reflection.CustomAttributeExtensions.GetCustomAttribute(Of Reflection.AssemblyProductAttribute)(GetType(SettingsForm).Assembly).Product
    End Function

    Friend Function Shown(form As SettingsForm) As List(Of String)
        Return DirectCast(form.Messages, RecordingHelper).Shown
    End Function

    ''' <summary> Calls one of the form's private event handlers, as its event does. </summary>
    Friend Sub Raise(form As SettingsForm, handler As String, e As EventArgs)
        GetType(SettingsForm).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {form, e})
    End Sub

    ''' <summary> Opens the settings window as a right-click on the tray icon does. </summary>
    Friend Sub OpenSettings(form As SettingsForm)
        Raise(form, "CmShowTasktrayMenuClk", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
    End Sub

    ''' <summary> Presses a menu entry with a mouse button: its MouseDown, then its Click. </summary>
    Friend Sub Press(item As ToolStripItem, button As MouseButtons)
        GetType(ToolStripItem).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(item, {New MouseEventArgs(button, 1, 0, 0, 0)})
        item.PerformClick()
    End Sub

    Friend Function Item(items As ToolStripItemCollection, text As String) As ToolStripItem
        Return items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = text)
    End Function

    ''' <summary> Answers the next dialog of type T once it is on screen. </summary>
    Friend Sub WhenShown(Of T As Form)(answer As Action(Of T))
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                      If dialog IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          answer(dialog)
                      End If
                  End Sub
        AddHandler Application.Idle, handler
    End Sub

    ''' <summary> An executable script that writes its arguments to output. </summary>
    Friend Function Script(path As String, output As String) As String
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, "#!/bin/sh" & vbLf & "echo ""$@"" > '" & output & "'" & vbLf)
        Process.Start("chmod", "+x '" & path & "'").WaitForExit()
        Return path
    End Function

    Friend Function WaitForText(path As String) As String
        Dim deadline As Date = Date.Now.AddSeconds(10)
        While Not IO.File.Exists(path) AndAlso Date.Now < deadline
            Threading.Thread.Sleep(100)
        End While
        Threading.Thread.Sleep(200)
        Return IO.File.ReadAllText(path).Trim()
    End Function

    Friend Sub SendHotKey(form As SettingsForm, id As Integer)
        Dim message As Message = Message.Create(form.Handle, &H312, New IntPtr(id), IntPtr.Zero)
        GetType(SettingsForm).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {message})
    End Sub
End Module

''' <summary> Records the messages instead of showing a modal box, and answers No. </summary>
Friend Class RecordingHelper
    Inherits AppHelper

    Friend ReadOnly Shown As New List(Of String)

    Friend Sub New(form As SettingsForm)
        MyBase.New(form)
    End Sub

    Friend Overrides Function ShowMessage(text As String, icon As MessageBoxIcon, Optional buttons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
        Shown.Add(text)
        Return DialogResult.No
    End Function
End Class
