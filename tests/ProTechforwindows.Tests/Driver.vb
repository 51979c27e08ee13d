<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's start on a window thread of its own, as the application framework does
''' (FormPresentation as the main form), and works its windows and message boxes from the test's
''' thread as a user would.
''' </summary>
Public Class Driver
    Implements IDisposable

    Private Const WM_COMMAND As Integer = &H111
    Public Const IDOK As Integer = 1, IDYES As Integer = 6, IDNO As Integer = 7

    Private Delegate Function EnumWindowsProc(hWnd As IntPtr, lParam As IntPtr) As Boolean
    <DllImport("user32.dll")> Private Shared Function EnumThreadWindows(threadId As Integer, callback As EnumWindowsProc, lParam As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetClassName(hWnd As IntPtr, name As Text.StringBuilder, size As Integer) As Integer
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetDlgItemText(hWnd As IntPtr, id As Integer, text As Text.StringBuilder, size As Integer) As Integer
    End Function
    <DllImport("user32.dll")> Private Shared Function IsWindowVisible(hWnd As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll")> Private Shared Function PostMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll")> Private Shared Function GetCurrentThreadId() As Integer
    End Function

    Private ReadOnly windowThread As Thread
    Private nativeThreadId As Integer
    Public Splash As FormPresentation

    ''' <summary>
    ''' Starts the program as a new launch: the flags that live only in memory start False.
    ''' </summary>
    Public Sub New(Optional culture As String = Nothing)
        DISM_Executed = False
        SFC_Executed = False
        windowThread = New Thread(Sub()
                                      nativeThreadId = GetCurrentThreadId()
                                      If culture IsNot Nothing Then Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
                                      Splash = Pro_Tech_for_windows.My.MyProject.Forms.FormPresentation
                                      Application.Run(Splash)
                                  End Sub)
        windowThread.SetApartmentState(ApartmentState.STA)
        windowThread.IsBackground = True
        windowThread.Start()
    End Sub

    Public Shared Function WaitFor(Of T)(look As Func(Of T), Optional seconds As Integer = 30) As T
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            Dim found As T = Nothing
            Try
                found = look()
            Catch ex As InvalidOperationException
            End Try
            If found IsNot Nothing AndAlso Not found.Equals(False) Then Return found
            If watch.Elapsed.TotalSeconds > seconds Then Throw New TimeoutException("Nothing came within " & seconds & " s")
            Thread.Sleep(100)
        Loop
    End Function

    Public Function OpenForm(Of T As Form)(Optional seconds As Integer = 30) As T
        Return WaitFor(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible), seconds)
    End Function

    Public Function Main() As MainForm
        Return OpenForm(Of MainForm)()
    End Function

    ''' <summary>
    ''' Runs the action on the window thread and returns its result.
    ''' </summary>
    Public Function OnUi(Of T)(look As Func(Of MainForm, T)) As T
        Dim window As MainForm = Main()
        Return window.Invoke(Function() look(window))
    End Function

    ''' <summary>
    ''' Runs the action on the window thread.
    ''' </summary>
    Public Sub OnUi(act As Action(Of MainForm))
        Dim window As MainForm = Main()
        window.Invoke(Sub() act(window))
    End Sub

    ''' <summary>
    ''' Ticks the given boxes and presses Start, without waiting for what Start does.
    ''' </summary>
    Public Sub TickAndStart(ParamArray boxes() As Func(Of MainForm, CheckBox))
        Dim window As MainForm = Main()
        window.Invoke(Sub()
                          For Each box In boxes
                              box(window).Checked = True
                          Next
                      End Sub)
        window.BeginInvoke(Sub() window.ButtonStart.PerformClick())
    End Sub

    ''' <summary>
    ''' Waits for a message box of the program, answers it with the given button and returns its
    ''' text.
    ''' </summary>
    Public Function Answer(button As Integer, Optional seconds As Integer = 30) As String
        Dim dialog As IntPtr = WaitFor(Function() FindMessageBox(), seconds)
        Dim text As New Text.StringBuilder(2048)
        GetDlgItemText(dialog, &HFFFF, text, text.Capacity)
        PostMessage(dialog, WM_COMMAND, New IntPtr(button), IntPtr.Zero)
        WaitFor(Function() Not dialog.Equals(FindMessageBox()), 10)
        Return text.ToString()
    End Function

    Private Function FindMessageBox() As Object
        Dim found As Object = Nothing
        EnumThreadWindows(nativeThreadId, Function(hWnd, lParam)
                                              Dim name As New Text.StringBuilder(64)
                                              GetClassName(hWnd, name, name.Capacity)
                                              If name.ToString() = "#32770" AndAlso IsWindowVisible(hWnd) Then found = hWnd
                                              Return found Is Nothing
                                          End Function, IntPtr.Zero)
        Return found
    End Function

    ''' <summary>
    ''' Presses Start, says Yes to the warning and waits for the completion report; returns its
    ''' text.
    ''' </summary>
    Public Function RunTasks(seconds As Integer, ParamArray boxes() As Func(Of MainForm, CheckBox)) As String
        TickAndStart(boxes)
        Assert.Equal(OnUi(Function(m) varMulti(25, varLanguageNumber)), Answer(IDYES).Split(vbCr)(0))
        Return Answer(IDOK, seconds)
    End Function

    Public Function Log() As String
        Return OnUi(Function(m) m.RichTextBox1.Text)
    End Function

    ''' <summary>
    ''' Closes the main window, which ends the program's start, as a user closing it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window As MainForm In Application.OpenForms.OfType(Of MainForm)().ToList()
            window.BeginInvoke(Sub() window.Close())
        Next
        windowThread.Join(TimeSpan.FromSeconds(30))
    End Sub
End Class
