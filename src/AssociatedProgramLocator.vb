Imports Microsoft.Win32
Imports System.IO

Public Class AssociatedProgramLocator
  Protected Friend Function GetAssociatedProgramPath(ByVal filePath As String) As String
    Dim sExtension As String = System.IO.Path.GetExtension(filePath)
    If Not sExtension.StartsWith(".") Then sExtension = "." & sExtension

    Dim sOpenWithCmd As String = ""
    Dim sApp As String = ""

    Dim rk As RegistryKey
    Dim sBuffer As String

    Try
      'look for user selected open with command
      rk = Registry.CurrentUser.OpenSubKey(String.Format("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\{0}", sExtension))
      If Not rk Is Nothing Then
        sApp = rk.GetValue("Application")
        rk.Close()
      End If

      If sApp = "" Then
        'user selected open with command wasn't found, look for most recently used "open with"
        rk = Registry.CurrentUser.OpenSubKey(String.Format("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\{0}\OpenWithList", sExtension))

        If Not rk Is Nothing Then

          sBuffer = rk.GetValue("MRUList")
          ' MRUList lists value names by recency, so its first letter names the most recent
          ' program. Without it sApp stays empty and the default below is used.
          If sBuffer <> "" Then sApp = rk.GetValue(sBuffer.Substring(0, 1))
          rk.Close()
        Else
          ' Throwing here sends control to the Catch, which falls back to the system default under
          ' HKEY_CLASSES_ROOT.
          Throw New Exception
        End If
      End If

      If sApp <> "" Then

        rk = Registry.ClassesRoot.OpenSubKey(String.Format("Applications\{0}\shell\open\command", sApp))
        If Not rk Is Nothing Then

          sOpenWithCmd = rk.GetValue("")
          rk.Close()
        Else
          Throw New Exception

        End If
      Else
        Throw New Exception

      End If

    Catch

      Try

        rk = Registry.ClassesRoot.OpenSubKey(sExtension)
        If Not rk Is Nothing Then

          Dim rkv As String = rk.GetValue("")
          rk.Close()

          ' The extension's default value is a class name whose open command is read.
          rk = Registry.ClassesRoot.OpenSubKey(String.Format("{0}\shell\open\command", rkv))
          If Not rk Is Nothing Then

            sOpenWithCmd = rk.GetValue("")
            rk.Close()

          End If
        End If
      Catch
      End Try

    End Try

    ' If no command was found, this stays empty and an empty string is returned.
    Dim idx As Integer = sOpenWithCmd.IndexOf("""")

    If idx = -1 Then

      ' An unquoted path such as C:\A\b.exe %1 gives C:\A\b.exe.
      sOpenWithCmd = sOpenWithCmd.Split({" %"}, StringSplitOptions.None)(0)

    ElseIf idx = 0 Then

      ' A quoted path such as "C:\A\b.exe" "%1" gives C:\A\b.exe.
      sOpenWithCmd = sOpenWithCmd.Substring(idx + 1, sOpenWithCmd.IndexOf("""", idx + 1) - 1)

    Else

      ' Takes the text before the quote minus the space before it, so C:\b.exe "%1" gives
      ' C:\b.exe.
      sOpenWithCmd = sOpenWithCmd.Substring(0, idx - 1)

    End If

    Return sOpenWithCmd
  End Function

End Class
