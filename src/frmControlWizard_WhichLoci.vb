''' <summary>
''' Lets the user choose which baseline loci to use. LociToUse holds positions into Data.LocusIDs
''' that match lstLociToUse row for row, and NLoci counts the filled slots. Data must be set before
''' the form loads. Add, All and Remove change the list and the array together. OK trims the array
''' and sets blnOK, while Cancel empties it, and the caller reads the result after the form closes.
''' </summary>
Public Class frmControlWizard_WhichLoci

    Public Data As CBaselineMixture
    Public NLoci As Integer
    Public LociToUse(999) As Integer
    Public blnOK As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmControlWizard_WhichLoci_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim IDX As Integer

        ' Fills the left list in the same order as Data.LocusIDs, so a selected index there is
        ' also the locus position stored in LociToUse.
        For IDX = 0 To Data.NLoci - 1
            lstLociBaseline.Items.Add(Data.LocusIDs(IDX))
        Next IDX
        blnOK = False

        ' Unused slots hold -1, which is never a valid list index.
        For IDX = 0 To 999
            LociToUse(IDX) = -1
        Next IDX

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        blnOK = True
        ' Shrinks the array to exactly NLoci entries; with NLoci of 0 this leaves an empty array.
        ReDim Preserve LociToUse(NLoci - 1)

        Me.Close()
    End Sub

    Private Sub cmdAllLoci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllLoci.Click

        Dim IDX As Integer

        NLoci = Data.NLoci
        ' Replaces any earlier picks with every locus in order, e.g. 3 loci give {0, 1, 2}.
        ReDim LociToUse(NLoci - 1)
        lstLociToUse.Items.Clear()
        For IDX = 0 To Data.NLoci - 1
            LociToUse(IDX) = IDX
            lstLociToUse.Items.Add(Data.LocusIDs(IDX))
        Next IDX

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Dim TempIDX As Integer
        TempIDX = lstLociBaseline.SelectedIndex
        If (TempIDX = -1) Then
            Beep()
            Exit Sub
        End If
        'Move selected item in baseline list down
        If TempIDX < lstLociBaseline.Items.Count - 1 Then
            lstLociBaseline.SelectedIndex = TempIDX + 1
        End If
        ' A locus already chosen is refused, so LociToUse never needs more slots than there are
        ' loci, even after All.
        If Array.IndexOf(LociToUse, TempIDX, 0, NLoci) <> -1 Then
            Beep()
            Exit Sub
        End If
        NLoci = NLoci + 1
        'Add the new locus to LociToUse
        LociToUse(NLoci - 1) = TempIDX
        With lstLociToUse
            .Items.Add(Data.LocusIDs(TempIDX))
            .SelectedIndex = NLoci - 1
        End With

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        blnOK = False
        NLoci = 0
        ' LociToUse becomes Nothing here, along with a zero count.
        Erase LociToUse
        Me.Close()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click

        Dim TempIDX As Integer
        Dim IDX As Integer

        TempIDX = lstLociToUse.SelectedIndex
        If (TempIDX = -1) Then
            Beep()
            Exit Sub
        End If
        lstLociToUse.Items.RemoveAt(TempIDX)
        If NLoci > 0 Then
            If TempIDX < NLoci - 1 Then
                lstLociToUse.SelectedIndex = TempIDX
            End If
            ' After removing the last row, the new last row is selected; removing the only row
            ' sets -1, which clears the selection.
            If TempIDX = NLoci - 1 Then
                lstLociToUse.SelectedIndex = NLoci - 2
            End If
        End If
        ' Shifts later entries left to close the gap, e.g. {4, 7, 9} with index 1 removed becomes
        ' {4, 9, -1} and NLoci 2.
        For IDX = TempIDX To NLoci - 2
            LociToUse(IDX) = LociToUse(IDX + 1)
        Next IDX
        LociToUse(NLoci - 1) = -1
        NLoci = NLoci - 1

    End Sub

End Class
