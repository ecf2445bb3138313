' Replacement for the maker's utility library (kalinowski_library), written from the program's callers.
Public Module Strings

    ''' <summary>
    ''' strToken gets the text before the first delimiter and strLine keeps what follows it, so the
    ''' next call gives the next field. A line with no delimiter is returned whole and leaves "".
    ''' Delimiters are named "TAB" or "SPACE"; "" is unused.
    ''' </summary>
    Public Sub Strings_GetNextString(ByRef strLine As String, ByRef strToken As String, ByVal Delimiter1 As String,
            Optional ByVal Delimiter2 As String = "", Optional ByVal Delimiter3 As String = "",
            Optional ByVal Delimiter4 As String = "", Optional ByVal Delimiter5 As String = "",
            Optional ByVal Delimiter6 As String = "")
        Dim FirstPosition As Integer = -1, FirstLength As Integer
        For Each strName As String In New String() {Delimiter1, Delimiter2, Delimiter3, Delimiter4, Delimiter5, Delimiter6}
            If strName = "" Then Continue For
            Dim strDelimiter As String = strName
            If strName = "TAB" Then strDelimiter = vbTab
            If strName = "SPACE" Then strDelimiter = " "
            Dim Position As Integer = strLine.IndexOf(strDelimiter)
            If Position <> -1 AndAlso (FirstPosition = -1 OrElse Position < FirstPosition) Then
                FirstPosition = Position
                FirstLength = strDelimiter.Length
            End If
        Next
        If FirstPosition = -1 Then
            strToken = strLine
            strLine = ""
        Else
            strToken = strLine.Substring(0, FirstPosition)
            strLine = strLine.Substring(FirstPosition + FirstLength)
        End If
    End Sub

    Public Function Strings_FileNameFromPath(ByVal strPath As String) As String
        Return System.IO.Path.GetFileName(strPath.Replace("\", "/"))
    End Function

End Module
