Option Explicit On

''' <summary>
''' Wraps the coredll registry calls. Keys are reopened and closed on every call, and every public
''' member ignores the Win32 result codes.
''' </summary>
Public Class RegistryAccess
    'create registry key function from coredll.dll
    Private Declare Function RegCreateKeyEx Lib "Coredll" Alias "RegCreateKeyExW" _
        (ByVal hkey As Integer, _
         ByVal lpSubKey As String, _
         ByVal Reserved As Integer, _
         ByVal lpClass As String, _
         ByVal dwOptions As Integer, _
         ByVal samDesired As Integer, _
         ByVal lpSecurityAttributes As Integer, _
         ByRef phkResult As Integer, _
         ByRef lpdwDisposition As Integer) As Integer

    'Delete a registry key from Registry database
    Private Declare Function RegDeleteKey Lib "Coredll" Alias "RegDeleteKeyW" _
        (ByVal hkey As Integer, _
         ByVal lpSubKey As String) As Integer

    'Open an existing regirsty key
    Private Declare Function RegOpenKeyEx Lib "Coredll" Alias "RegOpenKeyExW" _
        (ByVal hkey As Integer, _
         ByVal lpSubKey As String, _
         ByVal ulOptions As Integer, _
         ByVal samDesired As Integer, _
         ByRef phkResult As Integer) As Integer

    ''' <summary>
    ''' No Alias is needed because RegCloseKey has no text parameters, so there is no separate W
    ''' entry point.
    ''' </summary>
    Private Declare Function RegCloseKey Lib "Coredll" _
       (ByVal hkey As Integer) As Integer

    'Query a string registry value
    Private Declare Function RegQueryValueEx Lib "Coredll" Alias "RegQueryValueExW" _
                (ByVal hkey As Integer, _
                ByVal lpValueName As String, _
                ByVal lpReserved As Integer, _
                ByRef lpType As Integer, _
                ByVal lpData As String, _
                ByRef lpcbData As Integer) As Integer

    'Query a non-string registry value
    Private Declare Function RegQueryValueExLong Lib "Coredll" Alias "RegQueryValueExW" _
                (ByVal hkey As Integer, _
                ByVal lpValueName As String, _
                ByVal lpReserved As Integer, _
                ByRef lpType As Integer, _
                ByRef lpData As Integer, _
                ByRef lpcbData As Integer) As Integer

    'Set a string type regsitry value
    Private Declare Function RegSetValueEx Lib "Coredll" Alias "RegSetValueExW" _
              (ByVal hkey As Integer, _
              ByVal lpValueName As String, _
              ByVal Reserved As Integer, _
              ByVal dwType As Integer, _
              ByVal lpValue As String, _
              ByVal cbData As Integer) As Integer

    'Set a non-string registry value
    Private Declare Function RegSetValueExLong Lib "Coredll" Alias "RegSetValueExW" _
              (ByVal hkey As Integer, _
              ByVal lpValueName As String, _
              ByVal Reserved As Integer, _
              ByVal dwType As Integer, _
              ByRef lpValue As Integer, _
              ByVal cbData As Integer) As Integer

    'Handles of Registry key
    Public Enum HKEYConstants
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_CURRENT_USER = &H80000001
    End Enum

    'Types for a registry value
    Public Enum RegValueType
        ''' <summary>
        ''' These numbers are the registry's own type codes and are passed straight to the API.
        ''' </summary>
        REG_SZ = 1          'Unicode nul terminated  string
        REG_BINARY = 3      'Binary value
        REG_DWORD = 4       'a 32 bit number
    End Enum

    'Values used for creating, opening or modifying registry performance
    Private Const KEY_ALL_ACCESS As Integer = &H3F
    Private Const REG_OPTION_NON_VOLATILE As Integer = 0

    ''' <summary>
    ''' RegCreateKeyEx also opens a key that already exists, and the handle is closed at once, so
    ''' this only makes sure the key path exists.
    ''' </summary>
    Private Sub CreateNewKey(ByVal lSection As Long, ByVal sNewKeyName As String)
        Dim hNewKey As Long
        Dim lResult As Long

        lResult = RegCreateKeyEx(CInt(lSection), sNewKeyName, 0, "", REG_OPTION_NON_VOLATILE, _
                        KEY_ALL_ACCESS, 0, hNewKey, lResult)
        RegCloseKey(CInt(hNewKey))

    End Sub

    ''' <summary>
    ''' Returns 0 on success and -1 for unsupported types. A missing value leaves the type at 0 and
    ''' also gives -1.
    ''' </summary>
    Private Function QueryValueEx(ByVal lhKey As Long, ByVal szValueName As String, ByRef vValue As String) As Long
        Dim cch As Integer
        Dim lrc As Long
        Dim lDataBufSize As Long
        Dim lValueType As Long

        'Determine the size and type of data to be read
        lrc = RegQueryValueEx(CInt(lhKey), szValueName, 0, lValueType, 0, lDataBufSize)

        Select Case lValueType
            Case RegValueType.REG_SZ, RegValueType.REG_BINARY
                Dim szBuffer As String
                ' The size is in bytes but the buffer is sized in characters, so it holds twice
                ' what was reported. For example, 8 bytes ("abc" plus its terminator) gives 8
                ' characters.
                szBuffer = New String(ControlChars.NullChar, CInt(lDataBufSize))
                '
                'Retrieve registry value
                lrc = RegQueryValueEx(CInt(lhKey), szValueName, 0, lValueType, szBuffer, lDataBufSize)
                '
                If (lrc = 0) Then
                    'Remove the NullChar character from the end of string.
                    cch = InStr(szBuffer, ControlChars.NullChar)
                    '
                    If (cch > 0) Then
                        ' Binary data is read as UTF-16 text, so it is cut at the first zero
                        ' character as well.
                        vValue = Left(szBuffer, cch - 1)
                    Else
                        vValue = szBuffer
                    End If
                Else
                    vValue = String.Empty
                End If
            Case RegValueType.REG_DWORD
                Dim lBuf As Long
                '
                lrc = RegQueryValueExLong(CInt(lhKey), szValueName, 0, lValueType, lBuf, lDataBufSize)
                '
                If (lrc = 0) Then
                    ' The value arrives through a signed Integer, so DWORDs of &H80000000 and
                    ' above come out as negative text.
                    vValue = CStr(lBuf)
                End If
            Case Else
                'other data types not supported
                lrc = -1
        End Select
        '
        QueryValueEx = lrc
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty string, when the value is missing or has an unsupported type.
    ''' </summary>
    Private Function QueryValue(ByVal lSection As Long, _
                            ByVal sKeyName As String, _
                             ByVal sValueName As String) As String
        Dim lrc As Long
        Dim sQueryValue As String
        Dim hSectionKey As Long
        '
        'Open the passed key path
        lrc = RegOpenKeyEx(CInt(lSection), sKeyName, 0, _
                                    KEY_ALL_ACCESS, hSectionKey)

        lrc = QueryValueEx(hSectionKey, sValueName, sQueryValue)
        '
        'Close the key path
        RegCloseKey(CInt(hSectionKey))
        QueryValue = sQueryValue
    End Function

    Private Function SetValueEx(ByVal hkey As Long, _
                ByVal sValueName As String, _
                ByVal lType As Long, _
                ByVal vValue As String) As Long

        Dim lValue As Long
        Dim sValue As String

        ' For any other type nothing is written and the result stays 0.
        Select Case lType
            'Values defined as string
            Case RegValueType.REG_SZ, RegValueType.REG_BINARY
                ' The length passed is the UTF-16 byte count including the terminator: "abc"
                ' becomes 4 characters, so 8 bytes.
                sValue = vValue & ControlChars.NullChar
                ' Find the length of the new value for the key
                SetValueEx = RegSetValueEx(CInt(hkey), sValueName, 0, CInt(lType), _
                            sValue, Len(sValue) * 2)
                'Values defined as DWORD
            Case RegValueType.REG_DWORD
                ' Text that is not numeric, or a number outside the Integer range, throws here.
                lValue = CLng(vValue)
                SetValueEx = RegSetValueExLong(CInt(hkey), sValueName, 0, CInt(lType), _
                                lValue, 4)
        End Select
    End Function

    Private Sub SetKeyValue(ByVal lSection As Long, _
                                ByVal sKeyName As String, _
                                ByVal sValueName As String, _
                                ByVal vValueSetting As String, _
                                ByVal lValueType As Long)

        Dim lRetVal As Long
        Dim hSectionKey As Long

        'Open the key path
        'Not use Access KEY_WRITE since Smartphone doesn't support this
        lRetVal = RegOpenKeyEx(CInt(lSection), sKeyName, 0, _
                                    KEY_ALL_ACCESS, hSectionKey)

        'Set key value
        lRetVal = SetValueEx(hSectionKey, sValueName, lValueType, vValueSetting)
        '
        'Close the key path
        RegCloseKey(CInt(hSectionKey))
    End Sub

    Public Function GetSetting(ByVal h As HKEYConstants, ByVal RegKey As String, _
                                   ByVal ValueName As String) As String

        'Return a setting from the Registry
        GetSetting = QueryValue(h, RegKey, ValueName)
    End Function

    ''' <summary>
    ''' The key is created first so that the RegOpenKeyEx in SetKeyValue finds it.
    ''' </summary>
    Public Sub SaveSetting(ByVal h As HKEYConstants, ByVal RegKey As String, _
                                ByVal ValueName As String, ByVal Value As String, ByVal rType As RegValueType)
        'Save a new Setting to the registry
        CreateNewKey(h, RegKey)
        SetKeyValue(h, RegKey, ValueName, Value, rType)
    End Sub

    Public Sub DeleteKey(ByVal h As HKEYConstants, ByVal RegKey As String)
        'delete a key from the registry
        RegDeleteKey(h, RegKey)
    End Sub

End Class
