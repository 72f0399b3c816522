''' <summary>
''' Reads and writes values under HKEY_CURRENT_USER\Software\ZenvaVex. Each public method catches
''' its own exceptions and shows them only when blnShowError is True.
''' </summary>
Public Class edtRegistryD
    ''' <summary>
    ''' Title text for every error MsgBox this class shows, so all registry errors share one
    ''' caption.
    ''' </summary>
    Private Const mcst_strProgramName As String = "レジストリ編集"

    'レジストリ書き込み(<レジストリ>Software\ZenvaVex\)
    Public Function gfnc_blnSetRegistry(ByVal strSubKey As String, _
                                        ByVal strKey As String, _
                                        ByVal strValue As String, _
                                        Optional ByVal blnShowError As Boolean = False) As Boolean
        ' Stays False unless SetValue returns normally, so a False result covers both a failed key
        ' open and a failed write.
        Dim blnRet As Boolean = False
        Try
            'パス設定(レジストリ)
            Dim objhkcu As Microsoft.Win32.RegistryKey
            ' HKEY_CURRENT_USER is the root, so the values belong to the current Windows user
            ' only.
            objhkcu = Microsoft.Win32.Registry.CurrentUser
            Dim objRegKey As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key writable and creates any missing levels along the path,
            ' so writing to "A\B" works even when neither exists yet. A trailing backslash on
            ' strSubKey is dropped first: "A\B\" becomes "A\B".
            objRegKey = objhkcu.CreateSubKey("Software\ZenvaVex\" & mfnc_strAddReverseSolidus(strSubKey, False))
            Try
                'パス(レジストリ)＋キー値(レジストリ)を設定する
                objRegKey.SetValue(strKey, strValue)
                blnRet = True
            Catch ex As Exception
                If blnShowError Then
                    ' ex.ToString includes the exception type, message and stack trace, not just
                    ' the message.
                    MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
                End If
            End Try

            ' The inner Try catches write errors, so the key is closed even when SetValue fails.
            objRegKey.Close()
        Catch ex As Exception
            If blnShowError Then
                MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
            End If
        End Try

        Return blnRet
    End Function

    'レジストリ書き込み(<レジストリ>Software\ZenvaVex\)
    Public Function gfnc_blnSetRegistry(ByVal strSubKey As String, _
                                        ByVal strKey As String, _
                                        ByVal intValue As Integer, _
                                        Optional ByVal blnShowError As Boolean = False) As Boolean
        Dim blnRet As Boolean = False
        Try
            'パス設定(レジストリ)
            Dim objhkcu As Microsoft.Win32.RegistryKey
            objhkcu = Microsoft.Win32.Registry.CurrentUser
            Dim objRegKey As Microsoft.Win32.RegistryKey
            ' Same path handling as the String overload: the key is created if absent and one
            ' trailing backslash is removed.
            objRegKey = objhkcu.CreateSubKey("Software\ZenvaVex\" & mfnc_strAddReverseSolidus(strSubKey, False))
            Try
                'パス(レジストリ)＋キー値(レジストリ)を設定する
                objRegKey.SetValue(strKey, intValue)
                blnRet = True
            Catch ex As Exception
                If blnShowError Then
                    MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
                End If
            End Try

            ' Reached after a failed SetValue as well, because the inner Catch absorbs that error.
            objRegKey.Close()
        Catch ex As Exception
            If blnShowError Then
                MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
            End If
        End Try

        Return blnRet
    End Function

    Public Function gfnc_strRegistry(ByVal strSubKey As String, _
                                    ByVal strKey As String, _
                                    Optional ByVal blnShowError As Boolean = False) As String
        Dim objRegKey As Microsoft.Win32.RegistryKey
        Dim strRet As String
        strRet = ""
        Try

            ' Opened read-only (False), so reading never creates a key. OpenSubKey returns Nothing
            ' when the path does not exist, which is why both later uses check for Nothing.
            objRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ZenvaVex\" & mfnc_strAddReverseSolidus(strSubKey, False), False)

            Try
                If Not objRegKey Is Nothing Then
                    ' The default "" covers a missing value name. CStr turns a stored DWORD into
                    ' its decimal text. A stored value that CStr cannot convert throws into the
                    ' inner Catch, leaving strRet as "".
                    strRet = CStr(objRegKey.GetValue(strKey, ""))
                End If
            Catch ex As Exception
                If blnShowError Then
                    MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
                End If
            End Try
            ' The key is closed only if it was opened, so a missing subkey falls through and
            ' returns "".
            If Not objRegKey Is Nothing Then
                objRegKey.Close()
            End If

        Catch ex As Exception
            If blnShowError Then

                MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
            End If
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Always returns an Integer. If the subkey or the value is missing, or the stored text is not
    ''' a number, intRet stays 0, so 0 also means "not found". A stored "42", as text or DWORD,
    ''' returns 42.
    ''' </summary>
    Public Function gfnc_intRegistry(ByVal strSubKey As String, _
                                        ByVal strKey As String, _
                                        Optional ByVal blnShowError As Boolean = False) As Integer
        Dim objRegKey As Microsoft.Win32.RegistryKey
        Dim intRet As Integer
        intRet = 0

        Try
            ' Read-only open, the same as in gfnc_strRegistry; a missing subkey returns Nothing
            ' and intRet keeps its initial 0.
            objRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ZenvaVex\" & mfnc_strAddReverseSolidus(strSubKey, False), False)

            Try
                If Not objRegKey Is Nothing Then
                    ' A missing value gives the default "", and CInt("") throws. The inner Catch
                    ' handles that, which is how "not found" becomes 0.
                    intRet = CInt(objRegKey.GetValue(strKey, ""))
                End If
            Catch ex As Exception
                If blnShowError Then
                    MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
                End If
            End Try
            If Not objRegKey Is Nothing Then
                objRegKey.Close()
            End If

        Catch ex As Exception
            If blnShowError Then

                MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
            End If
        End Try

        Return intRet
    End Function

    'レジストリ削除(<レジストリ>Software\ZenvaVex\)
    Public Function gfnc_blnDelRegistrySubKey(ByVal strSubKey As String, _
                                           Optional ByVal blnShowError As Boolean = False) As Boolean
        Dim blnRet As Boolean = False
        Dim strKey As String
        ' A trailing backslash is removed before splitting, so "A\B\" splits into "A" and "B"
        ' rather than producing an empty last segment.
        strKey = mfnc_strAddReverseSolidus(strSubKey, False)
        Dim strKeys() As String
        ' Separates the last segment from its parents. For "A\B\C", the parent is
        ' "Software\ZenvaVex\A\B" and the branch deleted is "C". For "C" alone, the parent is
        ' "Software\ZenvaVex".
        strKeys = strKey.Split("\"c)
        Dim i As Integer
        Dim objRegKey As Microsoft.Win32.RegistryKey
        Dim strParent As String
        Dim strSub As String
        strParent = ""
        strSub = ""

        If strKeys.Length > 1 Then
            For i = 0 To strKeys.Length - 2
                ' Every parent segment is added with a trailing backslash, so "A\B\C" builds
                ' "A\B\".
                strParent = strParent & strKeys(i) & "\"
            Next
        End If

        ' Removes the backslash the loop left at the end, giving a clean parent path.
        strParent = mfnc_strAddReverseSolidus("Software\ZenvaVex\" & strParent, False)
        strSub = strKeys(strKeys.Length - 1)


        Try
            ' The parent must be opened writable (True) for DeleteSubKeyTree. If the parent does
            ' not exist, OpenSubKey returns Nothing, the next calls on it throw, and the outer
            ' Catch returns False.
            objRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strParent, True)
            Try
                ' Removes strSub along with all of its subkeys and values. It throws if strSub is
                ' not present under the parent, so blnRet stays False.
                objRegKey.DeleteSubKeyTree(strSub)
                blnRet = True
            Catch ex As Exception
                If blnShowError Then
                    MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
                End If
            End Try
            objRegKey.Close()

        Catch ex As Exception
            If blnShowError Then
                MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
            End If
        End Try

        Return blnRet

    End Function

    'レジストリ削除(<レジストリ>Software\ZenvaVex\)
    Public Function gfnc_blnDelRegistryValue(ByVal strSubKey As String, _
                                                  ByVal strKey As String, _
                                               Optional ByVal blnShowError As Boolean = False) As Boolean
        Dim blnRet As Boolean = False
        Try
            Dim objRegKey As Microsoft.Win32.RegistryKey
            ' Unlike the other methods, the trailing backslash is stripped from the full path. An
            ' empty strSubKey therefore targets "Software\ZenvaVex" itself.
            objRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(mfnc_strAddReverseSolidus("Software\ZenvaVex\" & strSubKey, False), True)
            Try
                ' False tells DeleteValue not to throw when the value name does not exist.
                objRegKey.DeleteValue(strKey, False)
            Catch ex As Exception
                If blnShowError Then
                    MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
                End If
            End Try
            objRegKey.Close()
            ' Set once Close has returned, after the inner Try has absorbed any DeleteValue error.
            blnRet = True

        Catch ex As Exception
            If blnShowError Then
                MsgBox(ex.ToString.Trim, MsgBoxStyle.Critical, mcst_strProgramName)
            End If
        End Try

        Return blnRet
    End Function

    ''' <summary>
    ''' Every call in this class passes blnAdd = False, so only the trailing-backslash removal
    ''' branch is used here.
    ''' </summary>
    Private Function mfnc_strAddReverseSolidus(ByVal strValue As String, ByVal blnAdd As Boolean) As String
        '末尾の"\"を付加または取り除く
        Dim strReturn As String
        strReturn = strValue

        ' An empty string is returned unchanged; Mid would otherwise be asked for position 0.
        If strReturn.Length > 0 Then
            If blnAdd = True Then

                If Mid(strValue, strValue.Length, 1) <> "\" Then
                    strReturn = strValue + "\"
                End If

            Else

                If Mid(strValue, strValue.Length, 1) = "\" Then
                    ' Mid is 1-based. Only one trailing backslash is removed: "A\\" becomes "A\".
                    strReturn = Mid(strValue, 1, strValue.Length - 1)
                End If
            End If

        End If

        mfnc_strAddReverseSolidus = strReturn

    End Function

End Class
