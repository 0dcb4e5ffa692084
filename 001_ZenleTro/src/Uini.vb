''' <summary>
''' Wraps the Windows profile API so the program can read, write and delete INI entries, either in a
''' named file or in the system's default profile. Reads hand the API a 1024-character buffer and
''' cut it at the count the API returns. The shorter INIRead overloads pass Nothing for key or
''' section, which makes the API list names instead of a value. Writes ignore the API's result, so a
''' failed write gives no sign.
''' </summary>
Public Module UIni

  ' Inputs go as LPWStr, as the W functions take them: left to a Declare's default (VBByRefStr), Mono
  ' fails on Nothing (key and section lists, deletes) and on text with accents.
  Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" _
    (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpApplicationName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpKeyName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpString As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpFileName As String) As Integer

  ''' <summary>
  ''' The returned string has no LPWStr attribute so that the API can fill the caller's buffer;
  ''' nSize is that buffer's length in characters.
  ''' </summary>
  Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" _
    (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpApplicationName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpKeyName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpFileName As String) As Integer

  Private Declare Unicode Function WriteProfileString Lib "kernel32" Alias "WriteProfileStringW" _
    (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpApplicationName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpKeyName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpString As String) As Integer

  Private Declare Unicode Function GetProfileString Lib "kernel32" Alias "GetProfileStringW" _
    (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpApplicationName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpKeyName As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer) As Integer

  Public Function INIRead(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As String) As String

    ' The buffer caps any result at 1024 characters, and the API truncates longer values rather
    ' than failing.
    Dim rString As String = Space$(1024)
    Dim nCharCopied As Integer

    nCharCopied = GetPrivateProfileString(SectionName, KeyName, DefaultValue, rString, rString.Length, INIPath)

    ' A missing key makes the API copy the default, so zero comes back only when nothing, not even
    ' the default, was copied. The unused spaces of the buffer are dropped.
    If nCharCopied > 0 Then
      INIRead = rString.Substring(0, nCharCopied)
    Else
      INIRead = ""
    End If

  End Function

  ''' <summary>
  ''' Uses the same buffer handling as INIRead, but reads the system profile instead of a named
  ''' file.
  ''' </summary>
  Public Function WinINIRead(ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As String) As String

    Dim rString As String = Space$(1024)
    Dim nCharCopied As Integer

    nCharCopied = GetProfileString(SectionName, KeyName, DefaultValue, rString, rString.Length)

    If nCharCopied > 0 Then
      WinINIRead = rString.Substring(0, nCharCopied)
    Else
      WinINIRead = ""
    End If

  End Function

  Public Sub WinINIWrite(ByVal SectionName As String, ByVal KeyName As String, ByVal TheValue As String)

    WriteProfileString(SectionName, KeyName, TheValue)

  End Sub

  Public Function INIRead(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String) As String

    INIRead = INIRead(INIPath, SectionName, KeyName, "")

  End Function

  ''' <summary>
  ''' With a Nothing key, the API returns every key name in the section, each ended by a null
  ''' character, so callers must split the result on Chr(0).
  ''' </summary>
  Public Function INIRead(ByVal INIPath As String, ByVal SectionName As String) As String

    INIRead = INIRead(INIPath, SectionName, Nothing, "")

  End Function

  ''' <summary>
  ''' With a Nothing section, the result lists all section names in the file, null-separated and
  ''' limited by the same 1024-character buffer.
  ''' </summary>
  Public Function INIRead(ByVal INIPath As String) As String

    INIRead = INIRead(INIPath, Nothing, Nothing, "")

  End Function

  Public Sub INIWrite(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String, ByVal TheValue As String)

    WritePrivateProfileString(SectionName, KeyName, TheValue, INIPath)

  End Sub

  ''' <summary>
  ''' Passing Nothing as the value removes this key from the section.
  ''' </summary>
  Public Sub INIDelete(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String)

    WritePrivateProfileString(SectionName, KeyName, Nothing, INIPath)

  End Sub

  ''' <summary>
  ''' Passing Nothing as the key removes the whole section with all its keys.
  ''' </summary>
  Public Sub INIDelete(ByVal INIPath As String, ByVal SectionName As String)

    WritePrivateProfileString(SectionName, Nothing, Nothing, INIPath)

  End Sub

End Module
