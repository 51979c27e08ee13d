''' <summary>
''' Finds the processes that hold a file open, through the Windows Restart Manager.
''' </summary>
Module FileUtil
    ''' <summary>
    ''' RmGetList gives this code when the array passed is too small for the processes found; the
    ''' first call passes none, so any holder at all leads here.
    ''' </summary>
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const CCH_RM_SESSION_KEY As Integer = 32

    <StructLayout(LayoutKind.Sequential)>
    Private Structure RM_UNIQUE_PROCESS
        Public dwProcessId As Integer
        Public ProcessStartTime As ComTypes.FILETIME
    End Structure

    ''' <summary>
    ''' Matches the native RM_PROCESS_INFO: with Unicode the names are inline arrays of 256 and 64
    ''' two-byte characters, giving each element a fixed size so RmGetList can fill the array in
    ''' place.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure RM_PROCESS_INFO
        Public Process As RM_UNIQUE_PROCESS
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public strAppName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public strServiceShortName As String
        Public ApplicationType As Integer
        Public AppStatus As UInteger
        Public TSSessionId As UInteger
        <MarshalAs(UnmanagedType.Bool)> Public bRestartable As Boolean
    End Structure

    <DllImport("rstrtmgr.dll", CharSet:=CharSet.Unicode)>
    Private Function RmStartSession(ByRef pSessionHandle As UInteger, dwSessionFlags As Integer, strSessionKey As System.Text.StringBuilder) As Integer
    End Function

    <DllImport("rstrtmgr.dll")>
    Private Function RmEndSession(pSessionHandle As UInteger) As Integer
    End Function

    <DllImport("rstrtmgr.dll", CharSet:=CharSet.Unicode)>
    Private Function RmRegisterResources(pSessionHandle As UInteger, nFiles As UInteger, rgsFilenames() As String, nApplications As UInteger, rgApplications() As RM_UNIQUE_PROCESS, nServices As UInteger, rgsServiceNames() As String) As Integer
    End Function

    <DllImport("rstrtmgr.dll")>
    Private Function RmGetList(dwSessionHandle As UInteger, ByRef pnProcInfoNeeded As UInteger, ByRef pnProcInfo As UInteger, <[In], Out> rgAffectedApps() As RM_PROCESS_INFO, ByRef lpdwRebootReasons As UInteger) As Integer
    End Function

    ''' <summary>
    ''' The processes that hold the file open; a process that has ended meanwhile is left out.
    ''' </summary>
    Public Function WhoIsLocking(path As String) As List(Of Process)
        Dim session As UInteger
        ' The handle comes back through session; a failure throws before the Try, since there is
        ' then no session to end.
        Dim result As Integer = RmStartSession(session, 0, New System.Text.StringBuilder(CCH_RM_SESSION_KEY + 1))
        If result <> 0 Then Throw New ComponentModel.Win32Exception(result)
        Dim lockers As New List(Of Process)
        Try
            result = RmRegisterResources(session, 1, New String() {path}, 0, Nothing, 0, Nothing)
            If result <> 0 Then Throw New ComponentModel.Win32Exception(result)
            Dim needed, count, reasons As UInteger
            ' Asks for the count only: with no holder it returns 0 and needed stays 0, so the list
            ' comes back empty.
            result = RmGetList(session, needed, count, Nothing, reasons)
            If result = ERROR_MORE_DATA Then
                ' Sized from the first answer: needed = 3 gives indices 0 to 2.
                Dim infos(CInt(needed) - 1) As RM_PROCESS_INFO
                ' count goes in as the array's capacity and comes back as the number of entries
                ' filled, which bounds the loop below.
                count = needed
                result = RmGetList(session, needed, count, infos, reasons)
                If result <> 0 Then Throw New ComponentModel.Win32Exception(result)
                For i As Integer = 0 To CInt(count) - 1
                    Try
                        lockers.Add(Process.GetProcessById(infos(i).Process.dwProcessId))
                    Catch ex As ArgumentException
                    End Try
                Next
            ElseIf result <> 0 Then
                Throw New ComponentModel.Win32Exception(result)
            End If
        Finally
            ' Ends the session on every path after a successful start, thrown errors included.
            RmEndSession(session)
        End Try
        Return lockers
    End Function
End Module
