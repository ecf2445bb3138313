Option Explicit On 

Public Class frmSelectPops
    'This form is designed to be used by the simulate genotypes routine to determine
    'the source populations for the simulated individuals, in the case of a hybrid
    'zone simulation.
    '
    'Some declarations
    Dim mPopIDs() As String
    Dim mNPopsTotal As Integer
    Dim mNPopsToUse As Integer
    Dim mblnUsePop() As Boolean
    'mblnUsePop indicates whether to use a given pop in the
    'simulation.  True means the pop is to be used as a source
    'pop; false means that it isn't.
    Public blnOK As Boolean

    ''' <summary>
    ''' NPopsTotal and PopIDs must be set before the form is shown, and PopIDs needs at least
    ''' NPopsTotal entries.
    ''' </summary>
    Private Sub frmSelectPop_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Does whatever needs to be done when the form first loads
        '
        ReDim mblnUsePop(mNPopsTotal - 1)
        blnOK = False
        '
        chkPops.Items.Clear()
        Dim i As Integer
        For i = 0 To mNPopsTotal - 1
            chkPops.Items.Add(mPopIDs(i))
        Next

    End Sub

    Public ReadOnly Property UsePop() As Boolean()
        Get
            ' Readable only after OK. Cancel or closing the window leaves blnOK False and raises
            ' error 9999.
            If Not blnOK Then Err.Raise(9999)
            UsePop = mblnUsePop
        End Get
    End Property

    Public WriteOnly Property NPopsTotal() As Integer
        Set(ByVal Value As Integer)
            mNPopsTotal = Value
        End Set
    End Property
    Public WriteOnly Property PopIDs() As String()
        Set(ByVal Value As String())
            mPopIDs = Value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim i As Integer
        blnOK = True
        ' Checked indices match mblnUsePop because Load adds the IDs in array order. Entries are
        ' only set True, so this relies on Load's ReDim leaving the array all False.
        For Each i In chkPops.CheckedIndices
            mblnUsePop(i) = True
        Next
        mNPopsToUse = chkPops.CheckedIndices.Count
        Me.Close()
    End Sub

    Public ReadOnly Property NPopsToUse() As Integer
        Get
            ' Error 9999 unless OK was clicked, as for UsePop.
            If Not blnOK Then Err.Raise(9999)
            NPopsToUse = mNPopsToUse
        End Get
    End Property

    Private Sub cmdAllBaselinePops_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllBaselinePops.Click
        Dim i As Integer
        For i = 0 To mNPopsTotal - 1
            chkPops.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        blnOK = False
        mNPopsToUse = mNPopsTotal
        Me.Close()
    End Sub
End Class
