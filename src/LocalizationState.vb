Imports System.IO

Partial Public NotInheritable Class LocalizationState

#Region " Paths/Members "

    Private Shared SettingsReader As TextReader = Nothing
    Private Shared XmlSettings As XElement = Nothing

#End Region

#Region " Properties "

    ' Global UI culture information
    Private Shared CurrentUICulture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentUICulture

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Runs once, before the first use of any shared member. An exception here leaves the type
    ''' unusable for the rest of the run.
    ''' </summary>
    Shared Sub New()
        InitializeSettings()
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Reads the language file named after the UI culture beside the program, for example
    ''' de-DE.xml, whose entries read &lt;text key="keyword"&gt;translation&lt;/text&gt;. Without one, or
    ''' with one that can't be read, the texts stay as they are; nothing here throws.
    ''' </summary>
    Friend Shared Sub InitializeSettings()
        XmlSettings = Nothing
        Try
            Dim languageFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, CurrentUICulture.Name & ".xml")
            If File.Exists(languageFile) Then
                SettingsReader = New StreamReader(languageFile)
                XmlSettings = XElement.Load(SettingsReader)
            End If
        Catch ex As Exception
            XmlSettings = Nothing
        Finally
            If SettingsReader IsNot Nothing Then SettingsReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces each keyword of the language file that stands in the text by its translation.
    ''' </summary>
    Public Shared Function Translate(ByVal text As String) As String
        If XmlSettings IsNot Nothing Then
            For Each entry As XElement In From element In XmlSettings.Elements() Where element.@key <> String.Empty
                text = text.Replace(entry.@key, entry.Value)
            Next
        End If
        Return text
    End Function

    Public Shared Function Translate(ByVal text As String, ByVal args As Object()) As String
        Return String.Format(Translate(text), args)
    End Function

#End Region

End Class
