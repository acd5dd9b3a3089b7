''' <summary>
''' The settings window's helper: messages, the settings file, the hot key, start-up and the serial.
''' </summary>
Friend Class AppHelper
    Private ReadOnly _form As SettingsForm
    Friend Native As New NativeMethods

    Friend Sub New(form As SettingsForm)
        ' The form's handle owns the hot key.
        _form = form
    End Sub

    Friend Overridable Function ShowMessage(text As String, icon As MessageBoxIcon, Optional buttons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
        Return MessageBox.Show(text, Application.ProductName, buttons, icon)
    End Function

    ''' <summary>
    ''' Reads "key=value" lines into values; lines without "=" are skipped. A missing file reads as
    ''' nothing; False when the file can't be read.
    ''' </summary>
    Friend Function TryReadSettings(path As String, ByRef values As Dictionary(Of String, String), clearFirst As Boolean) As Boolean
        Try
            If clearFirst Then values.Clear()
            If Not IO.File.Exists(path) Then Return True
            For Each line As String In IO.File.ReadAllLines(path)
                Dim separator As Integer = line.IndexOf("="c)
                If separator >= 0 Then values(line.Substring(0, separator)) = line.Substring(separator + 1)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary> Writes a section header, then one "key=value" line per entry. </summary>
    Friend Function WriteIniSection(path As String, values As Dictionary(Of String, String)) As Boolean
        Try
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            Dim lines As New List(Of String) From {"[" & Application.ProductName & "]"}
            For Each pair As KeyValuePair(Of String, String) In values
                lines.Add(pair.Key & "=" & pair.Value)
            Next
            IO.File.WriteAllLines(path, lines)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary> The pressed combination as the key box shows it, e.g. "[Ctrl]+[Shift]+M". </summary>
    Friend Function GetKeyString(e As KeyEventArgs) As String
        Dim parts As New List(Of String)
        If e.Control Then parts.Add("[Ctrl]")
        If e.Alt Then parts.Add("[Alt]")
        If e.Shift Then parts.Add("[Shift]")
        Select Case e.KeyCode
            Case Keys.ControlKey, Keys.LControlKey, Keys.RControlKey, Keys.Menu, Keys.LMenu, Keys.RMenu, Keys.ShiftKey, Keys.LShiftKey, Keys.RShiftKey
            Case Else
                parts.Add(e.KeyCode.ToString())
        End Select
        Return String.Join("+", parts)
    End Function

    ''' <summary> Registers the hot key that GetKeyString's text names (Alt 1, Ctrl 2, Shift 4). </summary>
    Friend Function RegisterShortcut(id As Integer, keyText As String) As Boolean
        Try
            Dim modifiers As UInteger = 0
            Dim key As Keys = Keys.None
            For Each part As String In keyText.Split("+"c)
                Select Case part
                    Case "[Alt]"
                        modifiers = modifiers Or 1UI
                    Case "[Ctrl]"
                        modifiers = modifiers Or 2UI
                    Case "[Shift]"
                        modifiers = modifiers Or 4UI
                    Case Else
                        key = CType([Enum].Parse(GetType(Keys), part), Keys)
                End Select
            Next
            Return NativeMethods.RegisterHotKey(_form.Handle, id, modifiers, key)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function ReleaseHotKey(id As Integer) As Boolean
        Try
            Return NativeMethods.UnregisterHotKey(_form.Handle, id)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary> Writes the start-up shortcut that ApplySettings deletes when the box is cleared. </summary>
    Friend Function RegisterStartup(arguments As String) As Boolean
        Try
            Dim shortcut As IWshRuntimeLibrary.IWshShortcut = New IWshRuntimeLibrary.WshShell().CreateShortcut(Environment.GetFolderPath(Environment.SpecialFolder.Startup) & IO.Path.DirectorySeparatorChar & Application.ProductName & ".lnk")
            shortcut.TargetPath = Application.ExecutablePath
            shortcut.Arguments = arguments
            shortcut.Save()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary> Maps each two-digit group of digits through the table and joins the results. </summary>
    Friend Function cmFuncSerialnumConverter(digits As String, table As Dictionary(Of String, String)) As String
        Dim result As New Text.StringBuilder
        For i As Integer = 0 To digits.Length - 2 Step 2
            result.Append(table(digits.Substring(i, 2)))
        Next
        Return result.ToString()
    End Function
End Class
