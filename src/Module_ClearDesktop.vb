' Lists the files and folders on the current user's desktop and on the all-users desktop in a
' ListView, then moves the checked entries into holding folders on the same desktop.
' getDesktopItem sets both desktop paths and calls getUserDesktopItem once for each. cleanDesktop
' builds its destinations from those same paths, so it must run after getDesktopItem. Each row has
' six columns: name, user label, size in KB, type, last access or "Never", and full path.
' cleanDesktop reads the label, type and path back to choose where each entry goes.
Imports System.IO
Imports PCL
Friend Module Module_ClearDesktop
    Public Class myClsClearDesktop
        ''' <summary>
        ''' Shared buffer for one row's six column texts; each ListViewItem is built from it before
        ''' the next entry overwrites it.
        ''' </summary>
        Private arrItem(5) As String
        Private objLVI As ListViewItem
        Private objFileInfo As FileInfo, objDirInfo As DirectoryInfo
        Private currentUserDesktopPath As String, allUsersDesktopPath As String
        ''' <summary>
        ''' Recursive byte total of all files below dirInfo; if listing fails, the Function falls
        ''' through and returns 0, so an unreadable subfolder adds nothing while its siblings still
        ''' count.
        ''' </summary>
        Private Function GetDirSize(ByVal dirInfo As DirectoryInfo) As Long
            Try
                Dim sumSize As Long = 0, fle As FileInfo, subDirInfo As DirectoryInfo
                For Each fle In dirInfo.GetFiles
                    sumSize += fle.Length
                Next
                For Each subDirInfo In dirInfo.GetDirectories
                    sumSize = sumSize + GetDirSize(subDirInfo)
                Next
                Return sumSize
            Catch ex As Exception
            End Try
        End Function
        Public Sub getDesktopItem(ByVal listViewName As ListView, ByVal imageListName As ImageList)
            currentUserDesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            ' Two levels up from the desktop plus "\All Users\Desktop", e.g. C:\Users\Name\Desktop
            ' gives C:\Users\All Users\Desktop.
            allUsersDesktopPath = IO.Directory.GetParent(IO.Directory.GetParent(currentUserDesktopPath).ToString).ToString & "\All Users\Desktop"
            getUserDesktopItem("Current User", currentUserDesktopPath, listViewName, imageListName)
            getUserDesktopItem("All Users", allUsersDesktopPath, listViewName, imageListName)
        End Sub
        Private Sub getUserDesktopItem(ByVal user As String, ByVal userPath As String, ByVal listViewName As ListView, ByVal imageListName As ImageList)
            Try
                For Each fileName As String In Directory.GetFiles(userPath)
                    Try
                        arrItem(0) = Path.GetFileNameWithoutExtension(fileName)
                        arrItem(1) = user
                        objFileInfo = New FileInfo(fileName)
                        ' Bytes to whole KB with grouping, e.g. 1536 / 1024 = 1.5 gives "2" and
                        ' 100 bytes gives "0".
                        arrItem(2) = Format(objFileInfo.Length / 1024, "###,###,##0")
                        Dim ext As String = Path.GetExtension(fileName)
                        If ext.ToLower = ".lnk" Then
                            arrItem(3) = "Shortcut"
                            ' The registry lookup compares against the file name with its
                            ' extension, so the extension is added back here.
                            Dim acDate As DateTime = DesktopLinkLastAccessDate(arrItem(0) & ext).Date
                            ' A default Date comes back when no launch record is found, so that
                            ' case is shown as "Never".
                            If acDate.Date = "0001-1-1" Then
                                arrItem(4) = "Never"
                            Else
                                arrItem(4) = acDate
                            End If
                        Else
                            ' A file with no extension shows as plain "File".
                            arrItem(3) = If(ext = "", "File", ext.Remove(0, 1) & " File")
                            arrItem(4) = objFileInfo.LastAccessTime.Date
                        End If
                        arrItem(5) = fileName
                        objLVI = New ListViewItem(arrItem)
                        ' A shortcut starts checked only when it has no recorded launch; every
                        ' other file starts checked.
                        If arrItem(3) = "Shortcut" Then
                            If arrItem(4) = "Never" Then
                                objLVI.Checked = True
                            Else
                                objLVI.Checked = False
                            End If
                        Else
                            objLVI.Checked = True
                        End If
                        ' Each file adds its own small icon, so the row's image is the one just
                        ' appended.
                        imageListName.Images.Add(MyClsIcon.GetDefaultIcon(fileName, MyClsIcon.IconSize.Small, ""))
                        objLVI.ImageIndex = imageListName.Images.Count - 1
                        listViewName.Items.Add(objLVI) : objLVI.EnsureVisible() : Application.DoEvents()
                    Catch ex As Exception
                    End Try
                Next
                For Each folderName As String In Directory.GetDirectories(userPath)
                    Try
                        ' Taking the name without extension shortens folder names that contain a
                        ' dot, e.g. "a.b" is listed as "a".
                        arrItem(0) = Path.GetFileNameWithoutExtension(folderName)
                        ' Skips the four holding folders that cleanDesktop moves items into, so
                        ' they are not listed themselves.
                        If arrItem(0) <> "CU Desktop Files" AndAlso arrItem(0) <> "AU Desktop Files" AndAlso arrItem(0) <> "CU Unused Desktop Shortcuts" AndAlso arrItem(0) <> "AU Unused Desktop Shortcuts" Then
                            arrItem(1) = user
                            objDirInfo = New DirectoryInfo(folderName)
                            ' Folder size comes from the recursive GetDirSize total, in the same
                            ' KB format as files.
                            arrItem(2) = Format(GetDirSize(objDirInfo) / 1024, "###,###,##0")
                            arrItem(3) = "Folder"
                            arrItem(4) = objDirInfo.LastAccessTime.Date
                            arrItem(5) = folderName
                            objLVI = New ListViewItem(arrItem)
                            objLVI.Checked = True
                            ' Folders add no icon of their own and use the image at index 0.
                            objLVI.ImageIndex = 0
                            listViewName.Items.Add(objLVI) : objLVI.EnsureVisible() : Application.DoEvents()
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Moves each checked row by its full path in column 5. Shortcuts go to the user's "Unused
        ''' Desktop Shortcuts" folder, and folders and other files go to the user's "Desktop Files"
        ''' folder. Column 1 selects between the current-user and all-users desktop. A failed move
        ''' is swallowed, and the loop goes on to the next row.
        ''' </summary>
        Public Sub cleanDesktop(ByVal listViewName As ListView)
            Dim currentUserDesktopShortcutsPath As String = currentUserDesktopPath & "\CU Unused Desktop Shortcuts"
            Dim allUsersDesktopShortcutsPath As String = allUsersDesktopPath & "\AU Unused Desktop Shortcuts"
            Dim currentUserDesktopFilesPath As String = currentUserDesktopPath & "\CU Desktop Files"
            Dim allUsersDesktopFilesPath As String = allUsersDesktopPath & "\AU Desktop Files"
            For Each objLVI In listViewName.CheckedItems
                Try
                    Dim itemType As String = objLVI.SubItems(3).Text
                    If itemType = "Shortcut" Then
                        If objLVI.SubItems(1).Text = "Current User" Then
                            FileOperate.ShellMove(objLVI.SubItems(5).Text, currentUserDesktopShortcutsPath, True, True)
                        Else
                            FileOperate.ShellMove(objLVI.SubItems(5).Text, allUsersDesktopShortcutsPath, True, True)
                        End If
                    Else
                        If itemType = "Folder" Then
                            ' Guards again against moving a holding folder into a holding folder;
                            ' the check uses the column-0 text.
                            If objLVI.Text <> "CU Desktop Files" AndAlso objLVI.Text <> "AU Desktop Files" AndAlso objLVI.Text <> "CU Unused Desktop Shortcuts" AndAlso objLVI.Text <> "AU Unused Desktop Shortcuts" Then
                                If objLVI.SubItems(1).Text = "Current User" Then
                                    FileOperate.ShellMove(objLVI.SubItems(5).Text, currentUserDesktopFilesPath, True, True)
                                Else
                                    FileOperate.ShellMove(objLVI.SubItems(5).Text, allUsersDesktopFilesPath, True, True)
                                End If
                            End If
                        Else
                            ' Any type other than "Shortcut" or "Folder" is a plain file and goes
                            ' to the same destination as folders.
                            If objLVI.SubItems(1).Text = "Current User" Then
                                FileOperate.ShellMove(objLVI.SubItems(5).Text, currentUserDesktopFilesPath, True, True)
                            Else
                                FileOperate.ShellMove(objLVI.SubItems(5).Text, allUsersDesktopFilesPath, True, True)
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        End Sub
    End Class
End Module
