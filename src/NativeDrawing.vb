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

End Class
