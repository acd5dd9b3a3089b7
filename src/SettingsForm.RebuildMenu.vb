' Fills the tray context menu with what sits directly in BackupSettings.StartPath: first its
' folders, then its files. Each pass collects paths with a parallel sort key chosen by
' BackupSettings.FileSort, sorts the paths by that key, then turns each path into a
' KeyAwareMenuItem styled from the font size and dark mode settings. Folder items may get children
' from BuildSubMenu, and file items are wired to HandleRun, HandleRunMouseDown and
' HandleMenuKeyDown. State.IsBuildCancelled is checked throughout and Application.DoEvents runs
' between items, so a cancel can take effect mid-build. State.IsLoaded decides whether the menu
' pops up and is cleared at the end.
Imports System.IO

Partial Public Class SettingsForm
	Inherits Form

	Friend Sub RebuildMenu()

		Try

			Dim itemCount As Integer
			Dim currentFolder As DirectoryInfo
			Dim folderPaths() As String
			Dim currentFile As FileInfo
			Dim extensions() As String
			Dim names() As String
			Dim dates() As Date
			Dim iconCount As UInt32


			' Get the number of folders in our chosen dir
			itemCount = 0

			' Each array starts with one empty slot, so when no folder qualifies, folderPaths
			' holds a single Nothing, the sort still runs, and the build loop stops on that slot
			' at once.
			ReDim folderPaths(0)
			ReDim extensions(0)
			ReDim names(0)
			ReDim dates(0)
			For Each folderPath As String In Directory.GetDirectories(BackupSettings.StartPath, "*", SearchOption.TopDirectoryOnly)
				If State.IsBuildCancelled = True Then Exit For
				currentFolder = New DirectoryInfo(folderPath)
				If currentFolder.Exists Then

					' Hidden names are dropped before a slot is claimed, so itemCount stays a
					' dense index.
					If IsHiddenName(System.IO.Path.GetFileName(folderPath)) Then Continue For

					' Only folderPaths and the one key array for the chosen sort grow together,
					' which keeps both the same length for Array.Sort; an unknown FileSort falls
					' back to sorting by name.
					Select Case BackupSettings.FileSort
						Case SortByName
							ReDim Preserve folderPaths(itemCount)
							ReDim Preserve names(itemCount)
							folderPaths(itemCount) = currentFolder.FullName
							names(itemCount) = currentFolder.Name
						Case SortByType
							ReDim Preserve folderPaths(itemCount)
							ReDim Preserve extensions(itemCount)
							folderPaths(itemCount) = currentFolder.FullName
							extensions(itemCount) = currentFolder.Extension
						Case SortByDate
							ReDim Preserve folderPaths(itemCount)
							ReDim Preserve dates(itemCount)
							folderPaths(itemCount) = currentFolder.FullName
							dates(itemCount) = currentFolder.LastWriteTime
						Case Else
							ReDim Preserve folderPaths(itemCount)
							ReDim Preserve names(itemCount)
							folderPaths(itemCount) = currentFolder.FullName
							names(itemCount) = currentFolder.Name
					End Select

					itemCount += 1
					' DoEvents lets IsBuildCancelled change during a long scan, so the check at the top
					' of the loop can cut the scan short.
					Application.DoEvents()
				Else
					' Directory does not exist.
				End If
			Next

			' Sort items alphabetically
			' Sort items by Extension
			' Sort items by Date
			Select Case BackupSettings.FileSort
				Case SortByName
					' Array.Sort(keys, items) reorders folderPaths to follow the sorted keys, e.g.
					' names {"b","a"} with paths {P1,P2} gives {P2,P1}.
					Array.Sort(names, folderPaths)
				Case SortByType
					Array.Sort(extensions, folderPaths)
				Case SortByDate
					Array.Sort(dates, folderPaths)
					' Dates sort oldest first, so reversing the paths puts the newest folder at
					' the top.
					Array.Reverse(folderPaths)
				Case Else
					Array.Sort(names, folderPaths)
			End Select

			' Cycle through our folders and save each one as a sub item under our Folder main item
			For Each folder As String In folderPaths

				If State.IsBuildCancelled = True Then Exit For

				' Stops at the empty slot left by the initial ReDim when nothing was collected.
				If String.IsNullOrEmpty(folder) Then Exit For
				Try
					Dim folderItem As New KeyAwareMenuItem
					Dim iconHandle As IntPtr = IntPtr.Zero
					Dim smallIconHandle As IntPtr = IntPtr.Zero

					' Use regular folder icon from imageres.dll
					If BackupSettings.FontSize >= 0 And BackupSettings.FontSize < 30 Then
						' Below 30 the icon at index 3 of imageres.dll is taken at its default
						' size.
						iconHandle = NativeMethods.ExtractIcon(Me.Handle, Environment.GetFolderPath(Environment.SpecialFolder.System) & IO.Path.DirectorySeparatorChar & "imageres.dll", 3)
					ElseIf BackupSettings.FontSize >= 30 Then
						' Use better quality folder icon if icon size >= 30px
						iconCount = NativeMethods.ExtractIconEx(Environment.GetFolderPath(Environment.SpecialFolder.System) & IO.Path.DirectorySeparatorChar & "imageres.dll", 3UI, iconHandle, smallIconHandle, 1UI)
						' Only the large icon is used, so the small handle is released right away.
						NativeMethods.DestroyIcon(smallIconHandle)
					End If

					folderItem.Image = Icon.FromHandle(iconHandle).ToBitmap()
					' ToBitmap copies the pixels into the menu image, so the native handle can be
					' freed once the copy exists.
					NativeMethods.DestroyIcon(iconHandle)
					folderItem.Font = New Font(folderItem.Font.Name, BackupSettings.FontSize)

					folderItem.Text = System.IO.Path.GetFileName(folder)
					folderItem.ToolTipText = folder
					folderItem.ImageScaling = ToolStripItemImageScaling.SizeToFit
					folderItem.Enabled = True

					If BackupSettings.DarkModeFlag = True Then
						folderItem.BackColor = _darkBackColor
						folderItem.ForeColor = SystemColors.HighlightText
					End If

					' BuildSubMenu fills this item's children before it is added, and only while
					' CountOccurrences for this path stays below MenuLevel, which bounds how deep
					' the nested menus go.
					If CountOccurrences(BackupSettings.StartPath, folderItem.ToolTipText) < BackupSettings.MenuLevel Then
						BuildSubMenu(folderItem)
					End If

					' Images are sized 5 pixels above the font, e.g. FontSize 12 gives 17 by 17.
					TrayContextMenu.ImageScalingSize = New Size(BackupSettings.FontSize + 5, BackupSettings.FontSize + 5)
					TrayContextMenu.Items.Add(folderItem)
					Application.DoEvents()

				Catch memoryError As OutOfMemoryException

					' Out of memory shows message 303 and clears IsBuildingMenu, then goes on with the
					' next folder.
					Messages.ShowMessage(App.GetMessage(303), MessageBoxIcon.Error)
					State.IsBuildingMenu = False

				Catch itemError As Exception
					' Any other failure is reported and only this folder is skipped.
					Messages.ShowMessage(itemError.Message, MessageBoxIcon.Error)
				End Try
			Next

			' Count and key arrays restart for the files; leaving the longer folder key arrays in
			' place would make Array.Sort throw, because its keys may not outnumber the items.
			itemCount = 0
			' Get the files in our Directory and save these as subitems under the Directory item
			Dim filePaths() As String
			ReDim filePaths(0)
			ReDim names(0)
			ReDim dates(0)
			ReDim extensions(0)
			For Each filePath As String In Directory.GetFiles(BackupSettings.StartPath)

				If State.IsBuildCancelled = True Then Exit For

				currentFile = New FileInfo(filePath)

				If currentFile.Exists Then

					' Skip files that are not shortcuts unless all files are shown
					If BackupSettings.ShowAllFlag = False Then
						' LCase makes the check case-insensitive, so "App.LNK" is kept as a
						' shortcut.
						If LCase(IO.Path.GetExtension(filePath)) <> ".lnk" Then Continue For
					End If

					If IsHiddenName(System.IO.Path.GetFileName(filePath)) Then Continue For

					Select Case BackupSettings.FileSort
						Case SortByName
							ReDim Preserve filePaths(itemCount)
							ReDim Preserve names(itemCount)
							filePaths(itemCount) = currentFile.FullName
							names(itemCount) = currentFile.Name
						Case SortByType
							ReDim Preserve filePaths(itemCount)
							ReDim Preserve extensions(itemCount)
							filePaths(itemCount) = currentFile.FullName
							extensions(itemCount) = currentFile.Extension
						Case SortByDate
							ReDim Preserve filePaths(itemCount)
							ReDim Preserve dates(itemCount)
							filePaths(itemCount) = currentFile.FullName
							dates(itemCount) = currentFile.LastWriteTime
						Case Else
							ReDim Preserve filePaths(itemCount)
							ReDim Preserve names(itemCount)
							filePaths(itemCount) = currentFile.FullName
							names(itemCount) = currentFile.Name
					End Select



					itemCount += 1
				Else
					' File not found
				End If
			Next

			Select Case BackupSettings.FileSort
				Case SortByName
					Array.Sort(names, filePaths)
				Case SortByType
					Array.Sort(extensions, filePaths)
				Case SortByDate
					Array.Sort(dates, filePaths)
					Array.Reverse(filePaths)
				Case Else
					Array.Sort(names, filePaths)
			End Select

			For Each entryPath As String In filePaths

				If State.IsBuildCancelled = True Then Exit For

				' Stops at the empty slot left by the ReDim when no file was collected.
				If String.IsNullOrEmpty(entryPath) Then Exit For

				Try
					Dim fileIcon As Icon = Nothing
					Dim fileItem As New KeyAwareMenuItem

					fileItem.ImageScaling = ToolStripItemImageScaling.SizeToFit

					fileIcon = Icon.ExtractAssociatedIcon(entryPath)
					fileItem.Image = fileIcon.ToBitmap()
					' The icon is disposed once ToBitmap has copied it.
					fileIcon.Dispose()

					If BackupSettings.DarkModeFlag = True Then
						fileItem.BackColor = _darkBackColor
						fileItem.ForeColor = SystemColors.HighlightText
					End If

					fileItem.Font = New Font(fileItem.Font.Name, BackupSettings.FontSize)

					' Hide the file extension if chosen
					If BackupSettings.ExtHiddenFlag = True Then
						' For example "Editor.lnk" is shown as "Editor".
						fileItem.Text = System.IO.Path.GetFileNameWithoutExtension(entryPath)
					Else
						fileItem.Text = System.IO.Path.GetFileName(entryPath)
					End If

					fileItem.ToolTipText = entryPath
					fileItem.Enabled = True

					' Only file items get run handlers; folder items act as containers for their
					' submenus.
					AddHandler fileItem.Click, AddressOf HandleRun
					AddHandler fileItem.MouseDown, AddressOf HandleRunMouseDown
					AddHandler fileItem.SpecialKeyPressed, AddressOf HandleMenuKeyDown

					TrayContextMenu.ImageScalingSize = New Size(BackupSettings.FontSize + 5, BackupSettings.FontSize + 5)
					TrayContextMenu.Items.Add(fileItem)

					Application.DoEvents()
				Catch e As OutOfMemoryException
					Messages.ShowMessage(App.GetMessage(303), MessageBoxIcon.Error)
					State.IsBuildingMenu = False
				Catch e As Exception
					Messages.ShowMessage(e.Message, MessageBoxIcon.Error)
				End Try
			Next

			' The menu pops up at the cursor unless this build runs as a load, marked by
			' State.IsLoaded.
			If State.IsLoaded = False Then TrayContextMenu.Show(MousePosition)

			If State.IsBuildCancelled = True Then
				If State.IsLoaded = True Then
					If BackupSettings.CacheModeFlag = True Then
						' Message 212 appears only when a cancel cut short a load while cache mode
						' is on.
						Messages.ShowMessage(App.GetMessage(212), MessageBoxIcon.Exclamation)
					End If
				End If

			End If
			' IsLoaded is cleared after every build, so the next call shows the menu.
			State.IsLoaded = False
			' Reduce Memory usage
			If BackupSettings.CacheModeFlag = False Then GC.Collect()

		Catch ex As Exception
			' A failure outside the per-item handlers aborts the rest of the build, and IsLoaded
			' is still cleared.
			Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)
			State.IsLoaded = False
		End Try

	End Sub

End Class
