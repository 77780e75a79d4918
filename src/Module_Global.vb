Imports OpenQA.Selenium.Chrome

''' <summary>
''' What the whole program shares: the one browser driver and its options, and the settings file
''' with its ini reader and writer (managed code, so it runs where kernel32's ini calls don't).
''' </summary>
Module Module_Global
    Public driver1 As ChromeDriver
    Public chromeOptions1 As New ChromeOptions
    Public FilePath As String = IO.Path.Combine(Application.StartupPath, "setting.ini")

    ''' <summary>
    ''' The key's name when the line is "key=value", else Nothing.
    ''' </summary>
    Private Function IniKey(line As String) As String
        If line.Contains("=") Then Return line.Substring(0, line.IndexOf("=")).Trim()
        Return Nothing
    End Function

    Private Function IsSection(line As String, section As String) As Boolean
        Return String.Equals(line.Trim(), "[" & section & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The key's value in [section], or defaultValue when the file, the section or the key is missing.
    ''' </summary>
    Public Function readini(file As String, section As String, key As String, defaultValue As String) As String
        If Not IO.File.Exists(file) Then Return defaultValue
        Dim inSection = False
        For Each line In IO.File.ReadAllLines(file)
            If line.Trim().StartsWith("[") Then
                inSection = IsSection(line, section)
            ElseIf inSection AndAlso String.Equals(IniKey(line), key, StringComparison.OrdinalIgnoreCase) Then
                Return line.Substring(line.IndexOf("=") + 1).Trim()
            End If
        Next
        Return defaultValue
    End Function

    ''' <summary>
    ''' Replaces the key's value in [section], or adds the key (and the section) when missing. Every
    ''' other line is kept.
    ''' </summary>
    Public Sub writeini(file As String, section As String, key As String, value As String)
        Dim lines As New List(Of String)
        If IO.File.Exists(file) Then lines.AddRange(IO.File.ReadAllLines(file))
        Dim insertAt = -1
        For i = 0 To lines.Count - 1
            If lines(i).Trim().StartsWith("[") Then
                If insertAt >= 0 Then Exit For
                If IsSection(lines(i), section) Then insertAt = i + 1
            ElseIf insertAt >= 0 AndAlso String.Equals(IniKey(lines(i)), key, StringComparison.OrdinalIgnoreCase) Then
                lines(i) = key & "=" & value
                IO.File.WriteAllLines(file, lines)
                Exit Sub
            ElseIf insertAt >= 0 AndAlso lines(i).Trim() <> "" Then
                insertAt = i + 1
            End If
        Next
        If insertAt < 0 Then
            lines.Add("[" & section & "]")
            insertAt = lines.Count
        End If
        lines.Insert(insertAt, key & "=" & value)
        IO.File.WriteAllLines(file, lines)
    End Sub
End Module
