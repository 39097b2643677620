' Reads one key's string value from an INI file section into the caller's ByRef variable, cutting
' the API's fixed buffer at its null terminator; the public wrapper also logs the key and value
' when debug mode is on.
Partial Public Class Outladdin

    Private Function GetPPS(ByVal IniFile As String, ByVal IniSection As String, ByVal IniKey As String, ByRef ReturnStr As String)

        Dim i As Integer
        ' Values longer than this 1024-character buffer are cut short by the API.
        Dim tmpStr As String = Space(1024)
        Dim [Default] As String = ""

        i = GetPrivateProfileStringA(IniSection, IniKey, [Default], tmpStr, Len(tmpStr), IniFile)

        ' Keeps the text before the first null; a missing key copies the empty default, so the
        ' null is at position 1 and the result is empty.
        ReturnStr = Trim(Left(tmpStr, InStr(tmpStr, Chr(0)) - 1))

    End Function

    Public Function OBSALINReadBigIni(ByVal IniFile As String, ByVal IniSection As String, ByVal IniKey As String, ByRef ReturnStr As String)

        GetPPS(IniFile, IniSection, IniKey, ReturnStr)
        If bDebugMode Then dfile.WriteLine("IniRead: " & IniKey & " = " & ReturnStr)

    End Function

End Class
