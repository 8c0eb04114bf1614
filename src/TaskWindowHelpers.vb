Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms
Imports StedySoft.Services
Imports StedySoft.Data
Imports StedySoft.UserInterface

Friend Module TaskWindowHelpers

#Region " Private Or Protected - Members/Functions/Classes "

#Region " ShowWindow Implementation "

    ''' <summary>
    ''' Returns the handle narrowed to Integer, or zero when no window matches.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    End Function

    <DllImport("coredll.dll")> _
    Private Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

#End Region

    ''' <summary>
    ''' Created when the module is first used, and kept for the life of the process.
    ''' </summary>
    Private OutlookSession As New Microsoft.WindowsMobile.PocketOutlook.OutlookSession
    ''' <summary>
    ''' Stays Nothing until the main screen is created.
    ''' </summary>
    Private _senseMainScreen As SenseTasks.MainScreen = Nothing

#End Region

    ''' <summary>
    ''' Starts the program on its main screen.
    ''' </summary>
    Public Sub Main()
        CreateMainForm()
        Application.Run(MainForm())
    End Sub

    Public Function GetOutlookSession() As Microsoft.WindowsMobile.PocketOutlook.OutlookSession
        Return OutlookSession
    End Function

    ''' <summary>
    ''' The message window calls this on every message, so the main screen is created only once.
    ''' </summary>
    Public Sub CreateMainForm()
        If _senseMainScreen Is Nothing Then
            _senseMainScreen = New SenseTasks.MainScreen()
        End If
    End Sub

    Public Function MainForm() As SenseTasks.MainScreen
        Return _senseMainScreen
    End Function

    ''' <summary>
    ''' Shows the task whose ItemId is the given number in its detail dialog, then rebuilds the
    ''' main list.
    ''' </summary>
    Public Sub OpenTask(ByVal id As String)
        Dim tasks = OutlookSession.Tasks.Items
        For inx As Integer = 0 To tasks.Count - 1
            If tasks.Item(inx).ItemId.ToString() = id Then
                Dim taskForm As New TaskDetailForm(tasks.Item(inx))
                taskForm.Owner = MainForm()
                taskForm.ShowDialog()
                Exit For
            End If
        Next
        MainForm().RefreshTaskList()
    End Sub

    ''' <summary>
    ''' Reads the categories of every task into the settings, each once, and rebuilds the
    ''' category filter menu.
    ''' </summary>
    Public Sub RereadCategories()
        Dim tasks = OutlookSession.Tasks.Items
        For inx As Integer = 0 To tasks.Count - 1
            For Each category As String In TaskCategories.GetCategories(tasks.Item(inx))
                If Not Settings.Current.Categories.Contains(category) Then
                    Settings.Current.Categories.Add(category)
                End If
            Next
        Next
        Settings.Save()
        MainForm().RebuildCategoryMenu()
    End Sub

End Module
