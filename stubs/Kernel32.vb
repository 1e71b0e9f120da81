' Stands in for kernel32's GetPrivateProfileString / WritePrivateProfileString (Windows INI files).
Imports System.IO
Imports System.Text

Module Kernel32
    ''' <summary>
    ''' The file is read and written as Latin-1 whatever the system code page, whereas the Windows
    ''' profile functions use the system's ANSI code page.
    ''' </summary>
    Private ReadOnly Ansi As Encoding = Encoding.GetEncoding(28591)

    ' Index of the key's line, or -1; s = section header line (-1 if absent), e = end of the section.
    Private Function Achar(l As List(Of String), sec As String, key As String, ByRef s As Integer, ByRef e As Integer) As Integer
        s = -1 : e = l.Count
        For i As Integer = 0 To l.Count - 1
            Dim t As String = l(i).Trim
            If t.StartsWith("[") AndAlso t.Contains("]") Then
                If s >= 0 Then e = i : Exit For
                If String.Equals(t.Substring(1, t.IndexOf("]") - 1).Trim, Trim(sec), StringComparison.OrdinalIgnoreCase) Then s = i
            End If
        Next
        If s < 0 OrElse key Is Nothing Then Return -1
        For i As Integer = s + 1 To e - 1
            If Not l(i).TrimStart.StartsWith(";") AndAlso l(i).Contains("=") AndAlso
                String.Equals(l(i).Substring(0, l(i).IndexOf("=")).Trim, key.Trim, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A Nothing key gives the default here, where Windows copies every key name of the section
    ''' into the buffer; only double quotes around a value are stripped, though Windows also strips
    ''' single ones.
    ''' </summary>
    Function GetPrivateProfileString(sec As String, key As String, def As String, ByRef buffer As String, size As Integer, arquivo As String) As Integer
        Dim v As String = If(def, "").Trim
        Dim s, e As Integer
        If File.Exists(arquivo) Then
            Dim l As New List(Of String)(File.ReadAllLines(arquivo, Ansi))
            Dim k As Integer = Achar(l, sec, key, s, e)
            If k >= 0 Then v = l(k).Substring(l(k).IndexOf("=") + 1).Trim
        End If
        If v.Length > 1 AndAlso v.StartsWith("""") AndAlso v.EndsWith("""") Then v = v.Substring(1, v.Length - 2)
        v = Left(v, Math.Max(size - 1, 0))
        buffer = v & vbNullChar
        Return v.Length
    End Function

    Function WritePrivateProfileString(sec As String, key As String, valor As String, arquivo As String) As Integer
        Try
            Dim l As New List(Of String)
            If File.Exists(arquivo) Then l.AddRange(File.ReadAllLines(arquivo, Ansi))
            Dim s, e As Integer
            Dim k As Integer = Achar(l, sec, key, s, e)
            If key Is Nothing Then
                If s >= 0 Then l.RemoveRange(s, e - s)
            ElseIf k >= 0 Then
                If valor Is Nothing Then l.RemoveAt(k) Else l(k) = key.Trim & "=" & valor
            ElseIf valor IsNot Nothing Then
                If s < 0 Then l.Add("[" & sec.Trim & "]") : s = l.Count - 1 : e = l.Count
                Do While e > s + 1 AndAlso l(e - 1).Trim = ""
                    e -= 1
                Loop
                l.Insert(e, key.Trim & "=" & valor)
            End If
            File.WriteAllLines(arquivo, l, Ansi)
            Return 1
        Catch
            Return 0
        End Try
    End Function
End Module
