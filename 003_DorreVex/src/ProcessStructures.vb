''' <summary>
''' Managed copies of the Win32 PROCESS_INFORMATION, SECURITY_ATTRIBUTES and STARTUPINFO records for
''' creating a process through platform invoke. Field order and widths mirror the native layout,
''' which Visual Basic structures keep by default.
''' </summary>
Public Structure PROCESS_INFORMATION
    Public hProcess As IntPtr
    Public hThread As IntPtr
    Public dwProcessID As UInteger
    Public dwThreadID As UInteger
End Structure

Public Structure SECURITY_ATTRIBUTES
    ''' <summary>
    ''' Set this to the structure's byte size before passing it to Win32.
    ''' </summary>
    Public nLength As Integer
    Public lpSecurityDescriptor As IntPtr
    Public bInheritHandle As Boolean
End Structure

Public Structure STARTUPINFO
    ''' <summary>
    ''' Likewise holds the byte size of this structure and must be filled in before use.
    ''' </summary>
    Public cb As UInteger
    Public lpReserved As String
    Public lpDesktop As String
    Public lpTitle As String
    Public dwX As UInteger
    Public dwY As UInteger
    Public dwXSize As UInteger
    Public dwYSize As UInteger
    Public dwXCountChars As UInteger
    Public dwYCountChars As UInteger
    Public dwFillAttribute As UInteger
    Public dwFlags As UInteger
    Public wShowWindow As Short
    Public cbReserved2 As Short
    Public lpReserved2 As IntPtr
    Public hStdInput As IntPtr
    Public hStdOutput As IntPtr
    Public hStdError As IntPtr
End Structure
