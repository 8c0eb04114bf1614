Imports Microsoft.WindowsCE.Forms

Public Class MessageWindowTests

    ''' <summary>
    ''' Finds the program's message window by its title and sends it msg with lParam; the call
    ''' returns once the window has handled it.
    ''' </summary>
    Private Shared Sub Send(ByVal msg As Integer, ByVal lParam As Integer)
        Dim m = Message.Create(MessageWindow.FindWindow("SenseTasks Message Window"), msg, IntPtr.Zero, New IntPtr(lParam))
        MessageWindow.SendMessage(m)
    End Sub

    <Fact>
    Public Sub Message1027SetsTheStartupView()
        Dim screen = Start(<Tasks><Task Id="1" Subject="x"/></Tasks>)

        ' Message 1027 takes a TaskView in lParam, stores it as the startup view and redraws the
        ' screen in that view.
        Send(1027, TaskView.Agenda)
        Assert.Equal(TaskView.Agenda, Settings.Current.TaskView)
        Assert.Equal(StringTable.dv(-2135735052), screen.MenuToggle.Text)
        Assert.Equal({"footer", "== " & StringTable.dv(-2135735237), "x"}, Rows(screen.SenseListCtrl))

        Send(1027, TaskView.List)
        Assert.Equal(StringTable.dv(-2135735165), screen.MenuToggle.Text)
        Assert.Equal({"footer", "== " & StringTable.dv(-2135734398), "x"}, Rows(screen.SenseListCtrl))
    End Sub

    <Fact>
    Public Sub Message1025OpensTheTaskOfThatId()
        Start(<Tasks>
                  <Task Id="7" Subject="First"/>
                  <Task Id="42" Subject="Wanted"/>
              </Tasks>)
        Dim shown As String = Nothing
        ' Registered before Send, because the detail dialog opens modally while the message is
        ' handled; closing the dialog lets Send return.
        OnNextDialog(Sub(detail)
                         shown = DirectCast(detail, TaskDetailForm).GetTask().Subject
                         detail.Close()
                     End Sub)

        Send(1025, 42)

        Assert.Equal("Wanted", shown)
    End Sub

End Class
