Imports System.IO
Imports System.Xml.Serialization

Public Enum TaskView
    List
    Agenda
End Enum

Public Enum SortField
    Status
    Priority
    Subject
    StartDate
    DueDate
End Enum

Public Enum SortDirection
    Ascending
    Descending
End Enum

Public Enum GroupBy
    None = 0
    Category = 1
End Enum

''' <summary>
''' The user's choices, kept in Settings.xml beside the program.
''' </summary>
Public Class Settings

    Private Shared ReadOnly SettingsPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml")
    Private Shared _current As Settings

    Public TaskView As TaskView = TaskView.List
    Public ShowActive As Boolean = True
    Public ShowCompleted As Boolean = True
    Public SortBy As SortField = SortField.DueDate
    Public SortDirection As SortDirection = SortDirection.Ascending
    Public GroupBy As GroupBy = GroupBy.None
    Public Categories As New List(Of String)
    ' String.Empty stands for tasks without a category.
    Public FilterCategories As New List(Of String)

    ''' <summary>
    ''' Read from the settings file at first use; the defaults above where there is none.
    ''' </summary>
    Public Shared ReadOnly Property Current() As Settings
        Get
            If _current Is Nothing Then
                If File.Exists(SettingsPath) Then
                    Using reader As New StreamReader(SettingsPath)
                        _current = CType(New XmlSerializer(GetType(Settings)).Deserialize(reader), Settings)
                    End Using
                Else
                    _current = New Settings()
                End If
            End If
            Return _current
        End Get
    End Property

    Public Shared Sub Save()
        Using writer As New StreamWriter(SettingsPath)
            Call New XmlSerializer(GetType(Settings)).Serialize(writer, Current)
        End Using
    End Sub

End Class
