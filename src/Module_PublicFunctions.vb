''' <summary>
''' Machine values read through WMI, text helpers and the licence checks that the splash uses.
''' </summary>
Module Module_PublicFunctions
    ''' <summary>
    ''' Returns the first value of one WMI property, or "None" when WMI gives none or fails (the
    ''' splash removes the motherboard serial number from the licence values with Replace, which
    ''' refuses an empty text; "None" is what Wine's WMI reports for a missing serial number). A
    ''' throw here would stop the whole program: these run in PublicVariables' type initializer.
    ''' The query runs on a thread of its own in the multithreaded apartment: made from the
    ''' window's thread, a failed query (Wine has no .NET Framework, whose native part
    ''' System.Management needs) leaves the program hanging.
    ''' </summary>
    Private Function WmiValue(wmiClass As String, wmiProperty As String) As String
        Dim value As String = "None"
        Dim worker As New Threading.Thread(Sub()
                                               Try
                                                   Using searcher As New ManagementObjectSearcher(New SelectQuery(wmiClass, Nothing, New String() {wmiProperty}))
                                                       For Each item As ManagementBaseObject In searcher.Get()
                                                           Dim found As String = If(item(wmiProperty)?.ToString().Trim(), "")
                                                           If found <> "" Then value = found
                                                           Exit For
                                                       Next
                                                   End Using
                                               Catch ex As Exception
                                               End Try
                                           End Sub)
        worker.SetApartmentState(Threading.ApartmentState.MTA)
        worker.Start()
        worker.Join()
        Return value
    End Function

    Public Function CpuId() As String
        Return WmiValue("Win32_Processor", "ProcessorId")
    End Function

    Public Function GetMotherBoardID() As String
        Return WmiValue("Win32_BaseBoard", "SerialNumber")
    End Function

    Public Function GetMotherBoardManufacturer() As String
        Return WmiValue("Win32_BaseBoard", "Manufacturer")
    End Function

    ''' <summary>
    ''' The first n characters of the text, or the whole text when it is shorter.
    ''' </summary>
    Public Function LeftString(text As String, n As Integer) As String
        If text Is Nothing Then Return ""
        Return If(text.Length <= n, text, text.Substring(0, n))
    End Function

    ''' <summary>
    ''' The shift of the inner layer of the stored licence values.
    ''' </summary>
    Public Function varChangeX() As Integer
        Return 23
    End Function

    ''' <summary>
    ''' The shift of the outer layer, which also wraps the motherboard serial number.
    ''' </summary>
    Public Function varChangeY() As Integer
        Return 41
    End Function

    ''' <summary>
    ''' Shifts every character code back by change, wrapping within 0 to 255.
    ''' </summary>
    Public Function DecRegKey(text As String, change As Integer) As String
        Dim decoded As New System.Text.StringBuilder(text.Length)
        For Each c As Char In text
            decoded.Append(ChrW(((AscW(c) - change) Mod 256 + 256) Mod 256))
        Next
        Return decoded.ToString()
    End Function

    ''' <summary>
    ''' True only when both keys are equal and are the code that the licence name gives on this
    ''' machine, a hash of the name with the CPU and motherboard identifiers.
    ''' </summary>
    Public Function TestKey(name As String, key As String, machineKey As String) As Boolean
        If String.IsNullOrEmpty(name) OrElse key <> machineKey Then Return False
        Dim hash() As Byte = SHA256.HashData(System.Text.Encoding.UTF8.GetBytes(name & "|" & varCpuId & "|" & varMotherboardId))
        Return String.Equals(key, Convert.ToHexString(hash), StringComparison.OrdinalIgnoreCase)
    End Function
End Module
