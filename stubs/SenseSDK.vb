' Stand-in for StedySoft.SenseSDK, the phone UI library: a header, a list that draws its items and
' takes taps, and the message and about boxes. It has only the members the program calls, drawn
' plainly with Windows Forms.
Namespace StedySoft.SenseSDK

    Public Enum ItemStatus
        Off
        [On]
    End Enum

    Public Enum SenseMessageBoxButtons
        YesNo
    End Enum

    Public Class SenseHeaderControl
        Inherits Control

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.ActiveCaption)
            TextRenderer.DrawText(e.Graphics, Text, New Font(Font, FontStyle.Bold), ClientRectangle, SystemColors.ActiveCaptionText, TextFormatFlags.VerticalCenter)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

    End Class

    ''' <summary>
    ''' Draws its items in rows from TopIndex down; the wheel and the scroll bar move TopIndex. A
    ''' tap on a checkbox item's box (or anywhere on it, with ProcessEntireButton) flips its Status;
    ''' a tap elsewhere on an item raises the item's OnClick.
    ''' </summary>
    Public Class SenseListControl
        Inherits Control

        Public Interface ISenseListItem
            Property Tag() As Object
        End Interface

        Private Const RowHeight As Integer = 40
        Private Const BoxWidth As Integer = 24
        Private ReadOnly _items As New List(Of ISenseListItem)
        Private ReadOnly _scrollBar As New VScrollBar With {.Dock = DockStyle.Right, .LargeChange = 1}
        Private _updating As Integer

        Public Property IsSecondaryScrollType As Boolean
        Public Property MinimumMovement As Integer
        Public Property ShowScrollIndicator As Boolean
        Public Property Springback As Single
        Public Property ThreadSleep As Integer
        Public Property Velocity As Single

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
            Controls.Add(_scrollBar)
            AddHandler _scrollBar.ValueChanged, Sub() TopIndex = _scrollBar.Value
        End Sub

        Public Property TopIndex() As Integer
            Get
                Return _scrollBar.Value
            End Get
            Set(ByVal value As Integer)
                _scrollBar.Value = Math.Max(0, Math.Min(value, _scrollBar.Maximum))
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As ISenseListItem
            Get
                Return _items(index)
            End Get
        End Property

        Public Sub BeginUpdate()
            _updating += 1
        End Sub

        Public Sub EndUpdate()
            _updating -= 1
            ItemsChanged()
        End Sub

        Public Sub Clear()
            _items.Clear()
            ItemsChanged()
        End Sub

        Public Sub AddItem(ByVal listItem As ISenseListItem)
            _items.Add(listItem)
            Renumber(_items.Count - 1)
            ItemsChanged()
        End Sub

        Public Sub RemoveItem(ByVal listItem As ISenseListItem)
            Dim from As Integer = _items.IndexOf(listItem)
            _items.Remove(listItem)
            Renumber(from)
            ItemsChanged()
        End Sub

        ''' <summary>
        ''' Numbers the checkbox items from the given place on by their place in the list.
        ''' </summary>
        Private Sub Renumber(ByVal from As Integer)
            For index As Integer = Math.Max(0, from) To _items.Count - 1
                Dim checkbox = TryCast(_items(index), SensePanelCheckboxItem)
                If checkbox IsNot Nothing Then checkbox.Index = index
            Next
        End Sub

        ''' <summary>
        ''' Fits the scroll bar to the list; between BeginUpdate and EndUpdate that waits for EndUpdate.
        ''' </summary>
        Private Sub ItemsChanged()
            If _updating > 0 Then Return
            _scrollBar.Maximum = Math.Max(0, _items.Count - 1)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            TopIndex -= Math.Sign(e.Delta)
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            Dim index As Integer = TopIndex + e.Y \ RowHeight
            If index >= _items.Count Then Return
            Dim checkbox = TryCast(_items(index), SensePanelCheckboxItem)
            If checkbox IsNot Nothing AndAlso (checkbox.ProcessEntireButton OrElse e.X < BoxWidth) Then
                checkbox.PerformCheck()
            ElseIf checkbox IsNot Nothing Then
                checkbox.PerformClick()
            ElseIf TypeOf _items(index) Is SensePanelButtonItem Then
                DirectCast(_items(index), SensePanelButtonItem).PerformClick()
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.Window)
            Dim width As Integer = ClientSize.Width - _scrollBar.Width
            Dim small As New Font(Font.FontFamily, Font.Size * 0.85F)
            For index As Integer = TopIndex To _items.Count - 1
                Dim row As New Rectangle(0, (index - TopIndex) * RowHeight, width, RowHeight)
                If row.Top > ClientSize.Height Then Exit For
                Dim listItem As ISenseListItem = _items(index)
                If TypeOf listItem Is SensePanelDividerItem Then
                    g.FillRectangle(SystemBrushes.ControlDark, row)
                    TextRenderer.DrawText(g, DirectCast(listItem, SensePanelDividerItem).Text, New Font(Font, FontStyle.Bold), row, SystemColors.ControlLightLight, TextFormatFlags.VerticalCenter)
                ElseIf TypeOf listItem Is SensePanelButtonItem Then
                    Dim button = DirectCast(listItem, SensePanelButtonItem)
                    TextRenderer.DrawText(g, button.Text, Font, row, SystemColors.HotTrack, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
                    If button.ShowSeparator Then g.DrawLine(SystemPens.ControlDark, row.Left, row.Bottom - 1, row.Right, row.Bottom - 1)
                Else
                    Dim checkbox = DirectCast(listItem, SensePanelCheckboxItem)
                    ControlPaint.DrawCheckBox(g, 4, row.Top + 12, 16, 16, If(checkbox.Status = ItemStatus.On, ButtonState.Checked, ButtonState.Normal))
                    If checkbox.Thumbnail IsNot Nothing Then g.DrawImage(checkbox.Thumbnail, BoxWidth, row.Top + 12, 16, 16)
                    TextRenderer.DrawText(g, checkbox.PrimaryText, Font, New Point(BoxWidth + 20, row.Top + 3), SystemColors.WindowText)
                    TextRenderer.DrawText(g, checkbox.SecondaryText, small, New Point(BoxWidth + 20, row.Top + 21), SystemColors.GrayText)
                    g.DrawLine(SystemPens.ControlLight, row.Left, row.Bottom - 1, row.Right, row.Bottom - 1)
                End If
            Next
        End Sub

    End Class

    Public Class SensePanelDividerItem
        Implements SenseListControl.ISenseListItem

        Public Property Text As String
        Public Property Tag As Object Implements SenseListControl.ISenseListItem.Tag

    End Class

    Public Class SensePanelButtonItem
        Implements SenseListControl.ISenseListItem

        Public Event OnClick(ByVal sender As Object)

        Public Property Text As String
        Public Property Tag As Object Implements SenseListControl.ISenseListItem.Tag
        Public Property ShowSeparator As Boolean

        Friend Sub PerformClick()
            RaiseEvent OnClick(Me)
        End Sub

    End Class

    Public Class SensePanelCheckboxItem
        Implements SenseListControl.ISenseListItem

        Public Event OnClick(ByVal sender As Object)
        Public Event OnStatusChanged(ByVal sender As Object, ByVal oldValue As ItemStatus)

        Public Property Tag As Object Implements SenseListControl.ISenseListItem.Tag
        ''' <summary>
        ''' The item's place in its list, kept by the list.
        ''' </summary>
        Public Property Index As Integer
        Public Property PrimaryText As String
        Public Property SecondaryText As String
        Public Property Thumbnail As Image
        Public Property Status As ItemStatus
        Public Property ProcessEntireButton As Boolean

        Friend Sub PerformClick()
            RaiseEvent OnClick(Me)
        End Sub

        Friend Sub PerformCheck()
            Dim oldValue As ItemStatus = Status
            Status = If(Status = ItemStatus.On, ItemStatus.Off, ItemStatus.On)
            RaiseEvent OnStatusChanged(Me, oldValue)
        End Sub

    End Class

    Public NotInheritable Class SenseMessageBox

        Public Shared Function Show(ByVal text As String, ByVal caption As String) As DialogResult
            Return ShowBox(text, caption, DialogResult.OK)
        End Function

        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As SenseMessageBoxButtons) As DialogResult
            Return ShowBox(text, caption, DialogResult.Yes, DialogResult.No)
        End Function

        Private Shared Function ShowBox(ByVal text As String, ByVal caption As String, ByVal ParamArray answers As DialogResult()) As DialogResult
            Using box As New Form With {.Text = caption, .ClientSize = New Size(240, 120), .FormBorderStyle = FormBorderStyle.FixedDialog, _
                                        .MinimizeBox = False, .MaximizeBox = False, .StartPosition = FormStartPosition.CenterParent}
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
                For Each answer As DialogResult In answers.Reverse()
                    buttons.Controls.Add(New Button With {.Text = answer.ToString(), .DialogResult = answer})
                Next
                box.Controls.Add(New Label With {.Text = text, .Dock = DockStyle.Fill, .Padding = New Padding(6)})
                box.Controls.Add(buttons)
                Return box.ShowDialog()
            End Using
        End Function

    End Class

    Public NotInheritable Class SenseAboutBox

        Public Shared Sub Show()
            SenseMessageBox.Show("This is the stand-in for the phone UI library; the library's own about box is not here.", "About")
        End Sub

    End Class

End Namespace
