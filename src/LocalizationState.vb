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

End Class
