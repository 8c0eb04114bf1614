Imports System.IO
Imports StedySoft.SenseSDK

Public Class MainScreenTests

    ''' <summary>
    ''' Joins category names inside a task's Categories attribute, in the form the store separates
    ''' them; the text comes from StringTable.dv and is used as given.
    ''' </summary>
    Private Shared ReadOnly CategorySeparator As String = StringTable.dv(-2135735428)

    <Fact>
    Public Sub StartListsTheStoreByDueDateBehindTheFooter()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="Later" DueDate="2026-03-02"/>
                               <Task Id="2" Subject="Undated"/>
                               <Task Id="3" Subject="Sooner" DueDate="2026-03-01"/>
                           </Tasks>)

        ' Row 0 is the new-task footer, then the list-view divider. Dated tasks follow in
        ' ascending due date, Sooner before Later, and the undated task goes last, whatever its
        ' place in the store.
        Assert.Equal({"footer", "== " & StringTable.dv(-2135734398), "Sooner", "Later", "Undated"}, Rows(screen.SenseListCtrl))
        ' With no settings file, the defaults are due-date sort, ascending, both status filters
        ' on, all tasks shown and no grouping.
        Assert.True(screen.MenuSortDueDate.Checked And screen.MenuSortAsc.Checked And screen.MenuFilterActive.Checked And
                    screen.MenuFilterCompleted.Checked And screen.MenuFilterAllTasks.Checked)
        Assert.False(screen.MenuGroupByCategory.Checked)
        ' The optional Settings item comes only with a found version, and there is none here.
        Assert.False(VersionChecker.VersionFound())
        Assert.Equal(1, screen.MenuSettings.MenuItems.Count)
    End Sub

    <Fact>
    Public Sub SortMenuOrdersByTheChosenFieldAndDirection()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="b" Importance="Low" DueDate="2026-03-01"/>
                               <Task Id="2" Subject="c" Importance="High" DueDate="2026-03-02"/>
                               <Task Id="3" Subject="a" DueDate="2026-03-03"/>
                           </Tasks>)

        screen.MenuSortSubject.PerformClick()
        ' Skip(2) drops the footer and divider so only subjects are compared. The sort items act
        ' as one radio group, so choosing Subject unticks Due date.
        Assert.Equal({"a", "b", "c"}, Rows(screen.SenseListCtrl).Skip(2))
        Assert.False(screen.MenuSortDueDate.Checked)
        screen.MenuSortDesc.PerformClick()
        Assert.Equal({"c", "b", "a"}, Rows(screen.SenseListCtrl).Skip(2))
        Assert.False(screen.MenuSortAsc.Checked)
        screen.MenuSortPriority.PerformClick()
        ' Descending priority puts High first and Low last. Task a has no Importance attribute and
        ' sorts between them, giving c, a, b.
        Assert.Equal({"c", "a", "b"}, Rows(screen.SenseListCtrl).Skip(2))
        screen.MenuSortAsc.PerformClick()
        ' Going back to ascending keeps the Priority field and reverses the order to b, a, c. The
        ' choice is held in Settings.Current.
        Assert.Equal({"b", "a", "c"}, Rows(screen.SenseListCtrl).Skip(2))
        Assert.Equal(SortField.Priority, Settings.Current.SortBy)
    End Sub

    <Fact>
    Public Sub GroupByCategoryListsATaskUnderEachOfItsCategories()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="Both" DueDate="2026-03-01" Categories=<%= "Work" & CategorySeparator & " Home" %>/>
                               <Task Id="2" Subject="None" DueDate="2026-03-02"/>
                               <Task Id="3" Subject="Job" DueDate="2026-03-03" Categories="Work"/>
                           </Tasks>)

        screen.MenuGroupByCategory.PerformClick()

        Assert.Equal(GroupBy.Category, Settings.Current.GroupBy)
        ' The group without categories comes first, then categories in name order. The space after
        ' the separator in Both's Categories is dropped, so Both is listed under Home and again
        ' under Work, and Job is listed only under Work.
        Assert.Equal({"footer", "== " & StringTable.dv(-2135734807), "None", "== Home", "Both", "== Work", "Both", "Job"}, Rows(screen.SenseListCtrl))
    End Sub

    <Fact>
    Public Sub HidingBothActiveAndCompletedShowsBoth()
        Dim screen = Start(<Tasks><Task Id="1" Subject="Open"/></Tasks>)

        screen.MenuFilterActive.PerformClick()
        Assert.False(Settings.Current.ShowActive)
        Assert.True(Settings.Current.ShowCompleted)
        ' With both filters cleared, the settings show active and completed tasks again, yet both
        ' menu items stay unticked.
        screen.MenuFilterCompleted.PerformClick()
        Assert.True(Settings.Current.ShowActive And Settings.Current.ShowCompleted)
        Assert.False(screen.MenuFilterActive.Checked Or screen.MenuFilterCompleted.Checked)
    End Sub

    <Fact>
    Public Sub CategoryFilterItemsAreSavedAtOnceAndLimitTheGroups()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="Chores" Categories="Home"/>
                               <Task Id="2" Subject="Report" Categories="Work"/>
                               <Task Id="3" Subject="Loose"/>
                           </Tasks>)
        ' Reads the category names from the stored tasks; the Filter menu gets one item per
        ' category, such as Work, from them.
        TaskWindowHelpers.RereadCategories()
        screen.MenuGroupByCategory.PerformClick()
        Dim work = screen.MenuFilter.MenuItems.Cast(Of MenuItem)().Single(Function(item) item.Text = "Work")

        ' Ticking a category writes the settings file at once, with the name as a string entry,
        ' and turns off All tasks; only the Work group is then listed.
        work.PerformClick()
        Assert.True(work.Checked)
        Assert.False(screen.MenuFilterAllTasks.Checked)
        Assert.Contains("<string>Work</string>", File.ReadAllText(SettingsPath))
        Assert.Equal({"footer", "== Work", "Report"}, Rows(screen.SenseListCtrl))

        screen.MenuFilterNoCategories.PerformClick()
        ' No categories keeps Work and appends an empty entry, so the uncategorised group returns
        ' ahead of Work while Home stays hidden.
        Assert.Equal({"Work", ""}, Settings.Current.FilterCategories)
        Assert.Equal({"footer", "== " & StringTable.dv(-2135734807), "Loose", "== Work", "Report"}, Rows(screen.SenseListCtrl))

        screen.MenuFilterAllTasks.PerformClick()
        Assert.Empty(Settings.Current.FilterCategories)
        Assert.False(work.Checked)
        Assert.True(screen.MenuFilterAllTasks.Checked)
        ' All tasks empties the filter and unticks each category. The 7 rows are the footer, three
        ' dividers (no category, Home, Work) and three tasks.
        Assert.Equal(7, Rows(screen.SenseListCtrl).Length)
    End Sub

    <Fact>
    Public Sub CertainCategoriesDialogSetsTheFilter()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="x" Categories="A"/>
                               <Task Id="2" Subject="y" Categories="B"/>
                           </Tasks>)
        TaskWindowHelpers.RereadCategories()
        Dim listed As String() = Nothing
        ' The dialog is modal, so its handling is queued before the click that opens it. It
        ' records the rows, ticks row 1 (B) and confirms.
        OnNextDialog(Sub(form)
                         Dim dialog = DirectCast(form, CategoriesForm)
                         listed = Rows(dialog.SenseListCtrl)
                         DirectCast(dialog.SenseListCtrl.Item(1), SensePanelCheckboxItem).PerformCheck()
                         dialog.MenuOk.PerformClick()
                     End Sub)

        screen.MenuFilterCertainCategories.PerformClick()

        Assert.Equal({"A", "B", StringTable.dv(-2135734508)}, listed)
        Assert.Equal({"B"}, Settings.Current.FilterCategories)
        Dim checkedItems = From item In screen.MenuFilter.MenuItems.Cast(Of MenuItem)() Where item.Checked Select item.Text
        ' Confirming the dialog makes B the whole filter and ticks two fixed Filter items along
        ' with B.
        Assert.Equal({StringTable.dv(-2135734295), StringTable.dv(-2135734332), "B"}, checkedItems)
    End Sub

    <Fact>
    Public Sub AgendaShowsDueSectionsByImportanceAndDisablesTheListMenus()
        Dim today As Date = Date.Today
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="Undated"/>
                               <Task Id="2" Subject="Far" DueDate=<%= today.AddMonths(3) %>/>
                               <Task Id="3" Subject="Overdue" DueDate=<%= today.AddDays(-2) %>/>
                               <Task Id="4" Subject="Urgent" Importance="High" DueDate=<%= today %>/>
                               <Task Id="5" Subject="Next" DueDate=<%= today.AddDays(1) %>/>
                           </Tasks>)
        Dim listRows = Rows(screen.SenseListCtrl)

        screen.MenuToggle.PerformClick()
        ' In the agenda, Urgent (due today, High importance) comes before Overdue in the first
        ' section, Next has its own section, and the undated task ends the list. Far, three months
        ' out, is left out.
        Assert.Equal({"footer", "== " & StringTable.dv(-2135735252), "Urgent", "Overdue", "== " & StringTable.dv(-2135735280), "Next",
                      "== " & StringTable.dv(-2135735237), "Undated"}, Rows(screen.SenseListCtrl))
        ' In the agenda, the list-only menus are greyed out and the toggle's text changes.
        Assert.False(screen.MenuFilter.Enabled Or screen.MenuSort.Enabled Or screen.MenuGroupBy.Enabled)
        Assert.Equal(StringTable.dv(-2135735052), screen.MenuToggle.Text)

        screen.MenuToggle.PerformClick()
        ' Toggling back gives exactly the rows saved before the agenda was shown.
        Assert.Equal(listRows, Rows(screen.SenseListCtrl))
        Assert.True(screen.MenuFilter.Enabled And screen.MenuSort.Enabled And screen.MenuGroupBy.Enabled)
    End Sub

    <Fact>
    Public Sub RefreshRebuildsTheListFromTheSession()
        Dim screen = Start(<Tasks><Task Id="1" Subject="Before"/></Tasks>)
        ' The subject is changed on the session's item, not in the store file, so the new text
        ' appears only once Refresh rebuilds the list from the session.
        TaskWindowHelpers.GetOutlookSession().Tasks.Items.Item(0).Subject = "After"

        screen.MenuRefresh.PerformClick()

        Assert.Equal("After", Rows(screen.SenseListCtrl).Last())
    End Sub

    <Fact>
    Public Sub RereadCategoriesClearsOnlyOnYesAndRebuildsTheFilterMenu()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="x" Categories=<%= "Home" & CategorySeparator & "Work" %>/>
                               <Task Id="2" Subject="y" Categories="Home"/>
                           </Tasks>)
        Settings.Current.Categories.Add("Gone")

        ' No leaves the category list as it was, with Gone included even though no task uses it.
        AnswerMessageBox(DialogResult.No, AddressOf screen.MenuRereadCategories.PerformClick)
        Assert.Equal({"Gone", "Home", "Work"}, Settings.Current.Categories)

        ' Yes rebuilds the list from stored tasks alone, each name once and in order. The Filter
        ' menu shows these names after its first seven items.
        AnswerMessageBox(DialogResult.Yes, AddressOf screen.MenuRereadCategories.PerformClick)
        Assert.Equal({"Home", "Work"}, Settings.Current.Categories)
        Assert.Equal({"Home", "Work"}, From item In screen.MenuFilter.MenuItems.Cast(Of MenuItem)().Skip(7) Select item.Text)
    End Sub

    <Fact>
    Public Sub AboutBoxesShowTheLibraryAndTheProgramVersion()
        Dim screen = Start(<Tasks/>)

        ' Gives back the box's label text, which holds the program assembly's version.
        Dim about = AnswerMessageBox(DialogResult.OK, AddressOf screen.MenuAboutSenseTasks.PerformClick)

        Assert.Contains(GetType(MainScreen).Assembly.GetName().Version.ToString(), about)
        Assert.NotNull(AnswerMessageBox(DialogResult.OK, AddressOf screen.MenuAboutSenseSDK.PerformClick))
    End Sub

    <Fact>
    Public Sub ExitSavesTheSettingsThatTheNextStartReads()
        Dim screen = Start(<Tasks><Task Id="1" Subject="x"/></Tasks>)
        screen.MenuSortSubject.PerformClick()
        screen.MenuSortDesc.PerformClick()
        screen.MenuFilterNoCategories.PerformClick()
        screen.MenuGroupByCategory.PerformClick()
        screen.MenuToggle.PerformClick()

        ' Exit disposes the screen and saves the settings. keepSettings makes the next Start load
        ' that file instead of deleting it.
        screen.MenuExit.PerformClick()
        Assert.True(screen.IsDisposed)
        screen = Start(<Tasks><Task Id="1" Subject="x"/></Tasks>, keepSettings:=True)

        Assert.True(screen.MenuSortSubject.Checked And screen.MenuSortDesc.Checked And screen.MenuGroupByCategory.Checked And
                    screen.MenuFilterNoCategories.Checked)
        Assert.False(screen.MenuSortDueDate.Checked Or screen.MenuSortAsc.Checked Or screen.MenuFilterAllTasks.Checked)
        Assert.Equal(TaskView.Agenda, Settings.Current.TaskView)
        ' The saved agenda view is restored too, so the sort menu starts disabled.
        Assert.False(screen.MenuSort.Enabled)
    End Sub

    <Fact>
    Public Sub LanguageFileReplacesKeywordsAndABrokenOneChangesNothing()
        ' The language file sits beside the program, named after the current UI culture.
        Dim languageFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Globalization.CultureInfo.CurrentUICulture.Name & ".xml")
        Dim language = <language>
                           <text key=<%= StringTable.dv(-2135734398) %>>My tasks</text>
                           <text key="Due">Fällig</text>
                       </language>
        language.Save(languageFile)
        Try
            LocalizationState.InitializeSettings()
            Dim screen = Start(<Tasks/>)
            Assert.Equal("My tasks", screen.senseHeaderCtrl.Text)
            ' Translate replaces the keyword Due inside the text and then fills {0} with 3, giving
            ' Fällig am 3.
            Assert.Equal("Fällig am 3", LocalizationState.Translate("Due am {0}", New Object() {3}))

            File.WriteAllText(languageFile, "<language><text")
            LocalizationState.InitializeSettings()
            ' The truncated file does not load, and Translate then returns the text unchanged,
            ' without the earlier mapping.
            Assert.Equal("Due", LocalizationState.Translate("Due"))
        Finally
            ' The file is removed and the translations reread even when an assertion fails, so
            ' later tests run untranslated.
            File.Delete(languageFile)
            LocalizationState.InitializeSettings()
        End Try
    End Sub

End Class
