<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainScreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu = New System.Windows.Forms.MainMenu()
        Me.MenuToggle = New System.Windows.Forms.MenuItem()
        Me.MenuMenu = New System.Windows.Forms.MenuItem()
        Me.MenuNewTask = New System.Windows.Forms.MenuItem()
        Me.MenuRefresh = New System.Windows.Forms.MenuItem()
        Me.SeparatorAfterRefresh = New System.Windows.Forms.MenuItem()
        Me.MenuGroupBy = New System.Windows.Forms.MenuItem()
        Me.MenuGroupByCategory = New System.Windows.Forms.MenuItem()
        Me.MenuFilter = New System.Windows.Forms.MenuItem()
        Me.MenuFilterActive = New System.Windows.Forms.MenuItem()
        Me.MenuFilterCompleted = New System.Windows.Forms.MenuItem()
        Me.MenuFilterCertainCategories = New System.Windows.Forms.MenuItem()
        Me.FilterSeparator = New System.Windows.Forms.MenuItem()
        Me.MenuFilterAllTasks = New System.Windows.Forms.MenuItem()
        Me.MenuFilterNoCategories = New System.Windows.Forms.MenuItem()
        Me.MenuSort = New System.Windows.Forms.MenuItem()
        Me.MenuSortStatus = New System.Windows.Forms.MenuItem()
        Me.MenuSortPriority = New System.Windows.Forms.MenuItem()
        Me.MenuSortSubject = New System.Windows.Forms.MenuItem()
        Me.MenuSortStartDate = New System.Windows.Forms.MenuItem()
        Me.MenuSortDueDate = New System.Windows.Forms.MenuItem()
        Me.SortSeparatorAfterDueDate = New System.Windows.Forms.MenuItem()
        Me.MenuSortAsc = New System.Windows.Forms.MenuItem()
        Me.MenuSortDesc = New System.Windows.Forms.MenuItem()
        Me.SeparatorBeforeSettings = New System.Windows.Forms.MenuItem()
        Me.MenuSettings = New System.Windows.Forms.MenuItem()
        Me.MenuRereadCategories = New System.Windows.Forms.MenuItem()
        Me.MenuAbout = New System.Windows.Forms.MenuItem()
        Me.MenuAboutSenseSDK = New System.Windows.Forms.MenuItem()
        Me.MenuAboutSenseTasks = New System.Windows.Forms.MenuItem()
        Me.MenuDonate = New System.Windows.Forms.MenuItem()
        Me.MenuExit = New System.Windows.Forms.MenuItem()
        Me.senseHeaderCtrl = New StedySoft.SenseSDK.SenseHeaderControl()
        Me.SenseListCtrl = New StedySoft.SenseSDK.SenseListControl()
        Dim separatorAfterCompleted As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'separatorAfterCompleted
        '
        separatorAfterCompleted.Text = StringTable.dv(-2135736028)
        '
        'mainMenu
        '
        Me.mainMenu.MenuItems.Add(Me.MenuToggle)
        Me.mainMenu.MenuItems.Add(Me.MenuMenu)
        '
        'MenuToggle
        '
        Me.MenuToggle.Text = StringTable.dv(-2135736020)
        '
        'MenuMenu
        '
        Me.MenuMenu.MenuItems.Add(Me.MenuNewTask)
        Me.MenuMenu.MenuItems.Add(Me.MenuRefresh)
        Me.MenuMenu.MenuItems.Add(Me.SeparatorAfterRefresh)
        Me.MenuMenu.MenuItems.Add(Me.MenuGroupBy)
        Me.MenuMenu.MenuItems.Add(Me.MenuFilter)
        Me.MenuMenu.MenuItems.Add(Me.MenuSort)
        Me.MenuMenu.MenuItems.Add(Me.SeparatorBeforeSettings)
        Me.MenuMenu.MenuItems.Add(Me.MenuSettings)
        Me.MenuMenu.MenuItems.Add(Me.MenuAbout)
        Me.MenuMenu.MenuItems.Add(Me.MenuExit)
        Me.MenuMenu.Text = StringTable.dv(-2135736045)
        '
        'MenuNewTask
        '
        Me.MenuNewTask.Text = StringTable.dv(-2135736058)
        '
        'MenuRefresh
        '
        Me.MenuRefresh.Text = StringTable.dv(-2135736055)
        '
        'SeparatorAfterRefresh
        '
        Me.SeparatorAfterRefresh.Text = StringTable.dv(-2135736028)
        '
        'MenuGroupBy
        '
        Me.MenuGroupBy.MenuItems.Add(Me.MenuGroupByCategory)
        Me.MenuGroupBy.Text = StringTable.dv(-2135735941)
        '
        'MenuGroupByCategory
        '
        Me.MenuGroupByCategory.Text = StringTable.dv(-2135735958)
        '
        'MenuFilter
        '
        Me.MenuFilter.MenuItems.Add(Me.MenuFilterActive)
        Me.MenuFilter.MenuItems.Add(Me.MenuFilterCompleted)
        Me.MenuFilter.MenuItems.Add(separatorAfterCompleted)
        Me.MenuFilter.MenuItems.Add(Me.MenuFilterCertainCategories)
        Me.MenuFilter.MenuItems.Add(Me.FilterSeparator)
        Me.MenuFilter.MenuItems.Add(Me.MenuFilterAllTasks)
        Me.MenuFilter.MenuItems.Add(Me.MenuFilterNoCategories)
        Me.MenuFilter.Text = StringTable.dv(-2135735971)
        '
        'MenuFilterActive
        '
        Me.MenuFilterActive.Text = StringTable.dv(-2135735986)
        '
        'MenuFilterCompleted
        '
        Me.MenuFilterCompleted.Text = StringTable.dv(-2135734595)
        '
        'MenuFilterCertainCategories
        '
        Me.MenuFilterCertainCategories.Text = StringTable.dv(-2135734633)
        '
        'FilterSeparator
        '
        Me.FilterSeparator.Text = StringTable.dv(-2135736028)
        '
        'MenuFilterAllTasks
        '
        Me.MenuFilterAllTasks.Text = StringTable.dv(-2135734644)
        '
        'MenuFilterNoCategories
        '
        Me.MenuFilterNoCategories.Text = StringTable.dv(-2135734532)
        '
        'MenuSort
        '
        Me.MenuSort.MenuItems.Add(Me.MenuSortStatus)
        Me.MenuSort.MenuItems.Add(Me.MenuSortPriority)
        Me.MenuSort.MenuItems.Add(Me.MenuSortSubject)
        Me.MenuSort.MenuItems.Add(Me.MenuSortStartDate)
        Me.MenuSort.MenuItems.Add(Me.MenuSortDueDate)
        Me.MenuSort.MenuItems.Add(Me.SortSeparatorAfterDueDate)
        Me.MenuSort.MenuItems.Add(Me.MenuSortAsc)
        Me.MenuSort.MenuItems.Add(Me.MenuSortDesc)
        Me.MenuSort.Text = StringTable.dv(-2135734552)
        '
        'MenuSortStatus
        '
        Me.MenuSortStatus.Text = StringTable.dv(-2135734566)
        '
        'MenuSortPriority
        '
        Me.MenuSortPriority.Text = StringTable.dv(-2135734577)
        '
        'MenuSortSubject
        '
        Me.MenuSortSubject.Text = StringTable.dv(-2135736078)
        '
        'MenuSortStartDate
        '
        Me.MenuSortStartDate.Text = StringTable.dv(-2135734722)
        '
        'MenuSortDueDate
        '
        Me.MenuSortDueDate.Text = StringTable.dv(-2135734737)
        '
        'SortSeparatorAfterDueDate
        '
        Me.SortSeparatorAfterDueDate.Text = StringTable.dv(-2135736028)
        '
        'MenuSortAsc
        '
        Me.MenuSortAsc.Text = StringTable.dv(-2135734754)
        '
        'MenuSortDesc
        '
        Me.MenuSortDesc.Text = StringTable.dv(-2135734770)
        '
        'SeparatorBeforeSettings
        '
        Me.SeparatorBeforeSettings.Text = StringTable.dv(-2135736028)
        '
        'MenuSettings
        '
        Me.MenuSettings.MenuItems.Add(Me.MenuRereadCategories)
        Me.MenuSettings.Text = StringTable.dv(-2135734657)
        '
        'MenuRereadCategories
        '
        Me.MenuRereadCategories.Text = StringTable.dv(-2135734674)
        '
        'MenuAbout
        '
        Me.MenuAbout.MenuItems.Add(Me.MenuAboutSenseSDK)
        Me.MenuAbout.MenuItems.Add(Me.MenuAboutSenseTasks)
        Me.MenuAbout.MenuItems.Add(Me.MenuDonate)
        Me.MenuAbout.Text = StringTable.dv(-2135734714)
        '
        'MenuAboutSenseSDK
        '
        Me.MenuAboutSenseSDK.Text = StringTable.dv(-2135734710)
        '
        'MenuAboutSenseTasks
        '
        Me.MenuAboutSenseTasks.Text = StringTable.dv(-2135734339)
        '
        'MenuDonate
        '
        Me.MenuDonate.Text = StringTable.dv(-2135734358)
        '
        'MenuExit
        '
        Me.MenuExit.Text = StringTable.dv(-2135734369)
        '
        'senseHeaderCtrl
        '
        Me.senseHeaderCtrl.Dock = System.Windows.Forms.DockStyle.Top
        Me.senseHeaderCtrl.Location = New System.Drawing.Point(0, 0)
        Me.senseHeaderCtrl.Name = StringTable.dv(-2135735796)
        Me.senseHeaderCtrl.Size = New System.Drawing.Size(240, 25)
        Me.senseHeaderCtrl.TabIndex = 1
        Me.senseHeaderCtrl.Text = StringTable.dv(-2135734398)
        '
        'SenseListCtrl
        '
        Me.SenseListCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SenseListCtrl.IsSecondaryScrollType = False
        Me.SenseListCtrl.Location = New System.Drawing.Point(0, 25)
        Me.SenseListCtrl.MinimumMovement = 15
        Me.SenseListCtrl.Name = StringTable.dv(-2135735721)
        Me.SenseListCtrl.ShowScrollIndicator = True
        Me.SenseListCtrl.Size = New System.Drawing.Size(240, 243)
        Me.SenseListCtrl.Springback = 0.0!
        Me.SenseListCtrl.TabIndex = 2
        Me.SenseListCtrl.ThreadSleep = 100
        Me.SenseListCtrl.TopIndex = 0
        Me.SenseListCtrl.Velocity = 0.9!
        '
        'MainScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.SenseListCtrl)
        Me.Controls.Add(Me.senseHeaderCtrl)
        Me.Menu = Me.mainMenu
        Me.Name = StringTable.dv(-2135734282)
        Me.Text = StringTable.dv(-2135734339)
        Me.ResumeLayout(False)

    End Sub

    Private mainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuMenu As System.Windows.Forms.MenuItem
    Friend WithEvents MenuToggle As System.Windows.Forms.MenuItem
    Friend WithEvents senseHeaderCtrl As StedySoft.SenseSDK.SenseHeaderControl
    Friend WithEvents SenseListCtrl As StedySoft.SenseSDK.SenseListControl
    Friend WithEvents MenuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFilter As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFilterAllTasks As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFilterActive As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFilterCompleted As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSort As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSortStatus As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSortPriority As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSortSubject As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSortStartDate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSortDueDate As System.Windows.Forms.MenuItem
    Friend WithEvents SortSeparatorAfterDueDate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSortAsc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSortDesc As System.Windows.Forms.MenuItem
    Friend WithEvents SeparatorAfterRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents SeparatorBeforeSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuNewTask As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAboutSenseSDK As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAboutSenseTasks As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDonate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuGroupBy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuGroupByCategory As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRereadCategories As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFilterNoCategories As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFilterCertainCategories As System.Windows.Forms.MenuItem
    Friend WithEvents FilterSeparator As System.Windows.Forms.MenuItem

End Class
