' Stand-in for Microsoft.WindowsCE.Forms, the phone's message window. No other program can reach
' a window here, so this also plays the sending program: FindWindow looks a window up by its Text,
' as the phone's FindWindow does, and SendMessage hands a message to the window with that handle.
Namespace Microsoft.WindowsCE.Forms

    Public Structure Message
        Public HWnd As IntPtr
        Public Msg As Integer
        Public WParam As IntPtr
        Public LParam As IntPtr
        Public Result As IntPtr

        Public Shared Function Create(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wparam As IntPtr, ByVal lparam As IntPtr) As Message
            Return New Message With {.HWnd = hWnd, .Msg = msg, .WParam = wparam, .LParam = lparam}
        End Function
    End Structure

    Public Class MessageWindow

        Private Shared ReadOnly Windows As New List(Of MessageWindow)
        Private ReadOnly _hwnd As IntPtr

        Public Property Text As String

        Public Sub New()
            Windows.Add(Me)
            _hwnd = New IntPtr(Windows.Count)
        End Sub

        Public ReadOnly Property Hwnd() As IntPtr
            Get
                Return _hwnd
            End Get
        End Property

        Protected Overridable Sub WndProc(ByRef m As Message)
        End Sub

        ''' <summary>
        ''' The handle of the newest window with this text, or IntPtr.Zero where there is none.
        ''' </summary>
        Public Shared Function FindWindow(ByVal text As String) As IntPtr
            Dim window As MessageWindow = Windows.LastOrDefault(Function(w) w.Text = text)
            Return If(window Is Nothing, IntPtr.Zero, window.Hwnd)
        End Function

        Public Shared Sub SendMessage(ByRef m As Message)
            Windows(m.HWnd.ToInt32() - 1).WndProc(m)
        End Sub

    End Class

End Namespace
