''' <summary>
''' Test data, and answers to the modal windows that the program shows while a test runs: a timer
''' hands each visible window to the next answer until one takes it.
''' </summary>
Public Class TestSupport

    Public Shared Function DataPath(ByVal strName As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(TestSupport).Assembly.Location), "data", strName)
    End Function

    Public Shared Function OpenBaseline(ByVal strName As String) As CBaselineMixture
        Dim Data As New CBaselineMixture
        Assert.True(Data.ReadGENEPOPFile(DataPath(strName)))
        Return Data
    End Function

    ''' <summary>
    ''' A new folder holding copies of the named data files.
    ''' </summary>
    Public Shared Function TempFolder(ParamArray strNames() As String) As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(strFolder)
        For Each strName As String In strNames
            File.Copy(DataPath(strName), Path.Combine(strFolder, strName))
        Next
        Return strFolder
    End Function

    ''' <summary>
    ''' Runs the action while the answers, in order, take the windows it shows. A message box that
    ''' no answer is left for is closed and fails the test.
    ''' </summary>
    Public Shared Sub WithAnswers(ByVal Action As Action, ParamArray Answers() As Func(Of Form, Boolean))
        Dim Pending As New Queue(Of Func(Of Form, Boolean))(Answers)
        Dim Unexpected As String = ""
        Dim Ticker As New Timer With {.Interval = 100}
        AddHandler Ticker.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If Not f.Visible Then Continue For
                    If Pending.Count > 0 AndAlso Pending.Peek()(f) Then
                        Pending.Dequeue()
                        Return
                    End If
                    If Pending.Count = 0 AndAlso f.GetType().Name.Contains("MessageBox") Then
                        Unexpected &= TextOf(f) & " "
                        PressButton(f, "OK", "Yes", "No", "Cancel")
                    End If
                Next
            End Sub
        Ticker.Start()
        Try
            Action()
        Finally
            Ticker.Stop()
            Ticker.Dispose()
        End Try
        Assert.Equal("", Unexpected)
        Assert.Empty(Pending)
    End Sub

    ''' <summary>
    ''' Presses the button of a message box, or of a file dialog ("Open" takes its preset FileName).
    ''' </summary>
    Public Shared Function Press(ByVal strButton As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   If Not f.GetType().Name.Contains("MessageBox") AndAlso f.GetType().Name <> "DialogForm" Then Return False
                   Return PressButton(f, strButton)
               End Function
    End Function

    ''' <summary>
    ''' Hands a window of type T to the action.
    ''' </summary>
    Public Shared Function Fill(Of T As Form)(ByVal Action As Action(Of T)) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   If Not TypeOf f Is T Then Return False
                   Action(CType(f, T))
                   Return True
               End Function
    End Function

    Private Shared Function PressButton(ByVal f As Form, ParamArray strTexts() As String) As Boolean
        For Each b As Button In AllControls(f).OfType(Of Button)()
            If strTexts.Contains(b.Text.Replace("&", "")) Then
                b.PerformClick()
                Return True
            End If
        Next
        Return False
    End Function

    Private Shared Function TextOf(ByVal f As Form) As String
        Return f.Text & ": " & String.Join(" ", AllControls(f).Select(Function(c) c.Text))
    End Function

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

End Class
