Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms
Imports StedySoft.Services
Imports StedySoft.Data
Imports StedySoft.UserInterface

Public NotInheritable Class TaskMessageWindow
    Inherits MessageWindow

#Region " ShowWindow Constants "

    Private Const SW_MINIMIZE As Integer = 6

#End Region

#Region " ShowWindow Implementation "

    <DllImport("coredll.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal hwndPrev As Integer) As Integer
    End Function

    <DllImport("coredll.dll")> _
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ' This title is what a FindWindow lookup by name matches, so changing it changes what such
        ' lookups find.
        MyBase.Text = "SenseTasks Message Window"
    End Sub

#End Region

#Region " Functions "

    ' Capture messages recived in the object message queue.
    Protected Overrides Sub WndProc(ByRef m As Microsoft.WindowsCE.Forms.Message)

        ' 1024 is WM_USER. Messages 1024 to 1027 are private codes that other programs send to
        ' this window.
        Select Case m.Msg

            ' Display or hide the main form.
            Case 1024

                ' Prevent thread access exception
                TaskWindowHelpers.CreateMainForm()

                ' Check the value of wParam to determine the show state (maximized, minimized...).
                If m.WParam.ToInt32 = 1 Then
                    ShowWindow(TaskWindowHelpers.MainForm().Handle, SW_MINIMIZE)
                Else : TaskWindowHelpers.MainForm().BringToFront()
                End If

            ' Open the task passed in lParam.
            Case 1025

                ' IntPtr.ToString gives the lParam number as decimal text, so the task is
                ' identified by that number, for example 42 becomes "42".
                TaskWindowHelpers.OpenTask(m.LParam.ToString)

                ' Check the value of wParam to determine the show state (maximized, minimized...).
                If m.WParam.ToInt32 = 1 Then
                    ShowWindow(TaskWindowHelpers.MainForm().Handle, SW_MINIMIZE)
                Else : TaskWindowHelpers.MainForm().BringToFront()
                End If

            Case 1027

                Try

                    ' The cast does not check the range, so any integer is accepted as a view.
                    ' Failures are swallowed so the window keeps running.
                    Dim view = CType(m.LParam.ToInt32, SenseTasks.TaskView)

                    ' Change the startup view.
                    SenseTasks.Settings.Current.TaskView = view

                    TaskWindowHelpers.MainForm().UpdateTaskViewMenu()
                    TaskWindowHelpers.MainForm().RefreshTaskList()

                Catch ex As Exception

                End Try

            Case 1026
                ' The low bit is set on the handle before the call. The handle goes through CInt,
                ' so it must fit in 32 bits.
                SetForegroundWindow(CType(CULng(CInt(TaskWindowHelpers.MainForm().Handle)) Or 1, IntPtr))

        End Select

        ' Call the MessageWindow class default wndproc method.
        MyBase.WndProc(m)

    End Sub

#End Region

End Class
