''' <summary>
''' The Start button's rules: the chain of several tasks, a second Start, and the refusals.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub SeveralTasksRunInHandOnOrderAndStartWorksAgain()
        Using program As New Driver()
            Dim seen As New List(Of Integer)
            Dim running As Boolean = True
            ' A thread of its own, so that the thread pool stays free for the tasks' output readers.
            Dim sampler As New Thread(Sub()
                                          While running
                                              Dim value = program.OnUi(Function(m) m.ToolStripProgressBar.Value)
                                              If seen.Count = 0 OrElse seen.Last() <> value Then seen.Add(value)
                                              Thread.Sleep(200)
                                          End While
                                      End Sub)
            sampler.Start()
            ' The first argument is the wait limit in seconds. The checkboxes are passed as SFC,
            ' DISM, HRF, NCR, which is the reverse of the order the log is expected to show below.
            program.RunTasks(240, Function(m) m.CheckBoxSFC, Function(m) m.CheckBoxDISM, Function(m) m.CheckBoxHibernationResetFile, Function(m) m.CheckBoxNetworkCacheReset)
            ' Clearing the flag before Join lets the sampler's loop end, so seen is read only
            ' after that thread has finished.
            running = False
            sampler.Join()
            ' Zeros are dropped because the bar can sit at 0 before the first task ends. With four
            ' tasks, each finished task is expected to add a quarter.
            Assert.Equal({25, 50, 75, 100}, seen.Where(Function(v) v > 0))
            Dim log As String = program.Log()
            ' Each heading's first position in the log, listed in the expected run order. This
            ' order is the program's own, whatever order the boxes were ticked in.
            Dim order = {"Network Cache Reset", "Hibernation Reset File", "Deployment Image & Servicing Management", "System File Checker"}.Select(Function(h) log.IndexOf(h)).ToList()
            Assert.DoesNotContain(-1, order)
            ' The list equals its sorted copy only if the positions ascend, so the headings appear
            ' in exactly this order.
            Assert.Equal(order.OrderBy(Function(i) i), order)
            ' "a" is the mark a status label shows after a successful task. TaskTests expects "r"
            ' when the page file task fails.
            For Each mark In program.OnUi(Function(m) {m.Label_NCR, m.Label_HRF, m.Label_DISM, m.Label_SFC}.Select(Function(l) l.Text).ToList())
                Assert.Equal("a", mark)
            Next

            ' Resetting the bar to 0 means the 100 checked below can only come from the second
            ' run.
            program.OnUi(Sub(m) m.ToolStripProgressBar.Value = 0)
            Assert.Equal(program.OnUi(Function(m) varMulti(33, varLanguageNumber)), program.RunTasks(60, Function(m) m.CheckBoxHibernationResetFile))
            Assert.Equal(100, program.OnUi(Function(m) m.ToolStripProgressBar.Value))
            ' Splitting on a heading gives one more piece than it has occurrences, so three pieces
            ' mean it was logged once by each run.
            Assert.Equal(2, program.Log().Split("Hibernation Reset File").Length - 1)
        End Using
    End Sub

    <Fact>
    Public Sub NothingTickedRunsNothing()
        Using program As New Driver()
            program.TickAndStart()
            Assert.Equal(program.OnUi(Function(m) varMulti(41, varLanguageNumber)), program.Answer(Driver.IDOK))
            Assert.Equal("", program.Log())
        End Using
    End Sub

    <Fact>
    Public Sub AnsweringNoRunsNothing()
        Using program As New Driver()
            program.TickAndStart(Function(m) m.CheckBoxNetworkCacheReset)
            program.Answer(Driver.IDNO)
            ' Answering No brings up a message of two texts joined by a line break, and nothing
            ' runs. The box stays ticked.
            Assert.Equal(program.OnUi(Function(m) varMulti(37, varLanguageNumber) & vbCrLf & varMulti(38, varLanguageNumber)), program.Answer(Driver.IDOK))
            Assert.Equal("", program.Log())
            Assert.True(program.OnUi(Function(m) m.CheckBoxNetworkCacheReset.Checked))
        End Using
    End Sub

    <Fact>
    Public Sub DismAndSfcAreRefusedASecondTimeInOneLaunch()
        Using program As New Driver()
            ' The log is captured after one successful DISM and SFC run, so it can be compared
            ' after the refusals.
            program.RunTasks(120, Function(m) m.CheckBoxDISM, Function(m) m.CheckBoxSFC)
            Dim log As String = program.Log()
            program.TickAndStart(Function(m) m.CheckBoxDISM)
            Assert.Equal(program.OnUi(Function(m) varMulti(66, varLanguageNumber)), program.Answer(Driver.IDOK))
            ' DISM is unticked so that the next Start tries SFC alone and meets SFC's own refusal.
            program.OnUi(Sub(m) m.CheckBoxDISM.Checked = False)
            program.TickAndStart(Function(m) m.CheckBoxSFC)
            Assert.Equal(program.OnUi(Function(m) varMulti(67, varLanguageNumber)), program.Answer(Driver.IDOK))
            ' An unchanged log shows that neither refused task wrote anything.
            Assert.Equal(log, program.Log())
        End Using
    End Sub
End Class
