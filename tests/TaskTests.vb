Imports System.IO
Imports System.Xml
Imports StedySoft.SenseSDK

Public Class TaskTests

    <Fact>
    Public Sub NewTaskIsStoredAndListed()
        Dim screen = Start(<Tasks><Task Id="1" Subject="Old"/></Tasks>)
        ' The edit dialog is modal, so the steps that fill and confirm it are queued before the
        ' New task click.
        OnNextDialog(Sub(form)
                         Dim dialog = DirectCast(form, TaskEditForm)
                         dialog.SubjectBox.Text = "Fresh"
                         ' The picker is ticked as well as given a value, and the stored DueDate
                         ' reads back as that day.
                         dialog.DueDatePicker.Checked = True
                         dialog.DueDatePicker.Value = New Date(2026, 5, 4)
                         dialog.MenuOk.PerformClick()
                     End Sub)

        screen.MenuNewTask.PerformClick()

        Dim stored = StoredTask("Fresh")
        Assert.Equal(New Date(2026, 5, 4), XmlConvert.ToDateTime(stored.@DueDate, XmlDateTimeSerializationMode.Unspecified))
        ' The new task gets Id 2, next after the single stored Id 1. It lists before Old because
        ' it has a due date.
        Assert.Equal("2", stored.@Id)
        Assert.Equal({"footer", "== " & StringTable.dv(-2135734398), "Fresh", "Old"}, Rows(screen.SenseListCtrl))
    End Sub

    <Fact>
    Public Sub EditingFromTheDetailDialogRebuildsTheList()
        Dim screen = Start(<Tasks><Task Id="1" Subject="Old"/></Tasks>)
        OnNextDialog(Sub(detail)
                         ' Queued from inside the detail dialog, before Edit opens the modal edit
                         ' dialog over it.
                         OnNextDialog(Sub(form)
                                          Dim edit = DirectCast(form, TaskEditForm)
                                          edit.SubjectBox.Text = "New"
                                          edit.MenuOk.PerformClick()
                                      End Sub)
                         DirectCast(detail, TaskDetailForm).MenuEdit.PerformClick()
                         Assert.True(DirectCast(detail, TaskDetailForm).WasEdited())
                         ' Closing the detail dialog after an edit makes the main screen rebuild
                         ' its list, so the last row reads New.
                         DirectCast(detail, TaskDetailForm).MenuDone.PerformClick()
                     End Sub)

        TaskItems(screen, "Old").Single().PerformClick()

        Assert.Equal("New", Rows(screen.SenseListCtrl).Last())
        Assert.NotNull(StoredTask("New"))
    End Sub

    <Fact>
    Public Sub DeletingATaskRemovesEveryCopyAndTheDividerLeftEmpty()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="Solo" Categories=<%= "A" & StringTable.dv(-2135735428) & "B" %>/>
                               <Task Id="2" Subject="Other" Categories="B"/>
                           </Tasks>)
        ' Grouping by category shows Solo under both A and B.
        screen.MenuGroupByCategory.PerformClick()
        OnNextDialog(Sub(detail)
                         ' Answers Yes to the confirmation box that Delete opens.
                         OnNextDialog(Sub(box) box.DialogResult = DialogResult.Yes)
                         DirectCast(detail, TaskDetailForm).MenuDelete.PerformClick()
                     End Sub)

        Assert.Equal({"footer", "== A", "Solo", "== B", "Solo", "Other"}, Rows(screen.SenseListCtrl))
        ' Deleting from the B copy removes both Solo rows and the A divider, which has nothing
        ' left under it.
        TaskItems(screen, "Solo").Last().PerformClick()

        Assert.Equal({"footer", "== B", "Other"}, Rows(screen.SenseListCtrl))
        Assert.Null(StoredTask("Solo"))
    End Sub

    <Fact>
    Public Sub TickingStoresTheTaskAndRestylesEveryCopy()
        Dim screen = Start(<Tasks>
                               <Task Id="1" Subject="Shared" Categories=<%= "A" & StringTable.dv(-2135735428) & "B" %>/>
                               <Task Id="2" Subject="Weekly" IsRecurring="true"/>
                           </Tasks>)
        screen.MenuGroupByCategory.PerformClick()
        Dim copies = TaskItems(screen, "Shared")

        ' Ticking one copy sets every copy On and stores Complete as true with today as
        ' DateCompleted; unticking any copy clears both.
        copies(0).PerformCheck()
        Assert.All(copies, Sub(copy) Assert.Equal(ItemStatus.On, copy.Status))
        Assert.Equal("true", StoredTask("Shared").@Complete)
        Assert.Equal(Date.Today, XmlConvert.ToDateTime(StoredTask("Shared").@DateCompleted, XmlDateTimeSerializationMode.Unspecified))

        copies(1).PerformCheck()
        Assert.All(copies, Sub(copy) Assert.Equal(ItemStatus.Off, copy.Status))
        Assert.Equal("false", StoredTask("Shared").@Complete)
        Assert.Null(StoredTask("Shared").@DateCompleted)

        ' A recurring task rebuilds the whole list.
        Dim weekly = TaskItems(screen, "Weekly").Single()
        weekly.PerformCheck()
        ' A recurring task is redrawn by rebuilding the list, so its row is a new item object,
        ' shown ticked.
        Assert.NotSame(weekly, TaskItems(screen, "Weekly").Single())
        Assert.Equal(ItemStatus.On, TaskItems(screen, "Weekly").Single().Status)
    End Sub

    <Fact>
    Public Sub ATickTheStoreRefusesIsShownAndUndone()
        Dim screen = Start(<Tasks><Task Id="1" Subject="Stuck"/></Tasks>)
        Dim item = TaskItems(screen, "Stuck").Single()
        ' A directory in the store's place makes the save fail; the error box is answered and the
        ' tick goes back to Off.
        File.Delete(StorePath)
        Directory.CreateDirectory(StorePath)
        Try
            Assert.NotNull(AnswerMessageBox(DialogResult.OK, AddressOf item.PerformCheck))
            Assert.Equal(ItemStatus.Off, item.Status)
        Finally
            ' The directory is removed so the next Start can write the store file there.
            Directory.Delete(StorePath)
        End Try
    End Sub

End Class
