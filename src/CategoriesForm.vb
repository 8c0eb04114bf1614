Imports StedySoft.SenseSDK

''' <summary>
''' Dialog that picks the categories the list shows: OK stores the ticked ones in
''' Settings.Current.FilterCategories and saves them; Cancel changes nothing.
''' </summary>
Public Class CategoriesForm
    Inherits Form

    ''' <summary>
    ''' The header is docked to the top at 25 pixels high, and the list fills whatever is left below
    ''' it; the order of the Controls.Add calls at the end of New depends on these dock settings.
    ''' </summary>
    Private ReadOnly senseHeaderCtrl As New SenseHeaderControl With {.Dock = DockStyle.Top, .Height = 25}
    Friend ReadOnly SenseListCtrl As New SenseListControl With {.Dock = DockStyle.Fill}
    Friend WithEvents MenuOk As New MenuItem
    Friend WithEvents MenuCancel As New MenuItem

    Public Sub New()
        senseHeaderCtrl.Text = LocalizationState.Translate(StringTable.dv(-2135734513))
        Text = senseHeaderCtrl.Text
        MenuOk.Text = LocalizationState.Translate("OK")
        MenuCancel.Text = LocalizationState.Translate("Cancel")
        Menu = New MainMenu(New MenuItem() {MenuOk, MenuCancel})

        ' String.Empty stands for tasks without a category, as for the main window's No categories
        ' item.
        For Each category As String In Settings.Current.Categories.Concat({String.Empty})
            Dim item As New SensePanelCheckboxItem()
            item.PrimaryText = If(category = String.Empty, LocalizationState.Translate(StringTable.dv(-2135734508)), category)
            ' Tag keeps the raw category, including String.Empty for the no-category item, so OK
            ' stores the real value and never the translated text that is shown.
            item.Tag = category
            item.ProcessEntireButton = True
            ' An item starts ticked only when the saved filter already names its category.
            item.Status = If(Settings.Current.FilterCategories.Contains(category), ItemStatus.On, ItemStatus.Off)
            SenseListCtrl.AddItem(item)
        Next

        ClientSize = New Size(240, 268)
        ' WinForms docks the control added last first, so adding the Fill list before the Top
        ' header gives the header its 25 pixels and the list the rest; reversed, the list would
        ' take the whole area under the header.
        Controls.Add(SenseListCtrl)
        Controls.Add(senseHeaderCtrl)
    End Sub

    Private Sub MenuOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuOk.Click
        ' The filter is rebuilt from scratch, so a saved category that is no longer in
        ' Settings.Current.Categories drops out of the filter here.
        Settings.Current.FilterCategories.Clear()
        For inx As Integer = 0 To SenseListCtrl.Count - 1
            ' Every item added in New is a SensePanelCheckboxItem, so this cast holds.
            Dim item As SensePanelCheckboxItem = DirectCast(SenseListCtrl.Item(inx), SensePanelCheckboxItem)
            If item.Status = ItemStatus.On Then
                Settings.Current.FilterCategories.Add(CStr(item.Tag))
            End If
        Next
        ' Save writes the whole Settings.Current object, not just the filter.
        Settings.Save()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub MenuCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCancel.Click
        ' Nothing is copied back, so ticks changed in the list are lost and the saved filter stays
        ' as it was.
        DialogResult = DialogResult.Cancel
    End Sub

End Class
