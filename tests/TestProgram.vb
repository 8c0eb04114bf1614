Imports System.IO
Imports System.Reflection
Imports Microsoft.WindowsMobile.PocketOutlook
Imports StedySoft.SenseSDK

' The program keeps its session, main screen and settings in shared fields, so the tests run one
' at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as Sub Main does, on a task store and settings of the test's own, in the
''' tests' output folder; reads its list; and answers the dialogs it opens.
''' </summary>
Friend Module TestProgram

    Friend ReadOnly StorePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Tasks.xml")
    Friend ReadOnly SettingsPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml")

    ''' <summary>
    ''' Writes the store, drops the settings file unless told to keep it, and shows a new main
    ''' screen over a new session, as a fresh start of the program would.
    ''' </summary>
    Friend Function Start(ByVal store As XElement, Optional ByVal keepSettings As Boolean = False) As MainScreen
        If TaskWindowHelpers.MainForm() IsNot Nothing AndAlso Not TaskWindowHelpers.MainForm().IsDisposed Then
            TaskWindowHelpers.MainForm().Close()
        End If
        store.Save(StorePath)
        If Not keepSettings Then File.Delete(SettingsPath)
        SetShared(GetType(Settings), "_current", Nothing)
        SetShared(GetType(TaskWindowHelpers), "OutlookSession", New OutlookSession())
        SetShared(GetType(TaskWindowHelpers), "_senseMainScreen", Nothing)
        TaskWindowHelpers.CreateMainForm()
        TaskWindowHelpers.MainForm().Show()
        Return TaskWindowHelpers.MainForm()
    End Function

    Private Sub SetShared(ByVal type As Type, ByVal name As String, ByVal value As Object)
        type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    ''' <summary>
    ''' The list as text: "footer" for the new-task item, "== text" for a divider, a task's subject.
    ''' </summary>
    Friend Function Rows(ByVal list As SenseListControl) As String()
        Return (From index In Enumerable.Range(0, list.Count) Let item = list.Item(index)
                Select If(TypeOf item Is SensePanelCheckboxItem, DirectCast(item, SensePanelCheckboxItem).PrimaryText,
                          If(TypeOf item Is SensePanelDividerItem, "== " & DirectCast(item, SensePanelDividerItem).Text, "footer"))).ToArray()
    End Function

    Friend Function TaskItems(ByVal screen As MainScreen, ByVal subject As String) As SensePanelCheckboxItem()
        Return (From index In Enumerable.Range(0, screen.SenseListCtrl.Count) Let item = TryCast(screen.SenseListCtrl.Item(index), SensePanelCheckboxItem)
                Where item IsNot Nothing AndAlso item.PrimaryText = subject Select item).ToArray()
    End Function

    Friend Function StoredTask(ByVal subject As String) As XElement
        Return XElement.Load(StorePath).Elements("Task").SingleOrDefault(Function(t) t.@Subject = subject)
    End Function

    ''' <summary>
    ''' Runs the action on the next dialog that opens after this call, inside its modal loop.
    ''' </summary>
    Friend Sub OnNextDialog(ByVal action As Action(Of Form))
        Dim openBefore As Form() = Application.OpenForms.Cast(Of Form)().ToArray()
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not openBefore.Contains(f))
                                   If dialog Is Nothing Then Return
                                   timer.Dispose()
                                   action(dialog)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box and gives its text.
    ''' </summary>
    Friend Function AnswerMessageBox(ByVal answer As DialogResult, ByVal show As Action) As String
        Dim text As String = Nothing
        OnNextDialog(Sub(box)
                         text = box.Controls.OfType(Of Label)().Single().Text
                         box.DialogResult = answer
                     End Sub)
        show()
        Return text
    End Function

End Module
