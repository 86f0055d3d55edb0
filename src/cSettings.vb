Imports System.IO

''' <summary>
''' Liest und schreibt Einstellungen in der INI-Datei sINI_File (Abschnitte [Name], Zeilen Schlüssel=Wert).
''' Abschnitts- und Schlüsselnamen werden ohne Beachtung der Groß-/Kleinschreibung verglichen.
''' </summary>
Public Module cSettings
    Public sINI_File As String = ""
    ' Wird bei einem fehlgeschlagenen Schreibvorgang gesetzt; der Aufrufer setzt es zurück.
    Public bError As Boolean

    ''' <summary>
    ''' Anwendungsdatenordner des Benutzers mit Unterordner selnoTor, mit abschließendem Trennzeichen.
    ''' </summary>
    Public Function GetAppDataPath() As String
        Dim sPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "selnoTor")

        Try
            Directory.CreateDirectory(sPath)
        Catch
        End Try

        Return sPath & Path.DirectorySeparatorChar
    End Function

    Public Function GetIniItem(ByVal sKey As String, ByVal sSection As String) As String
        Dim sLines As List(Of String) = ReadLines()
        Dim iKey As Integer = FindItem(sLines, sKey, sSection, 0)

        If iKey < 0 Then
            Return ""
        End If

        Return sLines(iKey).Substring(sLines(iKey).IndexOf("="c) + 1).Trim()
    End Function

    Public Sub WriteIniItem(ByVal sKey As String, ByVal sValue As String, ByVal sSection As String)
        Dim iSectionEnd As Integer

        Try
            Dim sLines As List(Of String) = ReadLines()
            Dim iKey As Integer = FindItem(sLines, sKey, sSection, iSectionEnd)

            If iKey >= 0 Then
                sLines(iKey) = sKey & "=" & sValue
            ElseIf iSectionEnd >= 0 Then
                sLines.Insert(iSectionEnd, sKey & "=" & sValue)
            Else
                sLines.Add("[" & sSection & "]")
                sLines.Add(sKey & "=" & sValue)
            End If

            File.WriteAllLines(sINI_File, sLines)
        Catch
            bError = True
        End Try
    End Sub

    Private Function ReadLines() As List(Of String)
        If File.Exists(sINI_File) Then
            Return New List(Of String)(File.ReadAllLines(sINI_File))
        End If

        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Gibt die Zeile des Schlüssels im Abschnitt zurück, sonst -1. iSectionEnd erhält die Zeile hinter
    ''' dem letzten Eintrag des Abschnitts, oder -1, wenn der Abschnitt fehlt.
    ''' </summary>
    Private Function FindItem(ByVal sLines As List(Of String), ByVal sKey As String, ByVal sSection As String, ByRef iSectionEnd As Integer) As Integer
        Dim bInSection As Boolean = False
        Dim sLine As String

        iSectionEnd = -1
        For i As Integer = 0 To sLines.Count - 1
            sLine = sLines(i).Trim()
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                bInSection = String.Equals(sLine.Substring(1, sLine.Length - 2).Trim(), sSection, StringComparison.OrdinalIgnoreCase)
                If bInSection Then iSectionEnd = i + 1
            ElseIf bInSection AndAlso sLine <> "" Then
                iSectionEnd = i + 1
                If sLine.Contains("=") AndAlso String.Equals(sLine.Substring(0, sLine.IndexOf("="c)).Trim(), sKey, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            End If
        Next

        Return -1
    End Function
End Module
