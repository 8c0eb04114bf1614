Imports Microsoft.WindowsMobile.PocketOutlook
Imports StedySoft.SenseSDK

''' <summary>
''' Dialog that fills in a task: a new one in Create mode, which OK adds to the store, or a stored
''' one in Edit mode, which OK updates. Cancel changes nothing.
''' </summary>
Public Class TaskEditForm
    Inherits Form

    ''' <summary>
    ''' The mode decides what OK does with the task: Create adds it to the store and Edit saves it
    ''' with Update.
    ''' </summary>
    Public Enum TaskEditorMode
        Create
        Edit
    End Enum

    Private ReadOnly _mode As TaskEditorMode
    ''' <summary>
    ''' SetTask must run before OK in both modes, because MenuOk_Click writes straight into this
    ''' task, and in Create mode that same object is the one added.
    ''' </summary>
    Private _task As Task
    Private ReadOnly senseHeaderCtrl As New SenseHeaderControl With {.Dock = DockStyle.Top, .Height = 25}
    ''' <summary>
    ''' A top-down panel with no wrapping and AutoScroll keeps the fields in one column that scrolls
    ''' when it is taller than the 268-pixel client area.
    ''' </summary>
    Private ReadOnly fields As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
    Friend WithEvents MenuOk As New MenuItem
    Friend WithEvents MenuCancel As New MenuItem
    Friend SubjectBox As New TextBox
    ''' <summary>
    ''' DropDownList allows only the three listed items, so SelectedIndex stays within 0 to 2 once a
    ''' task has been set.
    ''' </summary>
    Friend ImportanceBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' The picker's check box says whether the date is set; an unticked box is saved as
    ''' Date.MinValue.
    ''' </summary>
    Friend StartDatePicker As New DateTimePicker With {.ShowCheckBox = True, .Format = DateTimePickerFormat.Short}
    Friend DueDatePicker As New DateTimePicker With {.ShowCheckBox = True, .Format = DateTimePickerFormat.Short}
    Friend CategoriesBox As New TextBox
    Friend CompleteBox As New CheckBox

    Public Sub New(ByVal mode As TaskEditorMode)
        _mode = mode
        senseHeaderCtrl.Text = LocalizationState.Translate(If(mode = TaskEditorMode.Create, StringTable.dv(-2135734297), "Edit task"))
        Text = senseHeaderCtrl.Text
        MenuOk.Text = LocalizationState.Translate("OK")
        MenuCancel.Text = LocalizationState.Translate("Cancel")
        Menu = New MainMenu(New MenuItem() {MenuOk, MenuCancel})

        ' The item index is used directly as the Importance value in SetTask and MenuOk_Click, so
        ' the order Low, Normal, High must match that enum.
        ImportanceBox.Items.AddRange(New Object() {LocalizationState.Translate("Low"), LocalizationState.Translate("Normal"), LocalizationState.Translate("High")})
        ' The order of the AddField calls is the order of the fields on screen.
        AddField("Subject", SubjectBox)
        AddField("Importance", ImportanceBox)
        AddField("Start date", StartDatePicker)
        AddField("Due date", DueDatePicker)
        AddField("Categories", CategoriesBox)
        CompleteBox.Text = LocalizationState.Translate("Complete")
        ' CompleteBox shows its own text, so it is added without a separate label.
        fields.Controls.Add(CompleteBox)

        ClientSize = New Size(240, 268)
        Controls.Add(fields)
        Controls.Add(senseHeaderCtrl)
    End Sub

    Private Sub AddField(ByVal label As String, ByVal field As Control)
        fields.Controls.Add(New Label With {.Text = LocalizationState.Translate(label), .AutoSize = True})
        ' A width of 215 leaves 25 of the 240 client pixels free, room for the panel's vertical
        ' scroll bar.
        field.Width = 215
        fields.Controls.Add(field)
    End Sub

    ''' <summary>
    ''' Hands the dialog the task to fill in. A date that is not set (Date.MinValue) leaves its
    ''' box unticked.
    ''' </summary>
    Public Sub SetTask(ByVal task As Task)
        _task = task
        SubjectBox.Text = task.Subject
        ' The enum value becomes the list index; for example, High selects the third item.
        ImportanceBox.SelectedIndex = task.Importance
        ' Checked is set first, and Value only when a date exists. Date.MinValue is below the
        ' DateTimePicker's MinDate, so assigning it to Value would throw.
        StartDatePicker.Checked = task.StartDate <> Date.MinValue
        If StartDatePicker.Checked Then StartDatePicker.Value = task.StartDate
        DueDatePicker.Checked = task.DueDate <> Date.MinValue
        If DueDatePicker.Checked Then DueDatePicker.Value = task.DueDate
        CategoriesBox.Text = task.Categories
        CompleteBox.Checked = task.Complete
    End Sub

    Private Sub MenuOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuOk.Click
        _task.Subject = SubjectBox.Text
        _task.Importance = CType(ImportanceBox.SelectedIndex, Importance)
        ' .Date drops the time of day, so a ticked date is stored at midnight.
        _task.StartDate = If(StartDatePicker.Checked, StartDatePicker.Value.Date, Date.MinValue)
        _task.DueDate = If(DueDatePicker.Checked, DueDatePicker.Value.Date, Date.MinValue)
        ' The text is stored exactly as typed; TaskCategories splits and trims it only when tasks
        ' are grouped.
        _task.Categories = CategoriesBox.Text
        _task.Complete = CompleteBox.Checked

        ' All fields are written before this point, so a new task enters the store complete and an
        ' edited one is saved with its new values.
        If _mode = TaskEditorMode.Create Then
            TaskWindowHelpers.GetOutlookSession().Tasks.Items.Add(_task)
        Else
            _task.Update()
        End If
        DialogResult = DialogResult.OK
    End Sub

    Private Sub MenuCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCancel.Click
        ' No field is copied to _task before OK, so cancelling leaves the task exactly as SetTask
        ' received it.
        DialogResult = DialogResult.Cancel
    End Sub

End Class
