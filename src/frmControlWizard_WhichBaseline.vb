' A dialog for building an ordered list of baseline populations drawn from Data. Load lists every
' Data.PopIDs entry and fills BaselinePopsToUse with -1. Add, add-all and Remove keep lstPopsToUse
' in step with the first NBaselinePopsToUse entries of BaselinePopsToUse. Each of those entries is
' an index into Data.PopIDs. OK trims the array to exactly that count. Cancel resets the count to
' zero and sets the array to Nothing.
Option Explicit On 
Public Class frmControlWizard_WhichBaseline
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This must be assigned before the form is shown, because Load reads it.
    ''' </summary>
    Public Data As CBaselineMixture
    ''' <summary>
    ''' Counts the valid leading entries of BaselinePopsToUse; slots past this count hold -1 or are
    ''' unused.
    ''' </summary>
    Public NBaselinePopsToUse As Integer
    Public BaselinePopsToUse(999) As Integer  ' this is the value of I for the population to be used.  
    Public blnOK As Boolean

    Private Sub frmControlWizard_WhichBaseline_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim I As Integer

        For I = 0 To Data.NPops - 1
            lstPopsBaseline.Items.Add(Data.PopIDs(I))
        Next

        blnOK = False

        For I = 0 To 999
            BaselinePopsToUse(I) = -1
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        blnOK = True
        ' Trims the array to the chosen count, so three picks give length 3, and no picks give an
        ' empty array.
        ReDim Preserve BaselinePopsToUse(0 To NBaselinePopsToUse - 1)
        Me.Close()

    End Sub

    Private Sub cmdAllBaselinePops_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllBaselinePops.Click

        Dim I As Integer
        Dim NBasePops As Integer = Data.NPops
        Dim PopIDs() As String = Data.PopIDs

        NBaselinePopsToUse = NBasePops

        ' ReDim without Preserve drops any earlier picks, so the result is every population in
        ' Data's own order.
        ReDim BaselinePopsToUse(0 To NBaselinePopsToUse - 1)

        lstPopsToUse.Items.Clear()

        For I = 0 To NBasePops - 1
            BaselinePopsToUse(I) = I
            lstPopsToUse.Items.Add(PopIDs(I))
        Next I

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Dim IAdd As Integer
        Dim I As Integer

        IAdd = lstPopsBaseline.SelectedIndex

        If IAdd = -1 Then
            Beep()
            Exit Sub
        End If

        ' increment the box so they can add several populations easily
        If IAdd < lstPopsBaseline.Items.Count - 1 Then
            ' The selection moves on before the duplicate check, so it advances even when the add
            ' is rejected.
            lstPopsBaseline.SelectedIndex = IAdd + 1
        End If

        ' check to make sure that popn is not already selected
        For I = 0 To NBaselinePopsToUse - 1
            ' A list index can be compared with the stored values because lstPopsBaseline was
            ' filled in Data.PopIDs order.
            If IAdd = BaselinePopsToUse(I) Then
                Beep()
                Exit Sub
            End If
        Next I

        ' If not then add it.
        NBaselinePopsToUse += 1
        ' Capacity comes from the 1000 slots Load prepared.
        BaselinePopsToUse(NBaselinePopsToUse - 1) = IAdd

        With lstPopsToUse
            .Items.Add(Data.PopIDs(IAdd))                       ' add the text
            .SelectedIndex = NBaselinePopsToUse - 1
        End With

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        blnOK = False
        NBaselinePopsToUse = 0
        BaselinePopsToUse = Nothing
        Me.Close()

    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim I As Integer
        Dim Iremove As Integer = lstPopsToUse.SelectedIndex

        If Iremove = -1 Then
            Beep()
            Exit Sub
        End If

        ' remove the selected text from the list of things to use
        lstPopsToUse.Items.RemoveAt(Iremove)

        ' Keep the selection at the same position, or move it up one when the last item was removed.
        If NBaselinePopsToUse > 0 Then
            If Iremove < NBaselinePopsToUse - 1 Then lstPopsToUse.SelectedIndex = Iremove
            ' When only one item remained, this sets the selection to -1, which leaves nothing
            ' selected.
            If Iremove = NBaselinePopsToUse - 1 Then lstPopsToUse.SelectedIndex = NBaselinePopsToUse - 2
        End If

        ' Entries after the removed one shift down one slot, so [4,7,9] with the middle item
        ' removed becomes [4,9,-1] and the count drops to 2.
        For I = Iremove To NBaselinePopsToUse - 2
            BaselinePopsToUse(I) = BaselinePopsToUse(I + 1)
        Next I

        BaselinePopsToUse(NBaselinePopsToUse - 1) = -1
        NBaselinePopsToUse -= 1

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub
End Class
