' Part of the Windows replacement, not of the program: a .NET startup hook that stubs/wine-run.sh
' loads into every .NET program it runs under Wine 8.
'
' Wine 8 keeps a list of exception frames in the thread's TEB for its own code. It pushes one
' around each call of a language handler, and pops it when the handler returns. The .NET runtime's
' handler does not return when it has found the catch: it resumes at the catch itself. The frame
' stays on the list although its stack is gone, and the next exception on that thread calls
' whatever now lies there (an access violation, a stack overflow or a hang). Windows keeps no such
' list on x64.
'
' The hook adds a vectored exception handler, which runs first for every exception. It removes
' the frames below the stack pointer of the exception, as Wine itself does when it restores a
' context; if what is left is not a list of frames on this stack, with handlers outside it, it
' empties the list. It hands every exception on to the other handlers unchanged. The handler is
' these x64 instructions (rcx holds the EXCEPTION_POINTERS):
'
'         mov  rax, [rcx+8]         ; the CONTEXT
'         mov  rdx, [rax+0x98]      ; its Rsp
'         mov  r8, gs:[0x30]        ; the TEB
'         mov  r9, [r8+8]           ; StackBase
'         mov  r10, [r8+0x10]       ; StackLimit
'         lea  r11, [r9-0x10]       ; the highest place for a frame
'         mov  rax, [r8]            ; ExceptionList
' below:  cmp  rax, rdx             ; frames below Rsp are removed
'         jae  check
'         cmp  rax, r10
'         jb   empty
'         test al, 7
'         jnz  empty
'         mov  rax, [rax]
'         mov  [r8], rax
'         jmp  below
' check:  cmp  rax, -1              ; the end of the list
'         je   done
'         cmp  rax, r11
'         ja   empty
'         test al, 7
'         jnz  empty
'         mov  rcx, [rax+8]         ; the frame's handler: not 0 and not on the stack
'         test rcx, rcx
'         jz   empty
'         cmp  rcx, r10
'         jb   next
'         cmp  rcx, r9
'         jb   empty
' next:   mov  rcx, [rax]           ; the next frame lies higher on the stack
'         cmp  rcx, rax
'         jbe  empty
'         mov  rax, rcx
'         jmp  check
' empty:  mov  qword [r8], -1
' done:   xor  eax, eax             ; EXCEPTION_CONTINUE_SEARCH
'         ret
Public Class StartupHook
    <DllImport("kernel32.dll")> Private Shared Function VirtualAlloc(address As IntPtr, size As UIntPtr, allocationType As Integer, protect As Integer) As IntPtr
    End Function
    <DllImport("kernel32.dll")> Private Shared Function AddVectoredExceptionHandler(first As UInteger, handler As IntPtr) As IntPtr
    End Function

    Private Const MEM_COMMIT_RESERVE As Integer = &H3000, PAGE_EXECUTE_READWRITE As Integer = &H40

    Public Shared Sub Initialize()
        Dim code As Byte() = {&H48, &H8B, &H41, &H8, &H48, &H8B, &H90, &H98, &H0, &H0, &H0, &H65, &H4C, &H8B, &H4, &H25, &H30, &H0, &H0, &H0,
                              &H4D, &H8B, &H48, &H8, &H4D, &H8B, &H50, &H10, &H4D, &H8D, &H59, &HF0, &H49, &H8B, &H0, &H48, &H39, &HD0, &H73, &H11,
                              &H4C, &H39, &HD0, &H72, &H3B, &HA8, &H7, &H75, &H37, &H48, &H8B, &H0, &H49, &H89, &H0, &HEB, &HEA, &H48, &H83, &HF8,
                              &HFF, &H74, &H30, &H4C, &H39, &HD8, &H77, &H24, &HA8, &H7, &H75, &H20, &H48, &H8B, &H48, &H8, &H48, &H85, &HC9, &H74,
                              &H17, &H4C, &H39, &HD1, &H72, &H5, &H4C, &H39, &HC9, &H72, &HD, &H48, &H8B, &H8, &H48, &H39, &HC1, &H76, &H5, &H48,
                              &H89, &HC8, &HEB, &HD1, &H49, &HC7, &H0, &HFF, &HFF, &HFF, &HFF, &H31, &HC0, &HC3}
        Dim handler As IntPtr = VirtualAlloc(IntPtr.Zero, New UIntPtr(CUInt(code.Length)), MEM_COMMIT_RESERVE, PAGE_EXECUTE_READWRITE)
        Marshal.Copy(code, 0, handler, code.Length)
        AddVectoredExceptionHandler(1, handler)
    End Sub
End Class
