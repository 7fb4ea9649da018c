' Stand-in for W10MPCL, the maker's class library, which no registry serves: the members that the
' program calls, written from its callers. The registry, file and usage-record members do the real
' work; language, theming and icons are plain stand-ins.
Imports Microsoft.Win32

Namespace W10MPCL

    Public Enum DWORD_Type
        DefaultHex
    End Enum

    ''' <summary>
    ''' Values under rootKey\subKey; a missing key or value gives the caller's default.
    ''' </summary>
    Public Module OperateRegistry
        Public Function REG_SZ_GetValue(rootKey As RegistryKey, subKey As String, valueName As String, defaultValue As String) As String
            Using key As RegistryKey = rootKey.OpenSubKey(subKey)
                If key Is Nothing Then Return defaultValue
                Return CStr(key.GetValue(valueName, defaultValue))
            End Using
        End Function

        ' The Boolean's meaning can't be told from the callers: it is taken and not used.
        Public Sub REG_SZ_SetValue(rootKey As RegistryKey, subKey As String, valueName As String, value As String, flag As Boolean)
            Using key As RegistryKey = rootKey.CreateSubKey(subKey)
                key.SetValue(valueName, value, RegistryValueKind.String)
            End Using
        End Sub

        Public Function REG_DWORD_GetValue(rootKey As RegistryKey, subKey As String, valueName As String, defaultValue As Integer) As Integer
            Using key As RegistryKey = rootKey.OpenSubKey(subKey)
                If key Is Nothing Then Return defaultValue
                Return CInt(key.GetValue(valueName, defaultValue))
            End Using
        End Function

        ' A DWORD holds the same number however it is shown: the display type is not used.
        Public Sub REG_DWORD_SetValue(rootKey As RegistryKey, subKey As String, valueName As String, value As Integer, type As DWORD_Type)
            Using key As RegistryKey = rootKey.CreateSubKey(subKey)
                key.SetValue(valueName, value, RegistryValueKind.DWord)
            End Using
        End Sub

        ' Stored as DWORD 1 or 0. The trailing Booleans' meaning can't be told from the callers:
        ' they are taken and not used.
        Public Function REG_DWORD_Boolean_GetValue(rootKey As RegistryKey, subKey As String, valueName As String, defaultValue As Boolean, flag As Boolean) As Boolean
            Return REG_DWORD_GetValue(rootKey, subKey, valueName, If(defaultValue, 1, 0)) <> 0
        End Function

        Public Sub REG_DWORD_Boolean_SetValue(rootKey As RegistryKey, subKey As String, valueName As String, value As Boolean, flag1 As Boolean, flag2 As Boolean)
            REG_DWORD_SetValue(rootKey, subKey, valueName, If(value, 1, 0), DWORD_Type.DefaultHex)
        End Sub
    End Module

    Public Module SoftwareInfo
        Public Const SubProgramRegistryConfigKey As String = "Software\DesktopCleaner"
    End Module

    ''' <summary>
    ''' Explorer's registry usage data: ROT13-encoded value names and 72-byte usage records.
    ''' </summary>
    Public Module Decrypter
        Public Function DecryptROT13(text As String) As String
            Dim chars As Char() = text.ToCharArray()
            For i As Integer = 0 To chars.Length - 1
                If Char.IsLetter(chars(i)) AndAlso AscW(chars(i)) < 128 Then
                    Dim first As Integer = If(Char.IsLower(chars(i)), AscW("a"c), AscW("A"c))
                    chars(i) = ChrW((AscW(chars(i)) - first + 13) Mod 26 + first)
                End If
            Next
            Return New String(chars)
        End Function

        Public Function GetClickCountBy72Bytes(record As Byte()) As Integer
            Return BitConverter.ToInt32(record, 4)
        End Function

        ''' <summary>
        ''' The last use, a FILETIME at offset 60, as local time.
        ''' </summary>
        Public Function GetDateBy72Bytes(record As Byte()) As DateTime
            Return DateTime.FromFileTime(BitConverter.ToInt64(record, 60))
        End Function
    End Module

    Public Module FormatUnit
        ''' <summary>
        ''' For example 1536 gives "1.5 KB".
        ''' </summary>
        Public Function ConvertBytesToNumberAndUnitSize(bytes As Long) As String
            Dim units As String() = {"B", "KB", "MB", "GB", "TB"}
            Dim size As Double = bytes
            Dim unit As Integer = 0
            While size >= 1024 AndAlso unit < units.Length - 1
                size /= 1024
                unit += 1
            End While
            Return Math.Round(size, 2) & " " & units(unit)
        End Function
    End Module

    Public Module FileDirectoryInfo
        Public arrDocumentExtension As String() = {".txt", ".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx", ".pdf", ".rtf", ".odt", ".ods", ".odp", ".csv", ".md", ".wps"}
        Public arrVideoExtension As String() = {".mp4", ".avi", ".mkv", ".mov", ".wmv", ".flv", ".mpg", ".mpeg", ".m4v", ".webm", ".rmvb", ".3gp"}
        Public arrAudioExtension As String() = {".mp3", ".wav", ".wma", ".flac", ".aac", ".ogg", ".m4a", ".ape", ".mid"}
        Public arrCompressedExtension As String() = {".zip", ".rar", ".7z", ".tar", ".gz", ".bz2", ".xz", ".cab", ".iso"}
        Public arrPictureExtension As String() = {".jpg", ".jpeg", ".png", ".gif", ".bmp", ".tif", ".tiff", ".ico", ".svg", ".webp", ".psd"}

        ''' <summary>
        ''' Adds the lengths of all files below folder to total.
        ''' </summary>
        Public Function GetDirectorySize(folder As DirectoryInfo, total As Long) As Long
            For Each file As FileInfo In folder.GetFiles("*", SearchOption.AllDirectories)
                total += file.Length
            Next
            Return total
        End Function
    End Module

    Public Module FileOperate
        ''' <summary>
        ''' Moves a file or folder into targetFolder, made when missing, without asking; a name
        ''' taken there becomes "name (2).ext", "name (3).ext" and so on. The three Booleans'
        ''' meaning can't be told from the callers: they are taken and not used.
        ''' </summary>
        Public Sub ShellMove(source As String, targetFolder As String, flag1 As Boolean, flag2 As Boolean, flag3 As Boolean)
            Directory.CreateDirectory(targetFolder)
            Dim target As String = Path.Combine(targetFolder, Path.GetFileName(source))
            Dim number As Integer = 2
            While File.Exists(target) OrElse Directory.Exists(target)
                target = Path.Combine(targetFolder, Path.GetFileNameWithoutExtension(source) & " (" & number & ")" & Path.GetExtension(source))
                number += 1
            End While
            If Directory.Exists(source) Then
                Directory.Move(source, target)
            Else
                File.Move(source, target)
            End If
        End Sub
    End Module

    ''' <summary>
    ''' The shell's icons can't be had: a blank placeholder of the asked size.
    ''' </summary>
    Public Module MyClsIcon
        Public Enum IconSize
            Small = 16
            Large = 32
        End Enum

        Public Function GetFileFolderDefaultImage(path As String, size As IconSize) As Image
            Return New Bitmap(size, size)
        End Function
    End Module

    ''' <summary>
    ''' Row heights follow the font in the replacement tree: plain stand-in.
    ''' </summary>
    Public Module FormSetting
        Public Sub SetAdvTreeNodeHeightFromContext(node As DevComponents.AdvTree.Node)
        End Sub
    End Module

    ''' <summary>
    ''' Only English ships: the texts keep the caller's English defaults. Plain stand-in.
    ''' </summary>
    Public Module MultiLanguage
        Public Enum LanguageType
            zhcn
            en
        End Enum

        Public ReadOnly Property CurrentLanguage As String = LanguageType.en.ToString()

        Public Sub StringUpdateLangText(ByRef text As String, id As Integer)
        End Sub
    End Module

    ''' <summary>
    ''' Theming: plain stand-in, the forms keep the system's look.
    ''' </summary>
    Public Module DotNetBarColorSchemeType
        Public Sub SetDotNetBarColorSchemeStyle(styleManager As DevComponents.DotNetBar.StyleManager)
        End Sub
    End Module

End Namespace
