' Reads and writes settings either in the registry or, when no registry key name is set, in an INI
' file through the kernel32 profile API. Initialize stores the application name, and
' SetRegistryKey copies it into the profile name, so Initialize must be called first. The profile
' name is both the INI file name and the last segment of the registry path
' Software\<key>\<profile>. Each Get/Write call reopens that path through GetAppRegistryKey and
' GetSectionKey and closes its keys before returning. GetAppRegistryKey only opens existing keys,
' so CreateSubKey must build the path first, or registry calls return their default or False.
Option Explicit On
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Friend Class CRegistry

    Private Const ERROR_SUCCESS As Short = 0

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As UInteger, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As UInteger


    Private Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As UInteger

    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer

    ''' <summary>
    ''' Zero selects HKEY_CURRENT_USER, opened writable; any other value selects HKEY_LOCAL_MACHINE,
    ''' opened read-only.
    ''' </summary>
    Private m_nRootClass As Short
    Private m_pszAppName As String
    ''' <summary>
    ''' An empty value sends every Get/Write method down its INI branch instead of the registry one.
    ''' </summary>
    Private m_pszRegistryKey As String
    Private m_pszProfileName As String
    Private Const SOFTWARE As String = "Software"

    Public Sub Initialize(ByVal lpszAppName As String)
        m_pszAppName = lpszAppName
    End Sub

    ''' <summary>
    ''' In registry mode nDefault is returned when the section key cannot be obtained or the entry
    ''' is absent; in INI mode GetPrivateProfileInt applies nDefault itself.
    ''' </summary>
    Public Function GetProfileInt(ByVal lpszSection As String, ByVal lpszEntry As String, ByVal nDefault As Integer) As Short
        Dim strType As Integer
        Dim strData As Integer
        Dim hSecKey As RegistryKey

        If m_pszRegistryKey <> "" Then
            hSecKey = GetSectionKey(lpszSection)
            If (hSecKey Is Nothing) Then
                GetProfileInt = CShort(nDefault)
            Else
                strType = 4 ' REG_DWORD

                ' CInt also converts a numeric string value such as "12"; a non-numeric string
                ' throws InvalidCastException.
                strData = CInt(hSecKey.GetValue(lpszEntry, nDefault))
                hSecKey.Close()
                ' CShort throws OverflowException for stored values outside -32768 to 32767, for
                ' example a DWORD of 40000.
                GetProfileInt = CShort(strData)
            End If
        Else
            GetProfileInt = CShort(GetPrivateProfileInt(lpszSection, lpszEntry, nDefault, m_pszProfileName))
        End If
    End Function

    Public Function WriteProfileInt(ByVal lpszSection As String, ByVal lpszEntry As String, ByVal nValue As Integer) As Boolean
        Dim pszTemp As String
        Dim hSecKey As RegistryKey
        Dim ret As Integer

        If (m_pszRegistryKey <> "") Then
            hSecKey = GetSectionKey(lpszSection)
            If (hSecKey Is Nothing) Then
                WriteProfileInt = False
            Else
                hSecKey.SetValue(lpszEntry, nValue, RegistryValueKind.DWord)
                hSecKey.Close()
                WriteProfileInt = True
            End If
        Else
            ' The INI file keeps integers as text, so 42 is written as "42";
            ' WritePrivateProfileString returns zero on failure.
            pszTemp = nValue.ToString().Trim()

            ret = CInt(WritePrivateProfileString(lpszSection, lpszEntry, pszTemp, m_pszProfileName))

            WriteProfileInt = (Not (ret = 0))

        End If

    End Function

    ''' <summary>
    ''' In registry mode an empty entry deletes the whole section subkey, an empty value deletes
    ''' only that entry, and anything else is stored as REG_SZ; Nothing compares equal to "" here,
    ''' so it triggers the same deletions.
    ''' </summary>
    Public Function WriteProfileString(ByVal lpszSection As String, ByVal lpszEntry As String, ByVal lpszValue As String) As Boolean
        Dim hAppKey As RegistryKey
        Dim hSecKey As RegistryKey
        Dim ret As Integer

        If m_pszRegistryKey <> "" Then
            If lpszEntry = "" Then
                hAppKey = GetAppRegistryKey(False)
                If hAppKey Is Nothing Then
                    WriteProfileString = False
                    Exit Function
                End If
                ' DeleteSubKey throws if the section is absent or has subkeys of its own; the key is
                ' closed either way.
                Try
                    hAppKey.DeleteSubKey(lpszSection)
                Finally
                    hAppKey.Close()
                End Try
            ElseIf lpszValue = "" Then
                hSecKey = GetSectionKey(lpszSection)
                If hSecKey Is Nothing Then
                    WriteProfileString = False
                    Exit Function
                End If
                ' Checking first avoids the ArgumentException DeleteValue raises for a value that
                ' does not exist.
                If hSecKey.GetValue(lpszEntry) IsNot Nothing Then
                    hSecKey.DeleteValue(lpszEntry)
                End If
                hSecKey.Close()
            Else
                hSecKey = GetSectionKey(lpszSection)
                If (hSecKey Is Nothing) Then
                    WriteProfileString = False
                    Exit Function
                End If
                hSecKey.SetValue(lpszEntry, lpszValue, RegistryValueKind.String)
                hSecKey.Close()
            End If
            WriteProfileString = True
        Else
            ret = CInt(WritePrivateProfileString(lpszSection, lpszEntry, lpszValue, m_pszProfileName))
            WriteProfileString = (Not (ret = 0))
        End If
    End Function

    ''' <summary>
    ''' Under HKCU the section is created with write access if missing; under HKLM it is only opened
    ''' read-only and comes back Nothing when absent. The caller must close the returned key.
    ''' </summary>
    Private Function GetSectionKey(ByVal lpszSection As String) As RegistryKey
        Dim hSecKey As RegistryKey = Nothing
        Dim hAppKey As RegistryKey

        hAppKey = GetAppRegistryKey(False)
        If (hAppKey Is Nothing) Then
            GetSectionKey = Nothing
            Return GetSectionKey

        End If
        If m_nRootClass = 0 Then
            hSecKey = hAppKey.CreateSubKey(lpszSection, RegistryKeyPermissionCheck.ReadWriteSubTree)

        Else
            hSecKey = hAppKey.OpenSubKey(lpszSection)
        End If
        hAppKey.Close()
        GetSectionKey = hSecKey

    End Function

    Public Function GetProfileString(ByVal lpszSection As String, ByVal lpszEntry As String, ByVal lpszDefault As String) As String
        Dim nCnt As Integer
        Dim hSecKey As RegistryKey
        Dim strValue As String
        Dim pszDefault As String
        GetProfileString = lpszDefault
        If (m_pszRegistryKey <> "") Then
            hSecKey = GetSectionKey(lpszSection)
            If (hSecKey Is Nothing) Then
                GetProfileString = lpszDefault
            Else
                ' DirectCast throws InvalidCastException if the entry is not a string, for example
                ' a DWORD written by WriteProfileInt; the key is closed either way.
                Try
                    strValue = DirectCast(hSecKey.GetValue(lpszEntry), String)
                Finally
                    hSecKey.Close()
                End Try
                ' A missing entry returns the default as given, while a stored value is passed
                ' through mdlTools.TrimEx.
                If (strValue Is Nothing) Then
                    GetProfileString = lpszDefault
                    Return GetProfileString

                Else
                    GetProfileString = mdlTools.TrimEx(strValue)
                    Return GetProfileString
                End If
            End If
        Else
            ' Passing Nothing as the default makes GetPrivateProfileString copy an empty string
            ' when the entry is missing.
            If lpszDefault = "" Then
                lpszDefault = Nothing
            End If
            pszDefault = New String(vbNullChar, 4096)
            Dim pRet2 As New System.Text.StringBuilder(4096)
            ' Values longer than the 4096-character buffer are truncated by the API.
            nCnt = CInt(GetPrivateProfileString(lpszSection, lpszEntry, lpszDefault, pRet2, CUInt(pRet2.Capacity), m_pszProfileName))
            GetProfileString = mdlTools.TrimEx(pRet2.ToString())
            Return GetProfileString
        End If
    End Function

    Public Function GetAppRegistryKey(Optional ByRef bCreate As Boolean = False) As RegistryKey
        Dim hSubKey As RegistryKey = Nothing
        Dim hAppKey As RegistryKey = Nothing
        Dim hAppNameKey As RegistryKey = Nothing
        Dim strKey As String
        Dim sam As Boolean

        ' sam is the writable flag handed to OpenSubKey below.
        If m_nRootClass = 0 Then
            sam = True
        Else
            sam = False
        End If

        ' For example, registry key "MyKey" and profile "Printer" give Software\MyKey\Printer.
        strKey = "Software\" & m_pszRegistryKey & "\" & m_pszProfileName

        If m_nRootClass = 0 Then
            ' OpenSubKey returns Nothing when the path does not exist; nothing is created here.
            hAppKey = Registry.CurrentUser.OpenSubKey(strKey, sam)

        Else
            hAppKey = Registry.LocalMachine.OpenSubKey(strKey, sam)
        End If

        GetAppRegistryKey = hAppKey
    End Function

    ''' <summary>
    ''' The profile name comes from the application name stored by Initialize; if Initialize has not
    ''' run, it stays Nothing.
    ''' </summary>
    Public Sub SetRegistryKey(ByVal nRoot As Short, ByVal lpszRegistryKey As String)
        m_nRootClass = nRoot
        m_pszRegistryKey = lpszRegistryKey
        m_pszProfileName = m_pszAppName

    End Sub

    Public Sub CreateSubKey()
        Dim key1, newKey2, newKey3 As RegistryKey

        ' Only the current-user hive is built; under HKLM the path must already exist.
        If m_nRootClass <> 0 Then Return

        ' Each level is created if missing and closed after its child, innermost first.
        key1 = Registry.CurrentUser.OpenSubKey(SOFTWARE, True)
        If key1 IsNot Nothing Then
            newKey2 = key1.CreateSubKey(m_pszRegistryKey)
            If newKey2 IsNot Nothing Then
                newKey3 = newKey2.CreateSubKey(m_pszProfileName)
                If newKey3 IsNot Nothing Then
                    newKey3.Close()
                End If
                newKey2.Close()
            End If

            key1.Close()
        End If
    End Sub


End Class
