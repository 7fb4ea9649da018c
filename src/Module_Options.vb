' Holds the program's settings as module properties backed by values under configKeyName in the
' current user's registry hive. Each getter reads its named value through OperateRegistry with a
' fallback, and each setter writes it back. The four caption getters first translate their
' resource fallback when the language is not zhcn. CleanDesktop uses the captions as
' holding-folder names, and uses the Boolean and numeric options to decide which desktops to scan
' and which rows to pre-check.
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports W10MPCL

Module Module_Options
    ''' <summary>
    ''' Resource fallbacks for the caption properties; the getters pass them to StringUpdateLangText
    ''' before returning them as fallbacks.
    ''' </summary>
    Dim strCurrentUserUnusedShortcut As String = My.Resources.strCurrentUserUnusedShortcut
    Dim strAllUserUnusedShortcut As String = My.Resources.strAllUserUnusedShortcut
    Dim strCurrentUserUnusedFile As String = My.Resources.strCurrentUserUnusedFile
    Dim strAllUserUnusedFile As String = My.Resources.strAllUserUnusedFile

    ''' <summary>
    ''' Subkey under the current user's hive that holds every value read or written below.
    ''' </summary>
    Public configKeyName As String = SoftwareInfo.SubProgramRegistryConfigKey

    ''' <summary>
    ''' Name of the current-user holding folder for shortcuts, stored as a string value named after
    ''' the property.
    ''' </summary>
    Public Property CUUnusedShortcutCaption As String
        Get
            If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.zhcn.ToString() Then
                MultiLanguage.StringUpdateLangText(strCurrentUserUnusedShortcut, 154)
            End If
            Return OperateRegistry.REG_SZ_GetValue(Registry.CurrentUser, configKeyName, NameOf(CUUnusedShortcutCaption), strCurrentUserUnusedShortcut)
        End Get
        Set(value As String)
            OperateRegistry.REG_SZ_SetValue(Registry.CurrentUser, configKeyName, NameOf(CUUnusedShortcutCaption), value, False)
        End Set
    End Property

    Public Property AUUnusedShortcutCaption As String
        Get
            If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.zhcn.ToString() Then
                MultiLanguage.StringUpdateLangText(strAllUserUnusedShortcut, 155)
            End If
            Return OperateRegistry.REG_SZ_GetValue(Registry.CurrentUser, configKeyName, NameOf(AUUnusedShortcutCaption), strAllUserUnusedShortcut)
        End Get
        Set(value As String)
            OperateRegistry.REG_SZ_SetValue(Registry.CurrentUser, configKeyName, NameOf(AUUnusedShortcutCaption), value, False)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the shortcut captions, a failure while reading returns the resource caption instead
    ''' of throwing.
    ''' </summary>
    Public Property CUUnusedFileCaption As String
        Get
            Try
                If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.zhcn.ToString() Then
                    MultiLanguage.StringUpdateLangText(strCurrentUserUnusedFile, 156)
                End If
                Return OperateRegistry.REG_SZ_GetValue(Registry.CurrentUser, configKeyName, NameOf(CUUnusedFileCaption), strCurrentUserUnusedFile)
            Catch ex As Exception
                Return strCurrentUserUnusedFile
            End Try

        End Get
        Set(value As String)
            OperateRegistry.REG_SZ_SetValue(Registry.CurrentUser, configKeyName, NameOf(CUUnusedFileCaption), value, False)
        End Set
    End Property

    Public Property AUUnusedFileCaption As String
        Get
            Try
                If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.zhcn.ToString() Then
                    MultiLanguage.StringUpdateLangText(strAllUserUnusedFile, 157)
                End If
                Return OperateRegistry.REG_SZ_GetValue(Registry.CurrentUser, configKeyName, NameOf(AUUnusedFileCaption), strAllUserUnusedFile)
            Catch ex As Exception
                Return strAllUserUnusedFile
            End Try

        End Get
        Set(value As String)
            OperateRegistry.REG_SZ_SetValue(Registry.CurrentUser, configKeyName, NameOf(AUUnusedFileCaption), value, False)
        End Set
    End Property

    ''' <summary>
    ''' When True, GetDesktopItem skips the current user's desktop; the getter passes False as the
    ''' default.
    ''' </summary>
    Public Property NotCleanCurrentUserDesktop As Boolean
        Get
            Return OperateRegistry.REG_DWORD_Boolean_GetValue(Registry.CurrentUser, configKeyName, NameOf(NotCleanCurrentUserDesktop), False, False)
        End Get
        Set(value As Boolean)
            OperateRegistry.REG_DWORD_Boolean_SetValue(Registry.CurrentUser, configKeyName, NameOf(NotCleanCurrentUserDesktop), value, True, False)
        End Set
    End Property

    Public Property NotCleanAllUserDesktop As Boolean
        Get
            Return OperateRegistry.REG_DWORD_Boolean_GetValue(Registry.CurrentUser, configKeyName, NameOf(NotCleanAllUserDesktop), False, False)
        End Get
        Set(value As Boolean)
            OperateRegistry.REG_DWORD_Boolean_SetValue(Registry.CurrentUser, configKeyName, NameOf(NotCleanAllUserDesktop), value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Age limit in days for pre-checking items; the getter passes 30 as the default.
    ''' </summary>
    Public Property DaysChecked As Integer
        Get
            Return OperateRegistry.REG_DWORD_GetValue(Registry.CurrentUser, configKeyName, NameOf(DaysChecked), 30)
        End Get
        Set(value As Integer)
            OperateRegistry.REG_DWORD_SetValue(Registry.CurrentUser, configKeyName, NameOf(DaysChecked), value, DWORD_Type.DefaultHex)
        End Set
    End Property

    ''' <summary>
    ''' Shortcuts with fewer hits than this are pre-checked; with the default of 1 passed here, only
    ''' a count of 0 qualifies.
    ''' </summary>
    Public Property HitCounts As Integer
        Get
            Return OperateRegistry.REG_DWORD_GetValue(Registry.CurrentUser, configKeyName, NameOf(HitCounts), 1)
        End Get
        Set(value As Integer)
            OperateRegistry.REG_DWORD_SetValue(Registry.CurrentUser, configKeyName, NameOf(HitCounts), value, DWORD_Type.DefaultHex)
        End Set
    End Property

    ''' <summary>
    ''' Removes the whole settings subkey; the False argument means a missing key raises no error.
    ''' </summary>
    Public Sub DeleteRegKey()
        Registry.CurrentUser.DeleteSubKeyTree(configKeyName, False)
    End Sub

    ''' <summary>
    ''' Boolean option stored like the others, with False passed as the default.
    ''' </summary>
    Public Property SilentMode As Boolean
        Get
            Return OperateRegistry.REG_DWORD_Boolean_GetValue(Registry.CurrentUser, configKeyName, NameOf(SilentMode), False, False)
        End Get
        Set(value As Boolean)
            OperateRegistry.REG_DWORD_Boolean_SetValue(Registry.CurrentUser, configKeyName, NameOf(SilentMode), value, True, False)
        End Set
    End Property

End Module
