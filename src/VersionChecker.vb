Public NotInheritable Class VersionChecker

#Region " Members "

    ' True when a version value was found in the registry.
    Private Shared _found As Boolean
    ' The installed version read from the registry.
    Private Shared _version As Version = Nothing
    ' True when the version supports the optional file and the file exists.
    Private Shared _fileExists As Boolean

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Any early Return leaves _found False and _fileExists False.
    ''' </summary>
    Shared Sub New()
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        Dim value As Object

        Try
            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("")
            If key Is Nothing Then
                Return
            End If

            value = key.GetValue("")
            If value Is Nothing Then
                value = key.GetValue("")
            End If
        Catch ex As Exception
            Return
        Finally
            If key IsNot Nothing Then key.Close()
        End Try

        If value Is Nothing Then
            _found = False
        Else
            _found = True
            Dim index As Integer
            Dim text As String = CStr(value)

            ' Keep only the version number before the first space.
            index = text.IndexOf(" "c)
            ' A leading space (index 0) leaves the text unchanged. "2.1.3 beta" becomes "2.1.3".
            If index > 0 Then
                text = text.Substring(0, index)
            End If

            Try
                ' Version needs two to four numeric parts. If parsing fails, _found stays True
                ' while _version stays Nothing.
                _version = New Version(text)
            Catch ex As Exception
                Return
            End Try

            ' A version read as "1.8" has Build -1, so it compares below 1.8.0 and skips the file
            ' check.
            If _version >= New Version(1, 8, 0) Then
                Try
                    If System.IO.File.Exists("") Then
                        _fileExists = True
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

#End Region

#Region " Functions "

    Public Shared Function VersionFound() As Boolean
        Return _found
    End Function

    Public Shared Function FileExists() As Boolean
        Return _fileExists
    End Function

    ''' <summary>
    ''' Starts the optional file where it exists.
    ''' </summary>
    Public Shared Sub StartFile()
        If _fileExists Then
            Process.Start("")
        End If
    End Sub

#End Region

End Class
