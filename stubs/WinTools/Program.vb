' Stand-in for the Windows tools that Wine 8 lacks or leaves silent: sfc, dism, powercfg,
' chkntfs, gpupdate and wmic. One program, copied into the Wine prefix's system32 once under each
' tool's name, acts by the name it was started under. It changes nothing on the machine: it prints
' what the real tool prints for the arguments it was given and exits with the real tool's code.

Module Program
    Private output As Stream = Console.OpenStandardOutput()
    Private encoding As Encoding = Encoding.ASCII

    Private Sub Say(line As String)
        Dim bytes() As Byte = encoding.GetBytes(line & vbCrLf)
        output.Write(bytes, 0, bytes.Length)
        output.Flush()
    End Sub

    ''' <summary>
    ''' Progress lines in the real tools' forms, a few per second, from 0 to 100.
    ''' </summary>
    Private Sub Progress(lineFor As Func(Of Integer, String))
        For percent As Integer = 0 To 100 Step 10
            Threading.Thread.Sleep(150)
            Say(lineFor(percent))
        Next
    End Sub

    Private Function Has(args() As String, word As String) As Boolean
        Return args.Any(Function(a) a.Equals(word, StringComparison.OrdinalIgnoreCase))
    End Function

    Function Main(args() As String) As Integer
        Dim tool As String = Path.GetFileNameWithoutExtension(Environment.ProcessPath).ToLowerInvariant()
        Dim given As String = String.Join(" ", args)
        Select Case tool
            Case "sfc"
                encoding = Encoding.Unicode
                ' The real sfc /scannow requires an elevated console and checks and repairs
                ' protected system files; this stub checks no rights, repairs nothing and always
                ' reports no violations.
                If Not Has(args, "/scannow") Then
                    Say("Usage: SFC [/SCANNOW] [/VERIFYONLY]")
                    Return 1
                End If
                Say("Beginning system scan.  This process will take some time.")
                Say("")
                Say("Beginning verification phase of system scan.")
                Say("(stand-in: no system file is checked or replaced)")
                Progress(Function(p) $"Verification {p}% complete.")
                Say("")
                Say("Windows Resource Protection did not find any integrity violations.")
            Case "dism"
                Say("Deployment Image Servicing and Management tool")
                Say("Version: 10.0.10240.16384")
                Say("")
                Say("Image Version: 10.0.10240.16384")
                Say("(stand-in: the image is not changed; given: " & given & ")")
                Say("")
                ' The real DISM needs an elevated prompt and repairs the component store; this
                ' stub checks no elevation, only these three switches, and repairs nothing.
                If Not (Has(args, "/online") AndAlso Has(args, "/cleanup-image") AndAlso Has(args, "/restorehealth")) Then
                    Say("Error: 87")
                    Say("The option is unknown.")
                    Return 87
                End If
                Progress(Function(p) "[" & New String("="c, p \ 4).PadRight(25) & $"{p}.0%" & New String(" "c, 25) & "]")
                Say("The restore operation completed successfully.")
                Say("The operation completed successfully.")
            Case "powercfg"
                ' The real powercfg /h off needs elevation and deletes hiberfil.sys; this stub
                ' checks no rights and changes no file.
                If Has(args, "/h") AndAlso (Has(args, "off") OrElse Has(args, "on")) Then
                    Say("Hibernation turned " & args.Last().ToLowerInvariant() & " (stand-in: nothing changed).")
                Else
                    Say("Invalid Parameters -- try ""/?"" for help")
                    Return 1
                End If
            Case "chkntfs"
                If Has(args, "/c") AndAlso args.Length > 1 Then
                    Say("The type of the file system is NTFS.")
                    Say(args.Last().ToUpperInvariant() & " will be checked at the next restart (stand-in: nothing scheduled).")
                Else
                    Say("Specifies that a volume will be checked at the next restart: CHKNTFS /C volume: [...]")
                    Return 1
                End If
            Case "gpupdate"
                Say("Updating policy...")
                Say("")
                Say("Computer Policy update has completed successfully.")
                Say("User Policy update has completed successfully.")
            Case "wmic"
                Dim target As String = args.FirstOrDefault(Function(a) a.StartsWith("name=", StringComparison.OrdinalIgnoreCase))
                If Has(args, "delete") Then
                    Say($"Deleting instance \\{Environment.MachineName}\ROOT\CIMV2:Win32_{args(0)}.{target}")
                    Say("Instance deletion successful (stand-in: nothing deleted).")
                ElseIf Has(args, "set") Then
                    Say($"Updating property(s) of '\\{Environment.MachineName}\ROOT\CIMV2:Win32_{args(0)}.{target}'")
                    Say("Property(s) update successful (stand-in: " & args.Last() & " not stored).")
                Else
                    Say("Invalid Verb Switch.")
                    Return 44210
                End If
            Case Else
                Say("wintools: started as '" & tool & "', which it does not stand in for.")
                Return 1
        End Select
        Return 0
    End Function
End Module
