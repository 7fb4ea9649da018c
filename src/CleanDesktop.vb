' Builds a checklist of desktop items for cleanup and then moves the checked ones off the desktop.
' GetDesktopItem fills an AdvTree with one node per file and folder from the current-user and
' all-users desktops. For each node it decides whether to pre-check it, using access age and, for
' shortcuts, launch data read from the registry. MoveDesktop and MoveDesktopByType then walk the
' same tree and move checked items by reading back the cells GetDesktopItem wrote. They also rely
' on the desktop path fields it sets, so it must run before either move method.
Imports DevComponents.AdvTree
Imports System.IO
Imports W10MPCL

Public Class CleanDesktop

    ''' <summary>
    ''' Set only by GetDesktopItem and read by both move methods; until it runs they are Nothing, so
    ''' the move targets would be built from an empty prefix.
    ''' </summary>
    Dim currentUserDesktopPath, allUsersDesktopPath As String '桌面路径
    ''' <summary>
    ''' These type and user strings are written into node cells and later compared against the same
    ''' fields in MoveDesktop, so the tree and the moves agree only while these fields are not
    ''' changed between filling the tree and moving.
    ''' </summary>
    Dim strCurrentUser As String = "current_user" '当前用户显示文本
    Dim strAllUsers As String = "all_users" '所有用户显示文本
    Dim strShortcut As String = "shortcut" '快捷方式显示文本
    Dim strNever As String = "never" '从不显示文本
    Dim strFolder As String = "folder" '文件夹显示文本
    Dim strFile As String = "file" '文件显示文本
    ''' <summary>
    ''' Category subfolder names used by MoveDesktopByType.
    ''' </summary>
    Dim folderShortcuts As String = "01 Shortcuts"
    Dim folderFolders As String = "02 Folders"
    Dim folderDocuments As String = "03 Documents"
    Dim folderVideos As String = "04 Videos"
    Dim folderAudios As String = "05 Audios"
    Dim folderCompressed As String = "06 Compressed"
    Dim folderPictures As String = "07 Pictures"
    Dim folderOthers As String = "08 Others"

    ''' <summary>
    ''' 获取桌面项目
    ''' </summary>
    Public Sub GetDesktopItem(ByVal AdvTreeName As AdvTree)
        ' Each display string is passed to MultiLanguage.StringUpdateLangText with its text id; in
        ' English the defaults above stay in use.
        If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.en.ToString Then
            MultiLanguage.StringUpdateLangText(strCurrentUser, 111)
            MultiLanguage.StringUpdateLangText(strAllUsers, 112)
            MultiLanguage.StringUpdateLangText(strShortcut, 98)
            MultiLanguage.StringUpdateLangText(strNever, 151)
            MultiLanguage.StringUpdateLangText(strFolder, 152)
            MultiLanguage.StringUpdateLangText(strFile, 153)
            MultiLanguage.StringUpdateLangText(folderShortcuts, 3175)
            MultiLanguage.StringUpdateLangText(folderFolders, 3176)
            MultiLanguage.StringUpdateLangText(folderDocuments, 3177)
            MultiLanguage.StringUpdateLangText(folderVideos, 3178)
            MultiLanguage.StringUpdateLangText(folderAudios, 3179)
            MultiLanguage.StringUpdateLangText(folderCompressed, 3180)
            MultiLanguage.StringUpdateLangText(folderPictures, 3181)
            MultiLanguage.StringUpdateLangText(folderOthers, 3182)
        End If

        ' Stored in fields because both move methods build their target paths from them.
        currentUserDesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        allUsersDesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory)
        ' A desktop is listed only if it exists and its matching skip flag is False; both may be
        ' listed into the same tree.
        If IO.Directory.Exists(currentUserDesktopPath) AndAlso NotCleanCurrentUserDesktop = False Then GetUserDesktopItem(strCurrentUser, currentUserDesktopPath, AdvTreeName) '当前用户桌面项目
        If IO.Directory.Exists(allUsersDesktopPath) AndAlso NotCleanAllUserDesktop = False Then GetUserDesktopItem(strAllUsers, allUsersDesktopPath, AdvTreeName) '所有用户桌面项目

    End Sub

    ''' <summary>
    ''' 获取桌面中的所有文件及文件夹
    ''' </summary>
    ''' <param name="User">显示在列表中的对应用户名称</param>
    ''' <param name="UserPath">桌面路径</param>
    ''' <param name="AdvTreeName">显示桌面文件列表控件名</param>
    Private Sub GetUserDesktopItem(ByVal User As String, ByVal UserPath As String, ByVal AdvTreeName As AdvTree)
        Dim fileExtension As String
        ' Maps a full item path, compared without regard to case, to its last-use date and click
        ' count, so a shortcut lookup below matches even when the casing differs.
        Dim registryData As New Dictionary(Of String, Tuple(Of DateTime, Object))(StringComparer.OrdinalIgnoreCase)

        ' A failure anywhere in the registry read leaves the dictionary empty or partial;
        ' shortcuts without an entry then fall back to the file's last access time.
        Try
            Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\{F4E57C4B-2036-45F0-A9AB-443BCFE33D9F}\Count")
                If regKey IsNot Nothing Then
                    For Each valueName As String In regKey.GetValueNames()
                        ' Per-value guard so one unreadable value does not end the scan of the
                        ' others.
                        Try
                            ' The names are ROT13-encoded, so the filter looks for the encoded word.
                            If valueName.Contains("Qrfxgbc") Then
                                Dim decryptedPath As String = Decrypter.DecryptROT13(valueName)

                                ' Names that decode to an empty string are skipped.
                                If decryptedPath <> "" Then
                                    ' TryCast yields Nothing for values that are not binary, and
                                    ' those are ignored.
                                    Dim binaryData As Byte() = TryCast(regKey.GetValue(valueName, Nothing), Byte())
                                    If binaryData IsNot Nothing Then
                                        Dim dateReg As DateTime = Decrypter.GetDateBy72Bytes(binaryData)
                                        Dim clickCount As Object = Decrypter.GetClickCountBy72Bytes(binaryData)
                                        ' The key is trimmed to match the trimmed shortcut path
                                        ' used for lookup; a later value with the same path
                                        ' overwrites an earlier one.
                                        registryData(decryptedPath.Trim()) = Tuple.Create(dateReg, clickCount)
                                    End If
                                End If
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                End If
            End Using

        Catch ex As Exception
        End Try

        For Each i As String In IO.Directory.GetFiles(UserPath) '经测试，当有Windows访问受限的文件时，该语句无法获取其后面的文件，故在循环前先获取所有项目（感觉有点锅扣子，如果短时间内桌面文件加载时会显示加载过程的，实际执行时只有几百个文件到加载完毕至多1秒左右，可以接受，而一次获取所有文件会远快于一个一个获取）
            ' desktop.ini is never listed, whatever its case.
            If System.IO.Path.GetFileName(i).ToLower <> "desktop.ini" Then
                Try
                    Dim txtDisplayName As String = ""
                    Dim txtSize As String = ""
                    Dim txtType As String = ""
                    Dim dateAccessed As DateTime = Nothing
                    Dim clickCount As Object = ""
                    Dim sizeValues As Long = 0
                    txtDisplayName = IO.Path.GetFileNameWithoutExtension(i)
                    ' A name that is only an extension, such as ".hidden", yields an empty display
                    ' name, and that file gets no node.
                    If txtDisplayName <> "" Then
                        Dim node As Node = New Node(txtDisplayName)
                        ' A file whose length cannot be read still gets a node, with an empty size
                        ' text and a raw size of 0.
                        Try
                            sizeValues = New IO.FileInfo(i).Length '提高读取大小的速度
                            txtSize = FormatUnit.ConvertBytesToNumberAndUnitSize(sizeValues)
                        Catch ex As Exception
                        End Try
                        fileExtension = System.IO.Path.GetExtension(i)
                        ' Only .lnk files, in any case, are treated as shortcuts and looked up in
                        ' the registry data.
                        If fileExtension <> "" AndAlso fileExtension.ToLower = ".lnk" Then
                            txtType = strShortcut
                            ' Starting at 0 makes a shortcut with no registry entry count as never
                            ' launched, so it is checked whenever HitCounts is above 0.
                            clickCount = 0
                            Dim lnkPath As String = i.Trim
                            If registryData.ContainsKey(lnkPath) Then
                                Dim data = registryData(lnkPath)
                                dateAccessed = data.Item1
                                clickCount = data.Item2
                            End If
                            ' With no registry entry the date is still Nothing
                            ' (DateTime.MinValue), so the file system's last access time is used
                            ' instead.
                            If dateAccessed = Nothing Then dateAccessed = IO.File.GetLastAccessTime(i)
                        Else
                            ' Remove(0, 1) drops the leading dot, so ".txt" gives "txt file" in
                            ' English; a file without an extension keeps an empty type and falls
                            ' to Case Else when moved.
                            If fileExtension <> "" Then txtType = fileExtension.Remove(0, 1) & " " & strFile
                            dateAccessed = IO.File.GetLastAccessTime(i)
                            ' An empty click count fails IsNumeric below, so the click rule
                            ' applies only to shortcuts.
                            clickCount = ""
                        End If

                        ' Age is measured from today's midnight. With DaysChecked = 30, an item
                        ' last used at 10:00 thirty-one days ago is 30 days 14 hours old, which
                        ' exceeds 30 days, so it is checked.
                        If dateAccessed <> Nothing AndAlso Now.Date.Subtract(dateAccessed) > TimeSpan.FromDays(DaysChecked) Then 'dateAccessed为Nothing的可能是删除快速进入中的文件，不勾选（在注册表中的只记录了访问时间，访问次数，未记录文件大小，故直接获取文件大小进行判断）
                            node.Checked = True
                        End If
                        ' Either rule alone checks the node; neither rule ever unchecks it.
                        ' clickCount is an Object, so the comparison is resolved at run time.
                        If IsNumeric(clickCount) AndAlso clickCount < HitCounts Then
                            node.Checked = True
                        End If
                        node.Image = MyClsIcon.GetFileFolderDefaultImage(i, MyClsIcon.IconSize.Small)
                        ' Cell order matters: the node's own text is cell 0, then user 1, size 2,
                        ' type 3, date 4, clicks 5, full path 6 and raw byte count 7. The move
                        ' methods read cells 1, 3 and 6 by these positions.
                        node.Cells.Add(New Cell(User))
                        node.Cells.Add(New Cell(txtSize))
                        node.Cells.Add(New Cell(txtType))
                        node.Cells.Add(New Cell(If(dateAccessed = Nothing, "", dateAccessed.ToString)))
                        node.Cells.Add(New Cell(CStr(clickCount)))
                        node.Cells.Add(New Cell(i))
                        node.Cells.Add(New Cell(sizeValues.ToString))
                        node.CheckBoxVisible = True
                        FormSetting.SetAdvTreeNodeHeightFromContext(node)
                        AdvTreeName.Nodes.Add(node)
                    End If
                Catch ex As Exception '隐藏文件
                End Try
            End If
        Next

        For Each i As String In Directory.GetDirectories(UserPath)
            Try
                Dim txtDisplayName As String = ""
                Dim txtSize As String = ""
                Dim txtType As String = ""
                Dim dateAccessed As DateTime = Nothing
                Dim clickCount As Object = ""
                txtDisplayName = Path.GetFileNameWithoutExtension(i)
                ' The unused-item folders that MoveDesktop fills are left out, so they are never
                ' offered for moving into themselves.
                If txtDisplayName <> CUUnusedShortcutCaption AndAlso txtDisplayName <> AUUnusedShortcutCaption AndAlso txtDisplayName <> CUUnusedFileCaption AndAlso txtDisplayName <> AUUnusedFileCaption Then
                    ' The directory size is computed from its contents, so large folders make this
                    ' step the slow part of the scan.
                    Dim sizeValues As Long = FileDirectoryInfo.GetDirectorySize(New DirectoryInfo(i), 0) '提高处理速度
                    txtSize = FormatUnit.ConvertBytesToNumberAndUnitSize(sizeValues)
                    txtType = strFolder
                    clickCount = ""
                    Dim node As Node = New Node(txtDisplayName)
                    ' Folders have no click count, so only the age rule can check them.
                    dateAccessed = Directory.GetLastAccessTime(i)
                    If dateAccessed <> Nothing AndAlso Now.Date.Subtract(dateAccessed) > TimeSpan.FromDays(DaysChecked) Then
                        node.Checked = True
                    End If
                    node.Image = MyClsIcon.GetFileFolderDefaultImage(i, MyClsIcon.IconSize.Small)
                    node.Cells.Add(New Cell(User))
                    node.Cells.Add(New Cell(txtSize))
                    node.Cells.Add(New Cell(txtType))
                    node.Cells.Add(New Cell(If(dateAccessed = Nothing, "", dateAccessed.ToString)))
                    node.Cells.Add(New Cell(CStr(clickCount)))
                    node.Cells.Add(New Cell(i))
                    node.Cells.Add(New Cell(sizeValues.ToString))
                    node.CheckBoxVisible = True
                    FormSetting.SetAdvTreeNodeHeightFromContext(node)
                    AdvTreeName.Nodes.Add(node)
                End If
            Catch ex As Exception '隐藏文件夹
            End Try
            ' Lets the form repaint and handle input between folders while sizes are being
            ' computed.
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' 移动桌面项目
    ''' </summary>
    Public Sub MoveDesktop(ByVal AdvTreeName As AdvTree)
        ' Shortcuts go to the unused-shortcut folder; folders and every other type go to the
        ' unused-file folder of the same desktop.
        Dim currentUserUnusedShortcutPath As String = currentUserDesktopPath & "\" & CUUnusedShortcutCaption
        Dim allUserUnusedShortcutPath As String = allUsersDesktopPath & "\" & AUUnusedShortcutCaption
        Dim currentUserUnusedFilePath As String = currentUserDesktopPath & "\" & CUUnusedFileCaption
        Dim allUserUnusedFilePath As String = allUsersDesktopPath & "\" & AUUnusedFileCaption

        ' Only checked nodes are moved; unchecked ones are left in place.
        For Each node As Node In AdvTreeName.Nodes
            If node.Checked Then '默认只能检查勾选的项目
                ' Scrolls to the item being moved and lets the UI update before the move runs.
                node.EnsureVisible()
                Application.DoEvents()
                Dim userItemBelongsTo As String = node.Cells(1).Text '该项目所属用户
                Dim originalPath As String = node.Cells(6).Text '原项目所在路径
                Dim fileExtensionType As String = node.Cells(3).Text '该项目的类型，可直接由该进行判断，同时不在根据文件扩展名判断，减少IO次数
                ' Nodes without a stored path are skipped.
                If originalPath <> "" Then
                    Select Case fileExtensionType
                        Case strShortcut
                            ' Any owner text other than strCurrentUser is treated as the all-users
                            ' desktop.
                            If userItemBelongsTo = strCurrentUser Then
                                Call FileOperate.ShellMove(originalPath, currentUserUnusedShortcutPath, True, True, True)
                            Else
                                Call FileOperate.ShellMove(originalPath, allUserUnusedShortcutPath, True, True, True)
                            End If
                        Case strFolder
                            If userItemBelongsTo = strCurrentUser Then
                                Call FileOperate.ShellMove(originalPath, currentUserUnusedFilePath, True, True, True)
                            Else
                                Call FileOperate.ShellMove(originalPath, allUserUnusedFilePath, True, True, True)
                            End If
                        Case Else
                            If userItemBelongsTo = strCurrentUser Then
                                Call FileOperate.ShellMove(originalPath, currentUserUnusedFilePath, True, True, True)
                            Else
                                Call FileOperate.ShellMove(originalPath, allUserUnusedFilePath, True, True, True)
                            End If
                    End Select
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 按大类型分类移动桌面清理项目
    ''' </summary>
    Public Sub MoveDesktopByType(ByVal AdvTreeName As AdvTree)
        ' CreateDirectory does nothing for an existing folder, so repeated runs are harmless.
        ' Items from both desktops are sorted into these current-user folders.
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderShortcuts))
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderFolders))
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderDocuments))
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderVideos))
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderAudios))
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderCompressed))
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderPictures))
        Directory.CreateDirectory(System.IO.Path.Combine(currentUserDesktopPath, folderOthers))

        ' Full paths of the category folders, used to stop them being moved into themselves if
        ' they appear in the tree.
        Dim folderList As List(Of String) = New List(Of String) From {
        System.IO.Path.Combine(currentUserDesktopPath, folderShortcuts),
        System.IO.Path.Combine(currentUserDesktopPath, folderFolders),
        System.IO.Path.Combine(currentUserDesktopPath, folderDocuments),
        System.IO.Path.Combine(currentUserDesktopPath, folderVideos),
        System.IO.Path.Combine(currentUserDesktopPath, folderAudios),
        System.IO.Path.Combine(currentUserDesktopPath, folderCompressed),
        System.IO.Path.Combine(currentUserDesktopPath, folderPictures),
        System.IO.Path.Combine(currentUserDesktopPath, folderOthers)
    }

        For Each node As Node In AdvTreeName.Nodes
            If node.Checked Then
                node.EnsureVisible()
                Application.DoEvents()
                Dim originalPath As String = node.Cells(6).Text
                ' This is an exact string match on the stored path, so a differently cased path
                ' would not be skipped.
                If folderList.Contains(originalPath) Then Continue For
                Dim fileExtensionType As String = node.Cells(3).Text

                Dim targetDir As String = ""
                If fileExtensionType = strShortcut Then
                    targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderShortcuts)
                ElseIf fileExtensionType = strFolder Then
                    targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderFolders)
                Else
                    ' The extension is lowercased and looked up in the arrays in the order below,
                    ' and the first array containing it wins. An extension found in none of the
                    ' arrays, or no extension at all, lands in the Others folder.
                    Dim dotExt As String = System.IO.Path.GetExtension(originalPath).ToLower
                    If Array.IndexOf(FileDirectoryInfo.arrDocumentExtension, dotExt) >= 0 Then
                        targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderDocuments)
                    ElseIf Array.IndexOf(FileDirectoryInfo.arrVideoExtension, dotExt) >= 0 Then
                        targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderVideos)
                    ElseIf Array.IndexOf(FileDirectoryInfo.arrAudioExtension, dotExt) >= 0 Then
                        targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderAudios)
                    ElseIf Array.IndexOf(FileDirectoryInfo.arrCompressedExtension, dotExt) >= 0 Then
                        targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderCompressed)
                    ElseIf Array.IndexOf(FileDirectoryInfo.arrPictureExtension, dotExt) >= 0 Then
                        targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderPictures)
                    Else
                        targetDir = System.IO.Path.Combine(currentUserDesktopPath, folderOthers)
                    End If
                End If
                ' targetDir is always set by the branches above, so only an empty original path
                ' prevents the move.
                If originalPath <> "" AndAlso targetDir <> "" Then FileOperate.ShellMove(originalPath, targetDir, True, True, True)
            End If
        Next
    End Sub

End Class
