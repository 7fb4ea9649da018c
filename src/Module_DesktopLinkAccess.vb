' Looks up when a desktop shortcut was last launched by scanning the current user's UserAssist
' count values in the registry. It first reads the NoEncrypt setting to decide whether value names
' are stored ROT13-encoded. It then walks the value names, decoding them through decrypt when
' needed, and compares what remains after the run-path prefix with the link name, ignoring case.
' getDate turns the matching value's binary data into a local date. When nothing matches or a step
' fails, the function returns the default Date.
Imports Microsoft.Win32
Module Module_DesktopLinkAccess
    Function DesktopLinkLastAccessDate(ByVal linkName As String) As Date
        Dim encrypt As Boolean
        Dim reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\Settings")
        If Not reg Is Nothing Then
            ' Only NoEncrypt = 1 means plain names; a missing key or any other value means the
            ' names are encoded.
            If reg.GetValue("NoEncrypt", 0) = 1 Then
                encrypt = False
            Else
                encrypt = True
            End If
            reg.Close()
        Else
            encrypt = True
        End If

        reg = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\{75048700-EF1F-11D0-9888-006097DEACF9}\Count")
        Dim s As String
        Try
            For Each s In reg.GetValueNames
                If encrypt = True Then
                    ' In encoded mode the names are filtered on their stored encoded form, so only
                    ' candidates are passed to decrypt.
                    If InStr(s, "HRZR_EHACNGU") > 0 And InStr(s, "yax") > 0 Then
                        If decrypt(s).Replace("UEME_RUNPATH:", "").ToLower = linkName.ToLower Then
                            ' The first matching value name decides the result; later duplicates
                            ' are ignored.
                            Return getDate(reg.GetValue(s, ""))
                        End If
                    End If
                Else
                    If InStr(s, "UEME_RUNPATH") > 0 And InStr(s, "lnk") > 0 Then
                        If s.Replace("UEME_RUNPATH:", "").ToLower = linkName.ToLower Then
                            Return getDate(reg.GetValue(s, ""))
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        Finally
            ' If the Count key is missing, GetValueNames throws, the Catch swallows it and the
            ' Finally still runs.
            If reg IsNot Nothing Then reg.Close()
        End Try
    End Function

    Private Function getDate(ByVal binArr() As Byte) As Date
        Try
            ' Collects the bytes from index 8 onward; the first eight bytes of the value are not
            ' used.
            Dim thebytes(-1) As Byte
            For i1 As Byte = 0 To binArr.Length - 1
                If i1 >= 8 Then
                    ReDim Preserve thebytes(i1 - 8)
                    thebytes(i1 - 8) = binArr(i1)
                End If
            Next
            Dim lastDate As Date
            ' Reads the first eight collected bytes as an Int64 tick count; fewer than eight bytes
            ' throws, and the function then returns the default Date.
            lastDate = lastDate.AddTicks(BitConverter.ToInt64(thebytes, 0))
            ' Adding 1600 years moves a count that starts at 1601 onto DateTime's year-1 origin,
            ' and the result is then treated as UTC and converted to local time.
            lastDate = lastDate.AddYears(1600)
            lastDate = lastDate.ToLocalTime
            Return lastDate
        Catch ex As Exception
        End Try
    End Function

    Private Function decrypt(ByVal encrypted As String) As String
        Try
            Dim c As Char, de As String
            For Each c In encrypted
                ' CJK characters pass through unchanged, and every other character is rotated.
                If Not CheckChinese.IsChinese(c) Then
                    de = de & ROT13Encode(c)
                Else
                    de = de & c
                End If
            Next
            Return de
        Catch ex As Exception
        End Try
    End Function

    Private Function ROT13Encode(ByVal InputText As String) As String
        Try
            Dim Max As Integer, i As Integer, CurrentCharCode As Integer, OutText As String
            Dim CurrentChar As Char
            OutText = ""
            Max = InputText.Length - 1
            For i = 0 To Max
                CurrentChar = Convert.ToChar(InputText.Substring(i, 1))
                CurrentCharCode = Asc(CurrentChar)
                ' Letters rotate by 13 within their case, e.g. 'a' (97) becomes 'n' (110) and 'N'
                ' (78) becomes 'A' (65); all other codes are kept.
                If CurrentCharCode >= 97 And CurrentCharCode <= 109 Then
                    CurrentCharCode = CurrentCharCode + 13
                ElseIf CurrentCharCode >= 110 And CurrentCharCode <= 122 Then
                    CurrentCharCode = CurrentCharCode - 13
                ElseIf CurrentCharCode >= 65 And CurrentCharCode <= 77 Then
                    CurrentCharCode = CurrentCharCode + 13
                ElseIf CurrentCharCode >= 78 And CurrentCharCode <= 90 Then
                    CurrentCharCode = CurrentCharCode - 13
                End If
                OutText = OutText & ChrW(CurrentCharCode)
            Next i
            Return OutText
        Catch ex As Exception
        End Try
    End Function

    Public Class CheckChinese
        Public Shared Function IsChineseLetter(ByVal letter As Char) As Boolean
            If Text.RegularExpressions.Regex.IsMatch(letter.ToString(), "^[\p{IsCJKUnifiedIdeographs}\p{IsCJKUnifiedIdeographsExtensionA}\p{IsEnclosedCJKLettersandMonths}]$") Then
                Return True
            Else
                Return False
            End If
        End Function
        Public Shared Function IsChinesePunctuator(ByVal letter As Char) As Boolean
            If Text.RegularExpressions.Regex.IsMatch(letter.ToString(), "^\p{IsCJKSymbolsandPunctuation}$") Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' True for CJK ideographs, enclosed CJK letters or CJK punctuation; decrypt uses it to
        ''' keep such characters out of ROT13.
        ''' </summary>
        Public Shared Function IsChinese(ByVal letter As [Char]) As Boolean
            Try
                If Module_DesktopLinkAccess.CheckChinese.IsChineseLetter(letter) OrElse Module_DesktopLinkAccess.CheckChinese.IsChinesePunctuator(letter) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
            End Try
        End Function
    End Class
End Module
