' Replacement for the maker's utility library (kalinowski_library), written from the program's callers.
Public Module FileProcedures

    ''' <summary>
    ''' One entry a line, index 0 the first line. False when the file can't be read.
    ''' </summary>
    Public Function Files_ReadArrayFromFilePath(ByVal strPath As String, ByRef strLines() As String) As Boolean
        Try
            strLines = System.IO.File.ReadAllLines(strPath)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends the text as it is, creating the file. False when it can't write.
    ''' </summary>
    Public Function Files_WriteToFile(ByVal strPath As String, ByVal strText As String) As Boolean
        Try
            System.IO.File.AppendAllText(strPath, strText)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function Files_GetFileNameToOpen(ByVal strFilter As String, ByVal strTitle As String) As String
        Return FileNameFromDialog(New System.Windows.Forms.OpenFileDialog, strFilter, strTitle)
    End Function

    Public Function Files_GetFileNameToSaveAs(ByVal strFilter As String, ByVal strTitle As String) As String
        Return FileNameFromDialog(New System.Windows.Forms.SaveFileDialog, strFilter, strTitle)
    End Function

    ''' <summary>
    ''' The chosen full path, or "" on Cancel.
    ''' </summary>
    Private Function FileNameFromDialog(ByVal Dialog As System.Windows.Forms.FileDialog, ByVal strFilter As String, ByVal strTitle As String) As String
        Dialog.Filter = strFilter
        Dialog.Title = strTitle
        If Dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return ""
        Return Dialog.FileName
    End Function

End Module
