Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D

Public NotInheritable Class NativeDrawing

#Region " Graphics Functions Implementation "

    Private Declare Function GetDC Lib "coredll.dll" (ByVal hWnd As IntPtr) As IntPtr
    Private Declare Function SelectObject Lib "coredll.dll" (ByVal hdc As IntPtr, ByVal hgdiobj As IntPtr) As IntPtr
    Private Declare Function DeleteObject Lib "coredll.dll" (ByVal hObject As IntPtr) As Boolean
    ''' <summary>
    ''' lpRect is passed ByRef so DrawText can write the rectangle back.
    ''' </summary>
    Private Declare Function DrawText Lib "coredll.dll" (ByVal hdc As IntPtr, ByVal lpStr As String, ByVal nCount As Integer, ByRef lpRect As NativeRect, ByVal wFormat As Integer) As Integer

    ''' <summary>
    ''' Field order must match the Win32 RECT layout (left, top, right, bottom), because DrawText
    ''' takes it by reference.
    ''' </summary>
    Private Structure NativeRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
        ''' <summary>
        ''' Copies the edges of a Rectangle, so Right and Bottom are Left+Width and Top+Height.
        ''' </summary>
        Public Sub New(ByVal r As Rectangle)
            Me.Left = r.Left
            Me.Top = r.Top
            Me.Bottom = r.Bottom
            Me.Right = r.Right
        End Sub
    End Structure

#End Region

#Region " Functions "

    ''' <summary>
    ''' The name of the store's Task property that the list is sorted by.
    ''' </summary>
    Public Shared Function SortColumn(ByVal field As SortField) As String
        Select Case field
            Case SortField.Status
                Return "Complete"
            Case SortField.Priority
                Return "Importance"
            Case SortField.Subject
                Return "Subject"
            Case SortField.StartDate
                Return "StartDate"
            Case Else
                Return "DueDate"
        End Select
    End Function

    ''' <summary>
    ''' The image of that name from the program's resources, or Nothing where there is none.
    ''' </summary>
    Public Shared Function LoadImage(ByVal name As String) As Image
        Return TryCast(AppResources.GetResourceManager().GetObject(name, AppResources.GetCulture()), Image)
    End Function

    ''' <summary>
    ''' Brings a rebuilt list back to its first item.
    ''' </summary>
    Public Shared Sub ScrollToTop(ByVal list As StedySoft.SenseSDK.SenseListControl)
        list.TopIndex = 0
    End Sub

#End Region

End Class
