' Lists the files and folders on the current-user and all-users desktops as rows of an AdvTree,
' pre-checks those that look unused, and later moves the checked rows into holding folders on each
' desktop. GetDesktopItem translates the label strings, records both desktop paths and calls
' GetUserDesktopItem once for each desktop that the options do not exclude. For shortcuts, the
' last-use date and hit count come from matching registry values under the current user; other
' files and folders use the file system's last access time. CleanDesktopItem reads the user, type
' and path cells back from each checked node, so GetDesktopItem must run first on the same
' instance, and both methods depend on the same column order.
Imports DevComponents.AdvTree
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports W10MPCL

Module Module_CleanDesktop
    Public Class CleanDesktop
        ''' <summary>
        ''' Set by GetDesktopItem and used by CleanDesktopItem to build its destination folders, so
        ''' both stay empty until a scan has run.
        ''' </summary>
        Private currentUserDesktopPath, allUsersDesktopPath As String
        ''' <summary>
        ''' Row labels: the type and user cells written into each node are later compared with these
        ''' same fields in CleanDesktopItem, so they must not change between the scan and the clean.
        ''' </summary>
        Dim strCurrentUser, strAllUsers, strShortcut, strNever, strFolder, strFile As String

        ''' <summary>
        ''' Starts from the resource texts; GetDesktopItem swaps in translated texts when the
        ''' current language is not zhcn.
        ''' </summary>
        Sub New()
            strCurrentUser = My.Resources.strCurrentUserDesktop
            strAllUsers = My.Resources.strAllUsers
            strShortcut = My.Resources.strShortcut
            strNever = My.Resources.strNotAccessedForLongTime
            strFolder = My.Resources.strRemaindFolder
            strFile = My.Resources.strRemaindFile
        End Sub

        ''' <summary>
        ''' Appends rows to AdvTreeName without clearing it, so calling it twice lists each item
        ''' twice.
        ''' </summary>
        Public Sub GetDesktopItem(ByVal AdvTreeName As AdvTree)

            ' Runs on every call before any row is built, so all rows from one scan carry the same
            ' labels.
            If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.zhcn.ToString() Then
                MultiLanguage.StringUpdateLangText(strCurrentUser, 111)
                MultiLanguage.StringUpdateLangText(strAllUsers, 112)
                MultiLanguage.StringUpdateLangText(strShortcut, 98)
                MultiLanguage.StringUpdateLangText(strNever, 151)
                MultiLanguage.StringUpdateLangText(strFolder, 152)
                MultiLanguage.StringUpdateLangText(strFile, 153)
            End If

            currentUserDesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            allUsersDesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory)

            ' Each desktop is skipped when its folder is missing or its NotClean option is set;
            ' the current user's items are added before the all-users items.
            If IO.Directory.Exists(currentUserDesktopPath) AndAlso Not NotCleanCurrentUserDesktop Then
                GetUserDesktopItem(strCurrentUser, currentUserDesktopPath, AdvTreeName)
            End If

            If IO.Directory.Exists(allUsersDesktopPath) AndAlso Not NotCleanAllUserDesktop Then
                GetUserDesktopItem(strAllUsers, allUsersDesktopPath, AdvTreeName)
            End If
        End Sub

        ''' <summary>
        ''' Adds one node for each file in UserPath, then one for each subfolder. After its text,
        ''' each node carries seven cells: user, size text, type, last use, hit count, full path and
        ''' size in bytes. CleanDesktopItem reads cells 1, 3 and 6 by position, so this order must
        ''' be kept. A failure on one item is swallowed and the loop moves on to the next.
        ''' </summary>
        Private Sub GetUserDesktopItem(ByVal User As String, ByVal UserPath As String, ByVal AdvTreeName As AdvTree)
            Dim fileName, item_name, filesize_icontext, content, lastLink, fileExtension As String
            Dim hitcount As Integer = Nothing
            Dim fileSizeBytes As Long = 0
            Dim RegUserAssist As RegistryKey

            ' Opened once per desktop and closed after the file loop; if the key is missing it
            ' stays Nothing, and shortcuts then fall back to the file's access time.
            RegUserAssist = Registry.CurrentUser.OpenSubKey(SoftwareInfo.USERASSISTRegistryRootKey)

            For Each fileName In IO.Directory.GetFiles(UserPath)
                ' The desktop.ini file is skipped, compared without regard to case.
                If IO.Path.GetFileName(fileName).ToLower <> My.Resources.strDesktopINIFile.ToLower Then
                    Try
                        ' Reset for each file so values from the previous file never carry into
                        ' this row.
                        item_name = ""
                        filesize_icontext = ""
                        content = ""
                        lastLink = ""
                        fileSizeBytes = 0
                        hitcount = 0

                        item_name = IO.Path.GetFileNameWithoutExtension(fileName)
                        ' A file such as ".hidden" has an empty name without extension and
                        ' produces no row.
                        If item_name <> "" Then
                            Dim clsnode = New DevComponents.AdvTree.Node(item_name)

                            ' Get file size
                            fileSizeBytes = New IO.FileInfo(fileName).Length
                            ' FormatBytes is called twice, and its first two elements are joined
                            ' with a space to form the size text.
                            filesize_icontext = FormatUnit.FormatBytes(fileSizeBytes)(0) & " " & FormatUnit.FormatBytes(fileSizeBytes)(1)

                            fileExtension = IO.Path.GetExtension(fileName)

                            ' Only files whose lowercased extension equals strShortcutExtension
                            ' are treated as shortcuts.
                            If fileExtension <> "" AndAlso fileExtension.ToLower = My.Resources.strShortcutExtension Then
                                content = strShortcut

                                If RegUserAssist IsNot Nothing Then
                                    ' Every shortcut rescans all value names, and the loop does
                                    ' not stop at the first match, so a later matching value
                                    ' overwrites the date and hit count.
                                    For Each regUserAssistValue In RegUserAssist.GetValueNames
                                        Try
                                            Dim registryFileName As String

                                            ' Only value names containing strRegValueContent are
                                            ' decoded, and the decoded name must equal the full
                                            ' file path, ignoring case.
                                            If regUserAssistValue.Contains(My.Resources.strRegValueContent) Then
                                                registryFileName = Decrypter.DecryptROT13(regUserAssistValue)

                                                If registryFileName <> "" AndAlso registryFileName.ToLower = fileName.ToLower Then

                                                    Dim regBinaryValue = CType(RegUserAssist.GetValue(regUserAssistValue, Nothing), Byte())

                                                    'Get the last access time and hit count of the shortcut
                                                    If regBinaryValue IsNot Nothing Then
                                                        Dim lastAccess As Date = Decrypter.GetDateBy72Bytes(regBinaryValue)
                                                        ' A default Date means no usable time was read;
                                                        ' lastLink then stays empty and the file's own
                                                        ' access time is used below.
                                                        If lastAccess <> Nothing Then

                                                            ' The match is on formatted text, so it depends on
                                                            ' the current culture's date format. This value
                                                            ' shows strNever and never pre-selects by date.
                                                            If lastAccess.ToString = "1601-1-1 11:00:00" Then
                                                                lastLink = strNever
                                                            Else
                                                                lastLink = lastAccess.ToString

                                                                ' Now.Date is midnight today. With DaysChecked at
                                                                ' 30, a shortcut last used 45 days ago gives 45 > 30
                                                                ' and is pre-checked; one used 30 days ago at noon
                                                                ' gives 29.5 days and is not.
                                                                If Now.Date.Subtract(lastAccess) > TimeSpan.FromDays(DaysChecked) Then
                                                                    clsnode.Checked = True
                                                                End If
                                                            End If

                                                        End If
                                                        ' With HitCounts at 1, a hit count of 0 pre-checks
                                                        ' the node even if the date test did not; both tests
                                                        ' only ever set Checked and never clear it.
                                                        hitcount = Decrypter.GetClickCountBy72Bytes(regBinaryValue)

                                                        If hitcount < HitCounts Then
                                                            clsnode.Checked = True
                                                        End If

                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    Next
                                End If

                                ' Covers shortcuts with no registry match or no usable date.
                                If lastLink = "" Then
                                    lastLink = IO.File.GetLastAccessTime(fileName).ToString

                                End If
                            Else
                                ' A file with no extension gets an empty type; "report.pdf" shows
                                ' "pdf" plus strFile. Non-shortcut files are never pre-selected.
                                If fileExtension <> "" Then content = fileExtension.Remove(0, 1) & " " & strFile

                                lastLink = IO.File.GetLastAccessTime(fileName).ToString

                            End If

                            clsnode.Image = MyClsIcon.GetFileFolderDefaultImage(fileName, MyClsIcon.IconSize.Large)

                            clsnode.Cells.Add(New DevComponents.AdvTree.Cell(User))
                            clsnode.Cells.Add(New DevComponents.AdvTree.Cell(filesize_icontext))
                            clsnode.Cells.Add(New DevComponents.AdvTree.Cell(content))
                            clsnode.Cells.Add(New DevComponents.AdvTree.Cell(lastLink))
                            ' Non-shortcut files, and shortcuts without a registry match, show 0.
                            clsnode.Cells.Add(New DevComponents.AdvTree.Cell(hitcount.ToString))
                            clsnode.Cells.Add(New DevComponents.AdvTree.Cell(fileName))
                            clsnode.Cells.Add(New DevComponents.AdvTree.Cell(fileSizeBytes.ToString))

                            clsnode.CheckBoxVisible = True
                            FormSetting.SetAdvTreeNodeHeight(clsnode)
                            AdvTreeName.Nodes.Add(clsnode)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
            ' Closed only after every file has been processed, because each shortcut reads from
            ' it.
            If RegUserAssist IsNot Nothing Then RegUserAssist.Close()

            ' Get the list of all folder under desktop
            For Each folderName In IO.Directory.GetDirectories(UserPath)
                Try
                    Dim filename_ As String = ""
                    Dim filesize_icontext_ As String = ""
                    Dim content_ As String = ""
                    Dim hitcount_ As Integer = Nothing
                    Dim outPutDate As String = ""
                    Dim fileSizeBytes_ As Long = 0

                    filename_ = IO.Path.GetFileNameWithoutExtension(folderName)
                    ' Folders named after the holding-folder captions are left out, so items
                    ' already moved are not listed again.
                    If filename_ <> CUUnusedShortcutCaption AndAlso filename_ <> AUUnusedShortcutCaption AndAlso filename_ <> CUUnusedFileCaption AndAlso filename_ <> AUUnusedFileCaption Then
                        ' Starts from a total of 0; an empty folder yields 0, which leaves the
                        ' size text blank while the bytes cell shows 0.
                        fileSizeBytes_ = FileDirectoryInfo.GetDirectorySize(New IO.DirectoryInfo(folderName), 0L)

                        If fileSizeBytes_ > 0 Then
                            filesize_icontext_ = FormatUnit.FormatBytes(fileSizeBytes_)(0) & " " & FormatUnit.FormatBytes(fileSizeBytes_)(1)
                        End If

                        content_ = strFolder
                        ' Folders have no hit count, so only the age test can pre-check them.
                        hitcount_ = 0

                        Dim clsnode = New DevComponents.AdvTree.Node(filename_)

                        Dim outPutDateTime As Date = IO.Directory.GetLastAccessTime(folderName)
                        ' Same age rule as for shortcuts, using the folder's last access time.
                        If outPutDateTime <> Nothing Then
                            outPutDate = outPutDateTime.ToString
                            If Now.Date.Subtract(outPutDateTime) > TimeSpan.FromDays(DaysChecked) Then
                                clsnode.Checked = True
                            End If
                        End If

                        clsnode.Image = MyClsIcon.GetFileFolderDefaultImage(folderName, MyClsIcon.IconSize.Large)
                        clsnode.Cells.Add(New DevComponents.AdvTree.Cell(User))
                        clsnode.Cells.Add(New DevComponents.AdvTree.Cell(filesize_icontext_))
                        clsnode.Cells.Add(New DevComponents.AdvTree.Cell(content_))
                        clsnode.Cells.Add(New DevComponents.AdvTree.Cell(outPutDate))
                        clsnode.Cells.Add(New DevComponents.AdvTree.Cell(hitcount_.ToString))
                        clsnode.Cells.Add(New DevComponents.AdvTree.Cell(folderName))
                        clsnode.Cells.Add(New DevComponents.AdvTree.Cell(fileSizeBytes_.ToString))

                        clsnode.CheckBoxVisible = True
                        FormSetting.SetAdvTreeNodeHeight(clsnode)
                        AdvTreeName.Nodes.Add(clsnode)
                    End If
                Catch ex As Exception

                End Try

                ' Lets the UI process messages between folders while the folder sizes are being
                ' computed.
                Application.DoEvents()
            Next

        End Sub

        ''' <summary>
        ''' Moves each checked node's item into a holding folder on its own desktop through
        ''' FileOperate.ShellMove. The four destinations combine the desktop paths recorded by
        ''' GetDesktopItem with the caption options, so a scan must have run first on this instance.
        ''' </summary>
        Public Sub CleanDesktopItem(ByVal AdvTreeName As AdvTree)
            Dim CUUnusedShortcutDest As String = currentUserDesktopPath & "\" & CUUnusedShortcutCaption
            Dim AUUnusedShortcutDest As String = allUsersDesktopPath & "\" & AUUnusedShortcutCaption
            Dim CUUnusedFileDest As String = currentUserDesktopPath & "\" & CUUnusedFileCaption
            Dim AUUnusedFileDest As String = allUsersDesktopPath & "\" & AUUnusedFileCaption

            Dim strCBLVitem_Path, strCBLVitem_Type, strCBLVitem_User As String

            ' Nodes are visited in list order, and unchecked nodes are ignored.
            For Each CBLVitem As Node In AdvTreeName.Nodes()

                If CBLVitem.Checked = True Then

                    ' Scrolls to the node and lets the UI repaint before the move.
                    CBLVitem.EnsureVisible()
                    Application.DoEvents()

                    ' Cell positions match the order written in GetUserDesktopItem: 1 is the user,
                    ' 3 the type, 6 the full path.
                    strCBLVitem_User = CBLVitem.Cells(1).Text
                    strCBLVitem_Path = CBLVitem.Cells(6).Text
                    strCBLVitem_Type = CBLVitem.Cells(3).Text
                    Select Case strCBLVitem_Path
                        ' A node with an empty path cell is skipped.
                        Case ""
                        Case Else
                            ' Shortcuts go to the shortcut folder; folders (strFolder) and all
                            ' other files go to the file folder. A user cell other than
                            ' strCurrentUser means the all-users desktop.
                            Select Case strCBLVitem_Type
                                Case strShortcut
                                    If strCBLVitem_User = strCurrentUser Then
                                        FileOperate.ShellMove(strCBLVitem_Path, CUUnusedShortcutDest, True, True)
                                    Else
                                        FileOperate.ShellMove(strCBLVitem_Path, AUUnusedShortcutDest, True, True)
                                    End If
                                Case strFolder
                                    If strCBLVitem_User = strCurrentUser Then
                                        FileOperate.ShellMove(strCBLVitem_Path, CUUnusedFileDest, True, True)
                                    Else
                                        FileOperate.ShellMove(strCBLVitem_Path, AUUnusedFileDest, True, True)
                                    End If
                                Case Else
                                    If strCBLVitem_User = strCurrentUser Then
                                        FileOperate.ShellMove(strCBLVitem_Path, CUUnusedFileDest, True, True)
                                    Else
                                        FileOperate.ShellMove(strCBLVitem_Path, AUUnusedFileDest, True, True)
                                    End If
                            End Select

                    End Select

                End If

            Next
        End Sub

    End Class

End Module
