Module NativeMethods
    ''' <summary>
    ''' OpenProcess must request this right, or DuplicateHandle fails when handles are copied from
    ''' that process.
    ''' </summary>
    Public Const PROCESS_DUP_HANDLE As UInt32 = &H40
    ''' <summary>
    ''' Closes the handle inside the source process even when the duplicate fails, so a stuck
    ''' resource is released.
    ''' </summary>
    Public Const DUPLICATE_CLOSE_SOURCE As UInt32 = &H1
    Public Const DUPLICATE_SAME_ACCESS As UInt32 = &H2

    <System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="CloseHandle", SetLastError:=True)>
    Public Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="DuplicateHandle", SetLastError:=True)>
    Public Function DuplicateHandle(
           ByVal hSourceProcessHandle As IntPtr,
           ByVal hSourceHandle As IntPtr,
           ByVal hTargetProcessHandle As IntPtr,
           ByRef lpTargetHandle As IntPtr,
           ByVal dwDesiredAccess As UInt32,
           ByVal bInheritHandle As Boolean,
           ByVal dwOptions As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Returns IntPtr.Zero on failure; any other handle must later go to CloseHandle.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="OpenProcess", SetLastError:=True)>
    Public Function OpenProcess(ByVal dwDesiredAccess As UInt32, ByVal bInheritHandle As Boolean, ByVal dwProcessId As Integer) As IntPtr
    End Function
End Module
