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

End Module
