' Stand-in for Microsoft.WindowsMobile.PocketOutlook, the phone's task store. It keeps the tasks
' in Tasks.xml beside the program (README.md gives the format): the file is read when a session
' opens and written again by Add, Update and Delete.
Imports System.IO
Imports System.Xml

Namespace Microsoft.WindowsMobile.PocketOutlook

    Public Enum Importance
        Low = 0
        Normal = 1
        High = 2
    End Enum

    Public Class OutlookSession
        Implements IDisposable

        Private ReadOnly _storePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Tasks.xml")
        Private ReadOnly _items As New TaskCollection(Me, New List(Of Task))

        Public Sub New()
            If File.Exists(_storePath) Then
                For Each element As XElement In XElement.Load(_storePath).Elements("Task")
                    _items.Tasks.Add(New Task(element, Me))
                Next
            End If
        End Sub

        Public ReadOnly Property Tasks() As TaskFolder
            Get
                Return New TaskFolder(_items)
            End Get
        End Property

        Friend Sub Save()
            Dim store = <Tasks><%= From task In _items.Tasks Select task.ToXml() %></Tasks>
            store.Save(_storePath)
        End Sub

        ''' <summary>
        ''' Each change is written at once, so nothing is left to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class TaskFolder

        Private ReadOnly _items As TaskCollection

        Friend Sub New(ByVal items As TaskCollection)
            _items = items
        End Sub

        ''' <summary>
        ''' The same live collection every time, so a Sort on it holds for later readers.
        ''' </summary>
        Public ReadOnly Property Items() As TaskCollection
            Get
                Return _items
            End Get
        End Property

    End Class

    Public Class TaskCollection

        Private ReadOnly _session As OutlookSession
        Friend Tasks As List(Of Task)

        Friend Sub New(ByVal session As OutlookSession, ByVal tasks As List(Of Task))
            _session = session
            Me.Tasks = tasks
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return Tasks.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As Task
            Get
                Return Tasks(index)
            End Get
        End Property

        ''' <summary>
        ''' Stores a new task under the next free id.
        ''' </summary>
        Public Sub Add(ByVal task As Task)
            Dim all As List(Of Task) = _session.Tasks.Items.Tasks
            task.ItemId = New ItemId(If(all.Count = 0, 1, all.Max(Function(t) t.ItemId.Number) + 1))
            task.Session = _session
            all.Add(task)
            _session.Save()
        End Sub

        ''' <summary>
        ''' Every restriction the program passes is one of its hidden strings, which nothing here
        ''' can read, so none is applied: the new collection holds the same tasks.
        ''' </summary>
        Public Function Restrict(ByVal restriction As String) As TaskCollection
            Return New TaskCollection(_session, New List(Of Task)(Tasks))
        End Function

        ''' <summary>
        ''' Orders the tasks by the Task property of that name and returns True; where no property
        ''' has that name the order stays and the result is False. A date that is not set counts as
        ''' later than every date, so tasks without a due date come after the others, as the
        ''' agenda's sections expect.
        ''' </summary>
        Public Function Sort(ByVal propertyName As String, ByVal descending As Boolean) As Boolean
            Dim sortProperty = GetType(Task).GetProperty(propertyName)
            If sortProperty Is Nothing Then Return False
            Dim key As Func(Of Task, Object) = Function(t)
                                                   Dim value As Object = sortProperty.GetValue(t, Nothing)
                                                   Return If(Date.MinValue.Equals(value), Date.MaxValue, value)
                                               End Function
            Dim ordered As List(Of Task) = If(descending, Tasks.OrderByDescending(key), Tasks.OrderBy(key)).ToList()
            Tasks.Clear()
            Tasks.AddRange(ordered)
            Return True
        End Function

    End Class

    Public Class ItemId

        Friend ReadOnly Number As Integer

        Friend Sub New(ByVal number As Integer)
            Me.Number = number
        End Sub

        Public Overrides Function ToString() As String
            Return Number.ToString()
        End Function

    End Class

    Public Class Task

        Private _complete As Boolean
        Friend Session As OutlookSession

        Public Property Subject As String = String.Empty
        Public Property DateCompleted As Date
        Public Property DueDate As Date
        Public Property StartDate As Date
        Public Property Importance As Importance = Importance.Normal
        Public Property Categories As String = String.Empty
        Public Property ReminderSet As Boolean
        Public Property IsRecurring As Boolean
        Public Property ItemId As ItemId

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads a task of the store file; an attribute left out keeps its default, and a date left
        ''' out stays Date.MinValue, which is how a date that is not set reads.
        ''' </summary>
        Friend Sub New(ByVal element As XElement, ByVal session As OutlookSession)
            Me.Session = session
            ItemId = New ItemId(XmlConvert.ToInt32(element.@Id))
            Subject = If(element.@Subject, String.Empty)
            _complete = ReadFlag(element.@Complete)
            DateCompleted = ReadDate(element.@DateCompleted)
            DueDate = ReadDate(element.@DueDate)
            StartDate = ReadDate(element.@StartDate)
            If element.@Importance IsNot Nothing Then Importance = CType([Enum].Parse(GetType(Importance), element.@Importance), Importance)
            Categories = If(element.@Categories, String.Empty)
            ReminderSet = ReadFlag(element.@ReminderSet)
            IsRecurring = ReadFlag(element.@IsRecurring)
        End Sub

        ''' <summary>
        ''' Completing a task dates it today; reopening it clears that date.
        ''' </summary>
        Public Property Complete() As Boolean
            Get
                Return _complete
            End Get
            Set(ByVal value As Boolean)
                If value <> _complete Then DateCompleted = If(value, Date.Today, Date.MinValue)
                _complete = value
            End Set
        End Property

        Public Sub Update()
            Session.Save()
        End Sub

        Public Sub Delete()
            Session.Tasks.Items.Tasks.Remove(Me)
            Session.Save()
        End Sub

        Friend Function ToXml() As XElement
            Return <Task Id=<%= ItemId.ToString() %> Subject=<%= Subject %> Complete=<%= XmlConvert.ToString(Complete) %>
                       DateCompleted=<%= WriteDate(DateCompleted) %> DueDate=<%= WriteDate(DueDate) %> StartDate=<%= WriteDate(StartDate) %>
                       Importance=<%= Importance.ToString() %> Categories=<%= Categories %>
                       ReminderSet=<%= XmlConvert.ToString(ReminderSet) %> IsRecurring=<%= XmlConvert.ToString(IsRecurring) %>/>
        End Function

        Private Shared Function ReadDate(ByVal text As String) As Date
            If text Is Nothing Then Return Date.MinValue
            Return XmlConvert.ToDateTime(text, XmlDateTimeSerializationMode.Unspecified)
        End Function

        Private Shared Function ReadFlag(ByVal text As String) As Boolean
            Return text IsNot Nothing AndAlso XmlConvert.ToBoolean(text)
        End Function

        Private Shared Function WriteDate(ByVal value As Date) As String
            If value = Date.MinValue Then Return Nothing
            Return XmlConvert.ToString(value, XmlDateTimeSerializationMode.Unspecified)
        End Function

    End Class

End Namespace
