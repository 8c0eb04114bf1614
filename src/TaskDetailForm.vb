Imports Microsoft.WindowsMobile.PocketOutlook
Imports StedySoft.SenseSDK

''' <summary>
''' Dialog that shows a task, with Edit and Delete under the right soft key and Done on the left.
''' </summary>
Public Class TaskDetailForm
    Inherits Form

    Private _task As Task
    ''' <summary>
    ''' Set only after an edit dialog returns OK; the caller reads it through WasEdited to know it
    ''' must refresh.
    ''' </summary>
    Private _edited As Boolean
    Private ReadOnly senseHeaderCtrl As New SenseHeaderControl With {.Dock = DockStyle.Top, .Height = 25}
    Private ReadOnly details As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(4)}
    Friend WithEvents MenuDone As New MenuItem
    Friend WithEvents MenuEdit As New MenuItem
    Friend WithEvents MenuDelete As New MenuItem

    Public Sub New(ByVal task As Task)
        _task = task
        MenuDone.Text = LocalizationState.Translate("Done")
        MenuEdit.Text = LocalizationState.Translate("Edit")
        MenuDelete.Text = LocalizationState.Translate("Delete")
        ' Edit and Delete go into one submenu on the second soft key, so the menu bar has exactly
        ' two items.
        Dim menuMenu As New MenuItem(LocalizationState.Translate(StringTable.dv(-2135736045)), New MenuItem() {MenuEdit, MenuDelete})
        Menu = New MainMenu(New MenuItem() {MenuDone, menuMenu})

        ClientSize = New Size(240, 268)
        ' Same dock order as the other dialogs: the Fill label is added before the Top header so
        ' the header keeps its strip.
        Controls.Add(details)
        Controls.Add(senseHeaderCtrl)
        ' ShowTask runs again after each successful edit, so all display text is built there and
        ' not here.
        ShowTask()
    End Sub

    ''' <summary>
    ''' The task shown, or Nothing once it has been deleted.
    ''' </summary>
    Public Function GetTask() As Task
        Return _task
    End Function

    ''' <summary>
    ''' True once the task was edited.
    ''' </summary>
    Public Function WasEdited() As Boolean
        Return _edited
    End Function

    Private Sub ShowTask()
        senseHeaderCtrl.Text = _task.Subject
        Text = _task.Subject
        ' The five values fill {0} to {4} in order, and Categories is shown as the raw stored
        ' string, not split. For example, a completed task with no start date shows Completed and
        ' None in those lines.
        details.Text = LocalizationState.Translate("Status: {0}" & vbCrLf & "Importance: {1}" & vbCrLf & "Start date: {2}" & vbCrLf & _
                                                   "Due date: {3}" & vbCrLf & "Categories: {4}", New Object() { _
            LocalizationState.Translate(If(_task.Complete, "Completed", "Active")), LocalizationState.Translate(_task.Importance.ToString()), _
            DateText(_task.StartDate), DateText(_task.DueDate), _task.Categories})
    End Sub

    Private Shared Function DateText(ByVal value As Date) As String
        ' Date.MinValue is how this program marks a date that is not set, the same value
        ' TaskEditForm writes for an unticked date.
        Return If(value = Date.MinValue, LocalizationState.Translate("None"), value.ToShortDateString())
    End Function

    Private Sub MenuEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuEdit.Click
        Dim editForm As New TaskEditForm(TaskEditForm.TaskEditorMode.Edit)
        ' The edit dialog changes this same Task object, so ShowTask can simply read it again
        ' after OK.
        editForm.SetTask(_task)
        ' Owner ties the edit dialog to this form while it is shown.
        editForm.Owner = Me
        If editForm.ShowDialog() = DialogResult.OK Then
            _edited = True
            ShowTask()
        End If
    End Sub

    Private Sub MenuDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDelete.Click
        If SenseMessageBox.Show(LocalizationState.Translate("Delete this task?"), LocalizationState.Translate("Delete"), SenseMessageBoxButtons.YesNo) = DialogResult.Yes Then
            _task.Delete()
            ' Clearing the field is how GetTask reports the deletion to the caller, so no other
            ' method may use _task after this point.
            _task = Nothing
            Close()
        End If
    End Sub

    Private Sub MenuDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDone.Click
        ' Close only hides the dialog's result in the fields; the caller is expected to read
        ' GetTask and WasEdited afterwards.
        Close()
    End Sub

End Class
