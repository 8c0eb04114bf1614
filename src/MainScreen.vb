' Shows Pocket Outlook tasks in a SenseSDK list control, either as an agenda banded by due date or
' as a list filtered by status and category, sorted, and optionally grouped by category. Load
' opens the Outlook session, sets menu check states and translated texts from Settings.Current,
' and builds the category filter menu before the first RefreshTaskList. RefreshTaskList clears the
' control, adds the new-task footer and hands off to DoAgendaView or DoListView, which turn each
' task into a checkbox item through GetFollowUpBody, with the Task kept in the item's Tag.
' task_Click and task_Status_Changed read that Tag and then restyle the item in place, remove it,
' or rebuild the whole list. Menu handlers change Settings.Current and refresh; settings are saved
' on Closing, and the control and session are disposed on Closed.
Imports Microsoft.WindowsMobile.PocketOutlook
Imports StedySoft.SenseSDK
Imports System.Runtime.InteropServices
Imports StedySoft.SenseSDK.DrawingCE.SenseAPIs

Public Class MainScreen

#Region "Win32"
    ''' <summary>
    ''' Binds the Windows CE coredll export that sets a window's caption; Shared, so it needs no
    ''' form instance.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Shared Function SetWindowText(ByVal hwnd As IntPtr, ByVal lpString As String) As Integer
    End Function
#End Region

#Region "Fields"
    ''' <summary>
    ''' Never assigned in this class, so it keeps Date's default value; a task whose DueDate equals
    ''' it is treated as having no due date by DoAgendaView and StylizeFollowUp.
    ''' </summary>
    Private noDueDate As Date
    ''' <summary>
    ''' Opened in Load and disposed in Closed; every task query in this form starts from its
    ''' Tasks.Items.
    ''' </summary>
    Private _outlookSession As OutlookSession
    ''' <summary>
    ''' The new-task button, re-added as the first item on every refresh; its click goes to
    ''' CreateNewTask.
    ''' </summary>
    Private menuFooter As New SensePanelButtonItem()
    ''' <summary>
    ''' Heading placed above the ungrouped list in DoListView.
    ''' </summary>
    Private menuDivider As New SensePanelDividerItem()
    ''' <summary>
    ''' Thumbnails for high- and low-importance tasks, reloaded on each refresh before any item is
    ''' styled.
    ''' </summary>
    Private imageHigh As Image
    Private imageLow As Image
    ''' <summary>
    ''' Maps each category name to its item under MenuFilter, so the items can later be removed,
    ''' rechecked or unchecked by name.
    ''' </summary>
    Private filterCategoryMenuItems As New Dictionary(Of String, Windows.Forms.MenuItem)
    Private messageWindow As TaskMessageWindow
    ''' <summary>
    ''' Filled only by DoListView under category grouping and cleared on each refresh; it holds
    ''' every copy of a task shown under several categories so the task handlers can reach all of
    ''' them.
    ''' </summary>
    Private buttonItems As New List(Of SensePanelCheckboxItem)
#End Region

#Region "Form Events"

    ''' <summary>
    ''' The session check covers a close that happens before Load has assigned it.
    ''' </summary>
    Private Sub MainScreen_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        SenseListCtrl.Dispose()
        If _outlookSession IsNot Nothing Then
            _outlookSession.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Closing fires before Closed, so settings changed through the menus are persisted while the
    ''' form still exists.
    ''' </summary>
    Private Sub MainScreen_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Settings.Save()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Removes the category items added by the previous call, then creates one per entry in
    ''' Settings.Current.Categories, checked when that name is in FilterCategories. Names must be
    ''' distinct, as Dictionary.Add throws on a duplicate key. The SyncLock keeps two rebuilds from
    ''' interleaving their removals and additions.
    ''' </summary>
    Friend Sub RebuildCategoryMenu()

        SyncLock filterCategoryMenuItems

            For Each pair As KeyValuePair(Of String, Windows.Forms.MenuItem) In filterCategoryMenuItems
                MenuFilter.MenuItems.Remove(pair.Value)
            Next
            filterCategoryMenuItems.Clear()

            For Each category As String In Settings.Current.Categories
                Dim categoryItem As New Windows.Forms.MenuItem
                categoryItem.Text = category
                If Settings.Current.FilterCategories.Contains(category) Then categoryItem.Checked = True
                ' Every item shares menuCategory_Click, which takes the category name from the
                ' item's Text.
                AddHandler categoryItem.Click, AddressOf menuCategory_Click
                filterCategoryMenuItems.Add(category, categoryItem)
                MenuFilter.MenuItems.Add(categoryItem)
            Next

        End SyncLock

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' The order matters: the session must exist and the menus must reflect Settings.Current before
    ''' RefreshTaskList builds the list at the end.
    ''' </summary>
    Private Sub MainScreen_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        messageWindow = New TaskMessageWindow()
        _outlookSession = TaskWindowHelpers.GetOutlookSession()
        UpdateTaskViewMenu()

        'initialize menu checkstates here
        MenuFilterActive.Checked = Settings.Current.ShowActive
        MenuFilterCompleted.Checked = Settings.Current.ShowCompleted
        MenuSortDueDate.Checked = Settings.Current.SortBy = SortField.DueDate
        MenuSortPriority.Checked = Settings.Current.SortBy = SortField.Priority
        MenuSortStartDate.Checked = Settings.Current.SortBy = SortField.StartDate
        MenuSortStatus.Checked = Settings.Current.SortBy = SortField.Status
        MenuSortSubject.Checked = Settings.Current.SortBy = SortField.Subject
        MenuSortAsc.Checked = Settings.Current.SortDirection = SortDirection.Ascending
        MenuSortDesc.Checked = Settings.Current.SortDirection = SortDirection.Descending
        MenuGroupByCategory.Checked = Settings.Current.GroupBy = GroupBy.Category

        'Replace keywords on static local strings
        Me.senseHeaderCtrl.Text = LocalizationState.Translate(StringTable.dv(-2135734398))
        MenuExit.Text = LocalizationState.Translate(StringTable.dv(-2135734369))
        MenuMenu.Text = LocalizationState.Translate(StringTable.dv(-2135736045))
        MenuRefresh.Text = LocalizationState.Translate(StringTable.dv(-2135736055))
        MenuNewTask.Text = LocalizationState.Translate(StringTable.dv(-2135734297))
        MenuFilter.Text = LocalizationState.Translate(StringTable.dv(-2135735971))
        MenuFilterActive.Text = LocalizationState.Translate(StringTable.dv(-2135734295))
        MenuFilterCompleted.Text = LocalizationState.Translate(StringTable.dv(-2135734332))
        MenuFilterAllTasks.Text = LocalizationState.Translate(StringTable.dv(-2135734466))
        MenuFilterNoCategories.Text = LocalizationState.Translate(StringTable.dv(-2135734508))
        MenuFilterCertainCategories.Text = LocalizationState.Translate(StringTable.dv(-2135734513))
        MenuSort.Text = LocalizationState.Translate(StringTable.dv(-2135734431))
        MenuSortAsc.Text = LocalizationState.Translate(StringTable.dv(-2135734444))
        MenuSortDesc.Text = LocalizationState.Translate(StringTable.dv(-2135734458))
        MenuSortDueDate.Text = LocalizationState.Translate(StringTable.dv(-2135736144))
        MenuSortPriority.Text = LocalizationState.Translate(StringTable.dv(-2135734577))
        MenuSortStartDate.Text = LocalizationState.Translate(StringTable.dv(-2135736173))
        MenuSortStatus.Text = LocalizationState.Translate(StringTable.dv(-2135734566))
        MenuSortSubject.Text = LocalizationState.Translate(StringTable.dv(-2135736078))
        MenuGroupBy.Text = LocalizationState.Translate(StringTable.dv(-2135734455))
        MenuGroupByCategory.Text = LocalizationState.Translate(StringTable.dv(-2135735958))
        MenuSettings.Text = LocalizationState.Translate(StringTable.dv(-2135734657))
        MenuRereadCategories.Text = LocalizationState.Translate(StringTable.dv(-2135735109))

        UpdateTaskViewMenu()

        ' This extra Settings entry is added only when VersionChecker.VersionFound() is true, and
        ' it is enabled according to VersionChecker.FileExists().
        If VersionChecker.VersionFound() Then
            Dim menuitem As New System.Windows.Forms.MenuItem()
            menuitem.Text = LocalizationState.Translate(StringTable.dv(-2135735150))
            menuitem.Enabled = VersionChecker.FileExists()
            AddHandler menuitem.Click, AddressOf menuOptions_Click
            MenuSettings.MenuItems.Add(menuitem)
        End If

        ' The all-tasks entry is checked exactly when no category filter is stored.
        Me.MenuFilterAllTasks.Checked = Settings.Current.FilterCategories.Count = 0

        ' An empty string in FilterCategories stands for tasks with no category;
        ' menuCategory_Click stores it for MenuFilterNoCategories.
        If Settings.Current.FilterCategories.Contains(String.Empty) Then
            MenuFilterNoCategories.Checked = True
        End If

        RebuildCategoryMenu()

        '
        'menuFooter
        '
        menuFooter.Text = LocalizationState.Translate(StringTable.dv(-2135734297))
        menuFooter.Tag = StringTable.dv(-2135735487)
        menuFooter.ShowSeparator = True

        ' OnClick passes only the sender, which matches CreateNewTask's single parameter.
        AddHandler menuFooter.OnClick, AddressOf CreateNewTask

        menuDivider.Text = LocalizationState.Translate(StringTable.dv(-2135734398))
        menuDivider.Tag = StringTable.dv(-2135735487)

        ' With a category filter active, the session's collection is sorted by the configured
        ' column and direction before the first refresh.
        If Settings.Current.FilterCategories.Count > 0 Then
            _outlookSession.Tasks.Items.Sort(NativeDrawing.SortColumn(Settings.Current.SortBy), _
                                             Settings.Current.SortDirection = SortDirection.Descending)
        End If
        RefreshTaskList()

    End Sub

    ''' <summary>
    ''' In agenda view, filter, sort and grouping are disabled because DoAgendaView applies its own
    ''' restriction and sort and never reads those settings.
    ''' </summary>
    Friend Sub UpdateTaskViewMenu()
        Select Case Settings.Current.TaskView
            Case TaskView.List
                MenuToggle.Text = LocalizationState.Translate(StringTable.dv(-2135735165))
                Me.MenuFilter.Enabled = True
                Me.MenuSort.Enabled = True
                Me.MenuGroupBy.Enabled = True
            Case TaskView.Agenda
                MenuToggle.Text = LocalizationState.Translate(StringTable.dv(-2135735052))
                Me.MenuFilter.Enabled = False
                Me.MenuSort.Enabled = False
                Me.MenuGroupBy.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' buttonItems is emptied first so copies from the old list cannot be matched by the task
    ''' handlers. BeginUpdate and EndUpdate bracket the rebuild, and the footer goes in before the
    ''' view's items. If building fails, the message is shown and the control is cleared, footer
    ''' included, before scrolling back to the top.
    ''' </summary>
    Friend Sub RefreshTaskList()
        buttonItems.Clear()
        Cursor.Current = Cursors.WaitCursor
        SenseListCtrl.BeginUpdate()
        Me.SenseListCtrl.Clear()
        imageHigh = NativeDrawing.LoadImage(StringTable.dv(-2135735045))
        imageLow = NativeDrawing.LoadImage(StringTable.dv(-2135735081))
        SenseListCtrl.AddItem(menuFooter)
        Try
            Select Case Settings.Current.TaskView
                Case TaskView.Agenda
                    DoAgendaView()
                Case TaskView.List
                    DoListView()
            End Select
        Catch ex As Exception
            SenseMessageBox.Show(ex.Message, LocalizationState.Translate(StringTable.dv(-2135735817)))
            SenseListCtrl.Clear()
        End Try

        NativeDrawing.ScrollToTop(SenseListCtrl)
        SenseListCtrl.EndUpdate()
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Tasks arrive sorted ascending (the second Sort argument is False) and are assigned to
    ''' DueGroup bands in that order. A band's tasks are buffered in tasksAdded and written out,
    ''' ordered by importance, when the next band's divider is due or after the loop.
    ''' </summary>
    Private Sub DoAgendaView()
        Dim hasItems As Boolean
        Dim tasks As TaskCollection = _outlookSession.Tasks.Items
        tasks = tasks.Restrict(StringTable.dv(-2135735102))

        tasks.Sort(StringTable.dv(-2135736144), False)
        Dim hasNoDueDate As Boolean = False

        Dim currentSection As DueGroup
        Dim autoDivider As Boolean
        Dim currentTask As Task
        Dim currentTaskDateDue As Date
        Dim endOfToday As Date
        Dim tomorrow As Date
        Dim endOfWeek As Date
        Dim endOfNextWeek As Date
        Dim nextMonth As Date
        Dim tasksAdded As New List(Of SenseListControl.ISenseListItem)

        ' Today ends at 23:59:59; tomorrow is used only for its calendar day.
        endOfToday = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        tomorrow = endOfToday.AddDays(1)

        ' DayOfWeek counts Sunday as 0, so Sunday becomes 7 to end the week on Sunday. On a
        ' Wednesday (3) endOfWeek is endOfToday plus 4 days, the coming Sunday at 23:59:59; on a
        ' Sunday it is endOfToday itself.
        Dim calday As Integer = Now.DayOfWeek
        If calday = DayOfWeek.Sunday Then
            calday = 7
        End If
        endOfWeek = endOfToday.AddDays(7 - calday)
        endOfNextWeek = endOfWeek.AddDays(7)
        ' Compared only by year and month, so from 31 January this still lands in February.
        nextMonth = Now.AddMonths(1)

        For inx As Integer = 0 To tasks.Count - 1
            currentTask = tasks.Item(inx)
            Dim senseTask As SenseListControl.ISenseListItem
            senseTask = GetFollowUpBody(currentTask)
            autoDivider = False
            currentTaskDateDue = currentTask.DueDate

            ' Only the first task without a due date opens that section; hasNoDueDate stops a
            ' second divider.
            If currentTask.DueDate = noDueDate Then
                If Not hasNoDueDate Then
                    hasNoDueDate = True
                    currentSection = DueGroup.NoDueDate
                    autoDivider = True
                End If
            ElseIf (currentTaskDateDue <= endOfToday) Then
                ' A band opens only when it lies after the current one, so each divider appears at
                ' most once as the ordered tasks move forward.
                If currentSection < DueGroup.Today Then
                    currentSection = DueGroup.Today
                    autoDivider = True
                End If
            ElseIf (currentTaskDateDue.Year = tomorrow.Year AndAlso currentTaskDateDue.DayOfYear = tomorrow.DayOfYear) Then
                If currentSection < DueGroup.Tomorrow Then
                    currentSection = DueGroup.Tomorrow
                    autoDivider = True
                End If
            ElseIf (currentTaskDateDue <= endOfWeek) Then
                If currentSection < DueGroup.ThisWeek Then
                    currentSection = DueGroup.ThisWeek
                    autoDivider = True
                End If
            ElseIf (currentTaskDateDue <= endOfNextWeek) Then
                If currentSection < DueGroup.NextWeek Then
                    currentSection = DueGroup.NextWeek
                    autoDivider = True
                End If
            ElseIf (currentTaskDateDue.Year = Now.Year AndAlso currentTaskDateDue.Month = Now.Month) Then
                If currentSection < DueGroup.ThisMonth Then
                    currentSection = DueGroup.ThisMonth
                    autoDivider = True
                End If
            ElseIf (currentTaskDateDue.Year = nextMonth.Year AndAlso currentTaskDateDue.Month = nextMonth.Month) Then
                If currentSection < DueGroup.NextMonth Then
                    currentSection = DueGroup.NextMonth
                    autoDivider = True
                End If
            Else
                currentSection = DueGroup.Later
                autoDivider = True
            End If


            If autoDivider Then
                ' For the first section nothing is buffered yet, so it is only marked as started.
                If hasItems Then
                    ' Enumerable ordering is stable, so tasks of equal importance keep their
                    ' due-date order.
                    For Each taskBody As SenseListControl.ISenseListItem In (From item As SenseListControl.ISenseListItem In tasksAdded Order By DirectCast(item.Tag, Task).Importance Descending Select item)
                        SenseListCtrl.AddItem(taskBody)
                    Next

                    tasksAdded.Clear()
                Else
                    hasItems = True
                End If


                Dim divider As New SensePanelDividerItem()
                Select Case currentSection
                    Case DueGroup.NoDueDate
                        divider.Text = LocalizationState.Translate(StringTable.dv(-2135735237))
                    Case DueGroup.Today
                        divider.Text = LocalizationState.Translate(StringTable.dv(-2135735252))
                    Case DueGroup.Tomorrow
                        divider.Text = LocalizationState.Translate(StringTable.dv(-2135735280))
                    Case DueGroup.ThisWeek
                        divider.Text = LocalizationState.Translate(StringTable.dv(-2135735293))
                    Case DueGroup.NextWeek
                        divider.Text = LocalizationState.Translate(StringTable.dv(-2135735182))
                    Case DueGroup.ThisMonth
                        divider.Text = LocalizationState.Translate(StringTable.dv(-2135735195))
                    Case DueGroup.NextMonth
                        divider.Text = LocalizationState.Translate(StringTable.dv(-2135735211))
                    Case DueGroup.Later
                        Continue For
                End Select

                SenseListCtrl.AddItem(divider)
            End If
            ' Later tasks are never buffered.
            If currentSection <> DueGroup.Later Then
                tasksAdded.Add(senseTask)
            End If
        Next

        ' Flushes the last band, which has no following divider to trigger it.
        For Each taskBody As SenseListControl.ISenseListItem In (From item As SenseListControl.ISenseListItem In tasksAdded Order By DirectCast(item.Tag, Task).Importance Descending Select item)
            SenseListCtrl.AddItem(taskBody)
        Next

        tasksAdded.Clear()
    End Sub

    ''' <summary>
    ''' Declaration order matters: DoAgendaView compares these values with less-than to decide
    ''' whether a new section starts.
    ''' </summary>
    Private Enum DueGroup
        None
        Today
        Tomorrow
        ThisWeek
        NextWeek
        ThisMonth
        NextMonth
        NoDueDate
        Later
    End Enum

    ''' <summary>
    ''' Combines optional status clauses and a category clause with the table's joining text and
    ''' applies Restrict only when at least one clause exists. Items go straight into the control
    ''' when ungrouped; with category grouping they are collected per category and written out
    ''' afterwards.
    ''' </summary>
    Private Sub DoListView()

        Dim tasks As TaskCollection = _outlookSession.Tasks.Items
        Dim restrictionString As String = String.Empty
        If Not Settings.Current.ShowActive Then
            ' The joining text is added only when a clause already exists; with ShowActive off and
            ' ShowCompleted on, the result is the single active-status clause.
            If restrictionString.Length > 0 Then restrictionString &= StringTable.dv(-2135735227)
            restrictionString &= StringTable.dv(-2135735223)
        End If
        If Not Settings.Current.ShowCompleted Then
            If restrictionString.Length > 0 Then restrictionString &= StringTable.dv(-2135735227)
            restrictionString &= StringTable.dv(-2135735102)
        End If

        ' Each category is wrapped in the table's prefix and suffix and joined to the next, then
        ' the whole group is wrapped and appended. With two categories the result is prefix,
        ' first, suffix, joiner, prefix, second, suffix, inside the outer wrapper.
        If Settings.Current.FilterCategories.Count > 0 Then
            Dim categories As String = String.Empty
            For Each category As String In Settings.Current.FilterCategories
                If categories.Length > 0 Then
                    categories &= StringTable.dv(-2135734879)
                End If
                categories = categories & StringTable.dv(-2135734892) & category & StringTable.dv(-2135734897)
            Next
            If restrictionString.Length > 0 Then restrictionString &= StringTable.dv(-2135735227)
            restrictionString = restrictionString & StringTable.dv(-2135734793) & categories & StringTable.dv(-2135734785)
        End If

        If restrictionString.Length > 0 Then
            tasks = tasks.Restrict(restrictionString)
        End If

        Dim sortDescending As Boolean = Settings.Current.SortDirection = SortDirection.Descending
        Dim sortColumn As String = NativeDrawing.SortColumn(Settings.Current.SortBy)

        Dim success As Boolean
        ' An exception from Sort is discarded, leaving the collection in its restricted order.
        Try
            success = tasks.Sort(sortColumn, sortDescending)
        Catch ex As Exception

        End Try

        ' Created only when grouping is on; with GroupBy.None it stays Nothing and is never read.
        Dim grouped As Dictionary(Of String, List(Of SenseListControl.ISenseListItem)) = Nothing
        If Settings.Current.GroupBy <> GroupBy.None Then
            grouped = New Dictionary(Of String, List(Of SenseListControl.ISenseListItem))
        End If

        ' Key under which tasks with an empty Categories string are collected.
        Dim noCategory As String = StringTable.dv(-2135734809)

        ' Ungrouped lists get one heading divider; grouped lists get a divider per category later.
        Select Case Settings.Current.GroupBy
            Case GroupBy.Category
            Case GroupBy.None
                SenseListCtrl.AddItem(menuDivider)
        End Select

        For inx As Integer = 0 To tasks.Count - 1
            Dim currentTask As Task
            currentTask = tasks.Item(inx)
            Select Case Settings.Current.GroupBy
                Case GroupBy.Category

                    If currentTask.Categories.Length > 0 Then

                        ' A task with several categories gets a separate item under each. For
                        ' "Work, Home", split on the table's separator and trimmed, it adds one
                        ' item under Work and one under Home; blank pieces are skipped.
                        Dim catArray As String() = Split(currentTask.Categories, StringTable.dv(-2135735428))
                        Dim catItem As String

                        For icat As Integer = 0 To catArray.Length - 1

                            catItem = catArray(icat)
                            catItem = Trim(catItem)
                            If catItem.Length = 0 Then Continue For

                            If Not grouped.ContainsKey(catItem) Then
                                grouped.Add(catItem, New List(Of SenseListControl.ISenseListItem))
                            End If

                            grouped.Item(catItem).Add(GetFollowUpBody(currentTask))

                        Next
                    Else
                        If Not grouped.ContainsKey(noCategory) Then
                            grouped.Add(noCategory, New List(Of SenseListControl.ISenseListItem))
                        End If
                        grouped.Item(noCategory).Add(GetFollowUpBody(currentTask))
                    End If

                Case GroupBy.None
                    SenseListCtrl.AddItem(GetFollowUpBody(currentTask))
            End Select
        Next


        If Settings.Current.GroupBy = GroupBy.Category Then

            ' Groups are written in key order, each under its own divider.
            For Each kvp As KeyValuePair(Of String, List(Of SenseListControl.ISenseListItem)) In (From pair In grouped Order By pair.Key Select pair)

                Dim cat As String = kvp.Key
                ' Maps the no-category key back to the empty string so it can match the empty
                ' entry stored for the no-category filter.
                If cat = noCategory Then
                    cat = String.Empty
                End If

                ' Restrict keeps a task whose categories include a filtered one, but its other
                ' categories still form groups; this check drops those groups.
                If Settings.Current.FilterCategories.Count > 0 Then
                    If Not Settings.Current.FilterCategories.Contains(cat) Then
                        Continue For
                    End If
                End If

                Dim divider As New SensePanelDividerItem()

                If kvp.Key = noCategory Then
                    divider.Text = LocalizationState.Translate(StringTable.dv(-2135734807))
                Else
                    divider.Text = kvp.Key
                End If

                SenseListCtrl.AddItem(divider)

                For Each body As SenseListControl.ISenseListItem In kvp.Value
                    SenseListCtrl.AddItem(body)
                    ' Only copies in groups that are shown are recorded for the task handlers.
                    buttonItems.Add(DirectCast(body, SensePanelCheckboxItem))
                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Every call makes a new item, so a task listed under several categories has distinct items
    ''' that share one Task in their Tag.
    ''' </summary>
    Private Function GetFollowUpBody(ByVal task As Task) As SenseListControl.ISenseListItem
        Dim body As New SensePanelCheckboxItem()
        StylizeFollowUp(body, task)

        AddHandler body.OnClick, AddressOf task_Click
        AddHandler body.OnStatusChanged, AddressOf task_Status_Changed

        Return body
    End Function

    ''' <summary>
    ''' The new task starts with no reminder and is edited modally in create mode. The list is
    ''' rebuilt afterwards whether the dialog saved, was cancelled or threw.
    ''' </summary>
    Private Sub CreateNewTask(ByVal sender As Object)

        Dim newTasksForm As TaskEditForm
        Dim newTask As New Task()
        newTask.ReminderSet = False
        newTasksForm = New TaskEditForm(TaskEditForm.TaskEditorMode.Create)
        newTasksForm.SetTask(newTask)
        newTasksForm.Owner = Me
        Try
            newTasksForm.ShowDialog()
        Catch ex As Exception
            SenseMessageBox.Show(ex.Message, LocalizationState.Translate(StringTable.dv(-2135735817)))
            Me.BringToFront()
        End Try

        RefreshTaskList()

    End Sub

    ''' <summary>
    ''' Serves both new items and restyling after changes. The Tag must hold the Task, since both
    ''' click handlers cast it back. The secondary line shows the completion date for completed
    ''' tasks, otherwise the due date if one is set, otherwise nothing. Thumbnails use the images
    ''' loaded by the latest refresh.
    ''' </summary>
    Private Sub StylizeFollowUp(ByVal body As SensePanelCheckboxItem, ByVal task As Task)

        body.ProcessEntireButton = False
        body.Tag = task
        body.PrimaryText = task.Subject
        body.Status = If(task.Complete, ItemStatus.On, ItemStatus.Off)

        If task.Complete Then
            body.SecondaryText = LocalizationState.Translate(StringTable.dv(-2135734820), New Object() {task.DateCompleted.ToShortDateString()})
        ElseIf task.DueDate <> noDueDate Then
            body.SecondaryText = LocalizationState.Translate(StringTable.dv(-2135734838), New Object() {task.DueDate.ToShortDateString()})
        Else
            body.SecondaryText = String.Empty
        End If

        Select Case task.Importance
            Case Importance.High
                body.Thumbnail = imageHigh
            Case Importance.Low
                body.Thumbnail = imageLow
            Case Else
                body.Thumbnail = Nothing
        End Select

    End Sub

    ''' <summary>
    ''' Opens the task modally and then picks the cheapest update: remove the item, rebuild the
    ''' list, or restyle it. The due date is read before the dialog so a change can be detected
    ''' afterwards.
    ''' </summary>
    Private Sub task_Click(ByVal sender As Object)

        Dim control As SensePanelCheckboxItem = CType(sender, SensePanelCheckboxItem)
        Dim task As Task = CType(control.Tag, Task)
        Dim taskForm As New TaskDetailForm(task)
        taskForm.Owner = Me
        Dim duedate As Date = task.DueDate
        Try

            taskForm.ShowDialog()

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            SenseMessageBox.Show(ex.Message, LocalizationState.Translate(StringTable.dv(-2135735817)))
            Me.BringToFront()
        End Try

        ' GetTask() being Nothing, or the task no longer passing the list view's status filter,
        ' removes the task's items in place instead of rebuilding the whole list.
        If taskForm.GetTask() Is Nothing OrElse _
           (Settings.Current.TaskView = TaskView.List AndAlso _
            ((task.Complete AndAlso Not Settings.Current.ShowCompleted) OrElse _
             (Not task.Complete AndAlso Not Settings.Current.ShowActive))) Then

            ' Batch the removals so the control redraws once.
            SenseListCtrl.BeginUpdate()

            ' With category grouping the task has a copy under each of its categories, and each is
            ' removed; otherwise buttonItems holds none and only this item is.
            For Each copy As SensePanelCheckboxItem In buttonItems.Where(Function(item) item.Tag Is task).DefaultIfEmpty(control).ToList()
                ' Neighbours are read before removal. In a list of footer, divider A, this task,
                ' divider B, removing the task leaves A heading an empty section, so A is removed
                ' too; an item at index 0 has no neighbour checked.
                Dim index As Integer = copy.Index
                Dim previousObject As SenseListControl.ISenseListItem = Nothing
                Dim nextObject As SenseListControl.ISenseListItem = Nothing

                If index > 0 Then
                    previousObject = SenseListCtrl.Item(index - 1)
                    If index + 1 < SenseListCtrl.Count Then
                        nextObject = SenseListCtrl.Item(index + 1)
                    End If
                End If

                SenseListCtrl.RemoveItem(copy)

                If previousObject IsNot Nothing AndAlso TypeOf previousObject Is SensePanelDividerItem Then
                    If nextObject Is Nothing OrElse TypeOf nextObject Is SensePanelDividerItem Then
                        SenseListCtrl.RemoveItem(previousObject)
                    End If
                End If
            Next
            SenseListCtrl.EndUpdate()

        ElseIf taskForm.GetTask() IsNot Nothing AndAlso taskForm.WasEdited() Then

            ' List view always rebuilds, since an edit can move the task to another sort position,
            ' group or filter result. Agenda view rebuilds only when the due date changed, as only
            ' that can move it to another band; otherwise the item is restyled in place.
            Dim canChangeView As Boolean = False
            If Settings.Current.TaskView = TaskView.List Then
                canChangeView = True
            ElseIf Settings.Current.TaskView = TaskView.Agenda AndAlso duedate <> task.DueDate Then
                canChangeView = True
            End If

            If canChangeView Then
                ' RefreshTaskList scrolls to the top, so the previous scroll position is restored
                ' after it.
                Dim topIndex As Integer = SenseListCtrl.TopIndex
                RefreshTaskList()
                SenseListCtrl.TopIndex = topIndex
            Else
                StylizeFollowUp(control, task)
            End If

        End If

    End Sub

    ''' <summary>
    ''' A checked box means complete. Settings are written only when the state differs, and on
    ''' failure both the task and the checkbox are reverted before returning.
    ''' </summary>
    Private Sub task_Status_Changed(ByVal sender As Object, ByVal oldValue As ItemStatus)

        Dim control As SensePanelCheckboxItem = CType(sender, SensePanelCheckboxItem)
        Dim task As Task = CType(control.Tag, Task)

        Dim completing As Boolean = control.Status = ItemStatus.On
        If task.Complete <> completing Then
            task.Complete = completing
            Try
                task.Update()
                VersionChecker.StartFile()
            Catch ex As Exception
                SenseMessageBox.Show(ex.Message, LocalizationState.Translate(StringTable.dv(-2135735817)))
                task.Complete = Not completing
                control.Status = oldValue
                Return
            End Try
        End If

        ' Recurring tasks get a full rebuild; the old scroll position is restored only if it still
        ' lies within the new item count.
        If task.IsRecurring Then
            Dim topIndex As Integer = SenseListCtrl.TopIndex
            RefreshTaskList()
            If topIndex < SenseListCtrl.Count Then
                SenseListCtrl.TopIndex = topIndex
            End If
        Else
            StylizeFollowUp(control, task)
            ' Under category grouping a task with more than one category has several items, and
            ' each copy is restyled so all show the same state.
            If Settings.Current.TaskView = TaskView.List AndAlso Settings.Current.GroupBy = GroupBy.Category AndAlso TaskCategories.GetCategories(task).Count > 1 Then
                For Each copy As SensePanelCheckboxItem In From item As SensePanelCheckboxItem In buttonItems Where item.Tag Is task
                    StylizeFollowUp(copy, task)
                Next
            End If
        End If

    End Sub

#End Region

#Region "Form Menu"

    Private Sub menuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuExit.Click
        Close()
    End Sub

    Private Sub menuOptions_Click(ByVal sender As Object, ByVal e As EventArgs)
        VersionChecker.StartFile()
    End Sub

    Private Sub menuRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuRefresh.Click
        RefreshTaskList()
    End Sub

    ''' <summary>
    ''' Toggles the active-tasks filter item, then recomputes the status settings from both items.
    ''' </summary>
    Private Sub menuShowToggle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFilterActive.Click
        MenuFilterActive.Checked = Not MenuFilterActive.Checked
        ToggleFiltersChecked()
    End Sub

    Private Sub menuHideToggle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFilterCompleted.Click
        MenuFilterCompleted.Checked = Not MenuFilterCompleted.Checked
        ToggleFiltersChecked()
    End Sub

    ''' <summary>
    ''' Handles MenuFilterNoCategories and every category item added by RebuildCategoryMenu. The
    ''' no-category item is stored as the empty string, any other item under its Text.
    ''' FilterCategories gains or loses that name without duplicates, and is saved at once.
    ''' </summary>
    Private Sub menuCategory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFilterNoCategories.Click

        Dim categoryItem As Windows.Forms.MenuItem = CType(sender, Windows.Forms.MenuItem)

        If categoryItem Is Nothing Then Return

        Dim categoryName As String = String.Empty
        If categoryItem IsNot MenuFilterNoCategories Then
            categoryName = categoryItem.Text
        End If

        categoryItem.Checked = Not categoryItem.Checked

        If categoryItem.Checked AndAlso Not Settings.Current.FilterCategories.Contains(categoryName) Then
            Settings.Current.FilterCategories.Add(categoryName)
        ElseIf Not categoryItem.Checked AndAlso Settings.Current.FilterCategories.Contains(categoryName) Then
            Settings.Current.FilterCategories.Remove(categoryName)
        End If

        Settings.Save()

        ToggleFiltersChecked()

    End Sub

    ''' <summary>
    ''' With neither status item checked both settings become true, so the list is never restricted
    ''' to nothing. Unchecking Active while Completed is checked gives ShowActive False and
    ''' ShowCompleted True. Settings are not saved here; Closing saves them.
    ''' </summary>
    Private Sub ToggleFiltersChecked()

        If Not MenuFilterActive.Checked AndAlso Not MenuFilterCompleted.Checked Then
            Settings.Current.ShowActive = True
            Settings.Current.ShowCompleted = True
        Else
            Settings.Current.ShowActive = MenuFilterActive.Checked
            Settings.Current.ShowCompleted = MenuFilterCompleted.Checked
        End If


        Me.MenuFilterAllTasks.Checked = Settings.Current.FilterCategories.Count = 0
        RefreshTaskList()

    End Sub

    Private Sub DoSortBySelection()
        RefreshTaskList()
    End Sub

    ''' <summary>
    ''' Each sort handler leaves exactly one sort field checked and stores the matching SortField
    ''' before the rebuild.
    ''' </summary>
    Private Sub menuSortByStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSortStatus.Click
        MenuSortDueDate.Checked = False
        MenuSortPriority.Checked = False
        MenuSortStartDate.Checked = False
        MenuSortStatus.Checked = True
        MenuSortSubject.Checked = False
        Settings.Current.SortBy = SortField.Status
        DoSortBySelection()
    End Sub

    Private Sub menuSortByPriority_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSortPriority.Click
        MenuSortDueDate.Checked = False
        MenuSortPriority.Checked = True
        MenuSortStartDate.Checked = False
        MenuSortStatus.Checked = False
        MenuSortSubject.Checked = False
        Settings.Current.SortBy = SortField.Priority
        DoSortBySelection()
    End Sub

    Private Sub menuSortBySubject_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSortSubject.Click
        MenuSortDueDate.Checked = False
        MenuSortPriority.Checked = False
        MenuSortStartDate.Checked = False
        MenuSortStatus.Checked = False
        MenuSortSubject.Checked = True
        Settings.Current.SortBy = SortField.Subject
        DoSortBySelection()
    End Sub

    Private Sub menuSortByStartDate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSortStartDate.Click
        MenuSortDueDate.Checked = False
        MenuSortPriority.Checked = False
        MenuSortStartDate.Checked = True
        MenuSortStatus.Checked = False
        MenuSortSubject.Checked = False
        Settings.Current.SortBy = SortField.StartDate
        DoSortBySelection()
    End Sub

    Private Sub menuSortByDueDate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSortDueDate.Click
        MenuSortDueDate.Checked = True
        MenuSortPriority.Checked = False
        MenuSortStartDate.Checked = False
        MenuSortStatus.Checked = False
        MenuSortSubject.Checked = False
        Settings.Current.SortBy = SortField.DueDate
        DoSortBySelection()
    End Sub

    ''' <summary>
    ''' Ascending and descending are kept mutually exclusive.
    ''' </summary>
    Private Sub menuSortAsc_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSortAsc.Click
        MenuSortAsc.Checked = True
        MenuSortDesc.Checked = False
        Settings.Current.SortDirection = SortDirection.Ascending
        DoSortBySelection()
    End Sub

    Private Sub menuSortDesc_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSortDesc.Click
        MenuSortAsc.Checked = False
        MenuSortDesc.Checked = True
        Settings.Current.SortDirection = SortDirection.Descending
        DoSortBySelection()
    End Sub

    ''' <summary>
    ''' Switches between the two views and updates the menu state before rebuilding.
    ''' </summary>
    Private Sub menuToggle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuToggle.Click
        If Settings.Current.TaskView = TaskView.Agenda Then
            Settings.Current.TaskView = TaskView.List

        Else
            Settings.Current.TaskView = TaskView.Agenda
        End If

        UpdateTaskViewMenu()

        RefreshTaskList()

    End Sub

    Private Sub menuNewTask_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNewTask.Click
        CreateNewTask(sender)
    End Sub

    Private Sub menuAboutSenseSDK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAboutSenseSDK.Click
        SenseAboutBox.Show()
    End Sub

    Private Sub menuAboutSenseTasks_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAboutSenseTasks.Click
        ' The message is built from two table entries around the running assembly's version.
        SenseMessageBox.Show(StringTable.dv(-2135734978) & Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString & StringTable.dv(-2135734995), _
                            StringTable.dv(-2135734714))
    End Sub

    Private Sub menuDonate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDonate.Click
        Process.Start(StringTable.dv(-2135734926), String.Empty)
    End Sub

    ''' <summary>
    ''' Clears every category filter, including the no-category one, and unchecks all matching items
    ''' before saving and refreshing.
    ''' </summary>
    Private Sub menuFilterAllTasks_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFilterAllTasks.Click

        MenuFilterAllTasks.Checked = True
        Settings.Current.FilterCategories.Clear()
        MenuFilterNoCategories.Checked = False

        For Each pair As KeyValuePair(Of String, Windows.Forms.MenuItem) In filterCategoryMenuItems
            pair.Value.Checked = False
        Next

        Settings.Save()
        ToggleFiltersChecked()
    End Sub

    ''' <summary>
    ''' Flips grouping between category and none and rebuilds.
    ''' </summary>
    Private Sub menuGroupByCategory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGroupByCategory.Click
        MenuGroupByCategory.Checked = Not MenuGroupByCategory.Checked
        Settings.Current.GroupBy = If(MenuGroupByCategory.Checked, GroupBy.Category, GroupBy.None)
        RefreshTaskList()
    End Sub

    Private Sub menuClearCategories_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuRereadCategories.Click

        Dim dialresult As DialogResult
        dialresult = SenseMessageBox.Show(LocalizationState.Translate(StringTable.dv(-2135733589)), LocalizationState.Translate(StringTable.dv(-2135733619)), SenseMessageBoxButtons.YesNo)
        ' Stored categories are cleared only on Yes, but RereadCategories() runs either way.
        If dialresult = Windows.Forms.DialogResult.Yes Then
            Settings.Current.Categories.Clear()
        End If

        ' The wait cursor covers the category reread and is reset afterwards.
        Cursor.Current = Cursors.WaitCursor
        TaskWindowHelpers.RereadCategories()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub menuEditCategories_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFilterCertainCategories.Click
        ' After the modal categories dialog closes, the menu's checks are resynced from
        ' FilterCategories, then the filters are recomputed and the list is refreshed.
        Dim categoriesForm As New CategoriesForm
        categoriesForm.ShowDialog()
        For Each kvp As KeyValuePair(Of String, Windows.Forms.MenuItem) In filterCategoryMenuItems
            kvp.Value.Checked = Settings.Current.FilterCategories.Contains(kvp.Key)
        Next
        ToggleFiltersChecked()
    End Sub

#End Region

End Class
