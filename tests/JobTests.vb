' Drives the main window end to end: each test builds items in the current user's desktop folder,
' opens frmMain, clicks its buttons and checks where the items land and what the list and option
' controls show. The constructor deletes that folder and the whole HKCU\Software tree and resets
' blnComArg, so tests stay apart only when run one at a time, which the assembly attribute forces.
' Options such as SilentMode are shared settings kept in the registry, so a test can set them
' before opening the form. Dispose releases the last opened form.
Imports DevComponents.AdvTree
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The jobs of the main window, run as frmMain joins CleanDesktop and the options, on the
''' desktop and registry under the test HOME, both emptied before each test.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Resolved from the environment, so under the test HOME this is a scratch folder the
    ''' constructor may delete wholesale.
    ''' </summary>
    Private ReadOnly desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    Private form As frmMain

    Public Sub New()
        If Directory.Exists(desktop) Then Directory.Delete(desktop, True)
        Directory.CreateDirectory(desktop)
        ' False lets the delete pass quietly when Software does not exist yet.
        Registry.CurrentUser.DeleteSubKeyTree("Software", False)
        ' Shared flag: a leftover True would let Shown treat the window as started with -du.
        blnComArg = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The null check covers tests that never call Open and so leave form Nothing.
        form?.Dispose()
    End Sub

    ''' <summary>
    ''' A folder where the name has no extension, else a file last used daysUnused days ago.
    ''' </summary>
    Private Sub Make(name As String, Optional daysUnused As Integer = 0)
        Dim itemPath As String = Path.Combine(desktop, name)
        ' Names without an extension, such as "Stuff" or "CU Desktop Files", become folders.
        If Path.GetExtension(name) = "" Then
            Directory.CreateDirectory(itemPath)
        Else
            File.WriteAllText(itemPath, name)
            ' Today's midnight minus the days: daysUnused 31 gives 00:00 thirty-one days ago, one
            ' day past the 30-day default.
            File.SetLastAccessTime(itemPath, Now.Date.AddDays(-daysUnused))
        End If
    End Sub

    Private Function OnDesktop(ParamArray parts As String()) As Boolean
        ' The parts are joined first, so OnDesktop("CU Desktop Files", "Stuff") checks desktop\CU
        ' Desktop Files\Stuff.
        Dim itemPath As String = Path.Combine(desktop, Path.Combine(parts))
        Return File.Exists(itemPath) OrElse Directory.Exists(itemPath)
    End Function

    Private Sub Open()
        form = New frmMain
        ' Show raises Load, which fills the list before the test reads it.
        form.Show()
    End Sub

    Private Function Listed() As Dictionary(Of String, Node)
        ' Keys are the row text, the name without its extension, so "old.txt" is keyed "old"; two
        ' rows with one name would make ToDictionary throw.
        Return form.AdvTree1.Nodes.Cast(Of Node).ToDictionary(Function(node) node.Text)
    End Function

    <Fact>
    Public Sub ListingShowsTheItemsAndPreChecksUnusedOnes()
        Make("old.txt", 31)
        Make("edge.txt", 30)
        Make("new.txt")
        Make("Game.lnk")
        Make("Stuff")
        Make("desktop.ini", 40)
        Make("CU Desktop Files")
        Open()
        Dim nodes As Dictionary(Of String, Node) = Listed()
        ' desktop.ini and the archive folder are left out of the list.
        Assert.Equal({"edge", "Game", "new", "old", "Stuff"}, nodes.Keys.OrderBy(Function(name) name))
        Assert.True(nodes("old").Checked)
        ' Strictly more than DaysChecked days before today's midnight.
        Assert.False(nodes("edge").Checked)
        Assert.False(nodes("new").Checked)
        ' A shortcut with no usage record has 0 clicks, fewer than HitCounts.
        Assert.True(nodes("Game").Checked)
        ' Cells 1, 3 and 6 hold the owner, the type text and the full path.
        Assert.Equal({"current_user", "txt file", Path.Combine(desktop, "old.txt")}, {nodes("old").Cells(1).Text, nodes("old").Cells(3).Text, nodes("old").Cells(6).Text})
        Assert.Equal("folder", nodes("Stuff").Cells(3).Text)
    End Sub

    <Fact>
    Public Sub UsageRecordDecidesShortcuts()
        Make("Often.lnk")
        Make("Stale.lnk")
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\{F4E57C4B-2036-45F0-A9AB-443BCFE33D9F}\Count")
            For Each usage In {Tuple.Create("Often.lnk", Now.AddDays(-1)), Tuple.Create("Stale.lnk", Now.AddDays(-40))}
                ' Click count 5 goes at offset 4 and the last-use FILETIME at offset 60, where the
                ' Decrypter reads them; ROT13 is its own inverse, so DecryptROT13 also encodes the
                ' full path into the value name.
                Dim record(71) As Byte
                BitConverter.GetBytes(5).CopyTo(record, 4)
                BitConverter.GetBytes(usage.Item2.ToFileTime()).CopyTo(record, 60)
                key.SetValue(W10MPCL.Decrypter.DecryptROT13(Path.Combine(desktop, usage.Item1)), record)
            Next
        End Using
        Open()
        Dim nodes As Dictionary(Of String, Node) = Listed()
        Assert.False(nodes("Often").Checked)
        ' Cell 5 shows the recorded click count.
        Assert.Equal("5", nodes("Often").Cells(5).Text)
        ' The recorded last use counts, not the file's recent access time.
        Assert.True(nodes("Stale").Checked)
    End Sub

    <Fact>
    Public Sub CleanMovesCheckedItemsIntoTheArchiveFolders()
        Make("old.txt", 40)
        Make("new.txt")
        Make("Game.lnk")
        Make("Stuff")
        Make("CU Desktop Files")
        Make(Path.Combine("CU Desktop Files", "old.txt"))
        Open()
        ' A folder is not pre-checked; checking it by hand adds it to the move.
        Listed()("Stuff").Checked = True
        ' PerformClick runs the handler at once, so the moves and the refilled list are done when
        ' it returns.
        form.btnClean.PerformClick()
        Assert.True(OnDesktop("CU Unused Desktop Shortcuts", "Game.lnk"))
        Assert.True(OnDesktop("CU Desktop Files", "Stuff"))
        ' The name is taken there, so the moved file gets a free one.
        Assert.Equal("old.txt", File.ReadAllText(Path.Combine(desktop, "CU Desktop Files", "old (2).txt")))
        ' Only the unchecked new.txt is left listed.
        Assert.Equal({"new"}, Listed().Keys)
    End Sub

    <Fact>
    Public Sub SortByTypeMovesCheckedItemsIntoCategoryFolders()
        ' "03 Documents" already stands on the desktop as a category folder.
        For Each name In {"report.pdf", "song.mp3", "Game.lnk", "Stuff", "notes.xyz", "03 Documents"}
            Make(name)
        Next
        Open()
        For Each node As Node In form.AdvTree1.Nodes
            node.Checked = True
        Next
        form.btnMoveByType.PerformClick()
        Assert.True(OnDesktop("01 Shortcuts", "Game.lnk"))
        Assert.True(OnDesktop("02 Folders", "Stuff"))
        Assert.True(OnDesktop("03 Documents", "report.pdf"))
        Assert.True(OnDesktop("05 Audios", "song.mp3"))
        ' An extension in none of the lists sends the file to Others.
        Assert.True(OnDesktop("08 Others", "notes.xyz"))
        ' A checked category folder stays where it is.
        Assert.False(OnDesktop("02 Folders", "03 Documents"))
    End Sub

    <Fact>
    Public Sub OptionsAreShownSavedAndRestored()
        Make("new.txt")
        Open()
        Dim shown As Func(Of Object()) = Function() {form.chkNotCleanCurrentUserDesktop.Checked, form.chkNotCleanAllUserDesktop.Checked, form.chkSilentMode.Checked, form.nudDaysChecked.Value, form.nudHitCounts.Value, form.txtCUUnusedShortcutCaption.Text, form.txtAUUnusedShortcutCaption.Text, form.txtCUUnusedFileCaption.Text, form.txtAUUnusedFileCaption.Text}
        ' Up-down controls give Decimal values, hence 30D and 1D.
        Dim defaults As Object() = {False, False, False, 30D, 1D, "CU Unused Desktop Shortcuts", "AU Unused Desktop Shortcuts", "CU Desktop Files", "AU Desktop Files"}
        Assert.Equal(defaults, shown())
        form.chkNotCleanCurrentUserDesktop.Checked = True
        form.chkNotCleanAllUserDesktop.Checked = True
        form.chkSilentMode.Checked = True
        form.nudDaysChecked.Value = 7
        form.nudHitCounts.Value = 3
        form.txtCUUnusedShortcutCaption.Text = "A"
        form.txtAUUnusedShortcutCaption.Text = "B"
        form.txtCUUnusedFileCaption.Text = "C"
        form.txtAUUnusedFileCaption.Text = "D"
        Dim saved As Object() = shown()
        ' Saving writes the settings and refills the list under them.
        form.btnSaveOptions.PerformClick()
        ' The current user's desktop is left out now.
        Assert.Empty(form.AdvTree1.Nodes)
        form.Dispose()
        ' A fresh form proves the values come back from storage, not from the old controls.
        Open()
        Assert.Equal(saved, shown())
        form.btnDefaultOptions.PerformClick()
        Assert.Equal(defaults, shown())
        ' Defaults reset the shared setting too, not only the boxes.
        Assert.Equal("CU Desktop Files", CUUnusedFileCaption)
    End Sub

    <Fact>
    Public Sub DuWithSilentModeMovesPreCheckedItemsAndQuits()
        Make("old.txt", 40)
        Make("new.txt")
        SilentMode = True
        ' Mono writes the registry out later unless asked to now.
        Registry.CurrentUser.OpenSubKey(configKeyName).Flush()
        ' Started as a user starts it, in a process of its own that ends once the window closes.
        Using program As Process = Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DesktopCleaner.exe") & """ -du")
            ' A window that never closes makes the wait time out after 60 seconds and fails the
            ' test.
            Assert.True(program.WaitForExit(60000))
        End Using
        ' Only the pre-checked old file moves; new.txt stays.
        Assert.True(OnDesktop("CU Desktop Files", "old.txt"))
        Assert.True(OnDesktop("new.txt"))
    End Sub

    <Fact>
    Public Sub SilentModeWithoutDuOpensTheWindowAsUsual()
        Make("old.txt", 40)
        SilentMode = True
        Open()
        ' Pumping queued events lets Shown run, so a silent move would already have happened here.
        Application.DoEvents()
        Assert.True(form.Visible)
        Assert.True(OnDesktop("old.txt"))
    End Sub
End Class
