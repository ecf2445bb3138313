Imports ONCOR.Tests.TestSupport

''' <summary>
''' The assistance window, the dialogs offered to a caller, and the control file.
''' </summary>
Public Class DialogTests

    <Fact>
    Public Sub ContactForAssistance_OpensAndOKCloses()
        Dim Main As New frmONCORMain
        Main.ContactForHelpToolStripMenuItem.PerformClick()
        ' Single fails unless exactly one assistance window is open, so the menu item must open
        ' one and only one.
        Dim Help As frmONCORAssistance = Application.OpenForms.OfType(Of frmONCORAssistance)().Single()
        ' Pressing the button is expected to close and dispose the window.
        Help.Button1.PerformClick()
        Assert.True(Help.IsDisposed)
    End Sub

    <Fact>
    Public Sub CloseBaseline_ClearsTheBaselineAndTheTabs()
        Dim Main As New frmONCORMain
        ' mData is private, so reflection with NonPublic and Instance plants a loaded baseline
        ' directly on the form.
        Dim DataField = GetType(frmONCORMain).GetField("mData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        DataField.SetValue(Main, OpenBaseline("baseline.txt"))
        Main.rtbBaseline.Text = "baseline"
        Main.rtbOutput.Text = "output"
        Main.CloseBaselineToolStripMenuItem.PerformClick()
        Assert.Null(DataField.GetValue(Main))
        ' Joining both texts checks in one assertion that both boxes were emptied.
        Assert.Equal("", Main.rtbBaseline.Text & Main.rtbOutput.Text)
    End Sub

    <Fact>
    Public Sub CopySelectedText_CopiesTheSelectionOfTheFocusedBox()
        Dim Main As New frmONCORMain
        ' The form is shown and the Output tab selected so that the box can become the active
        ' control holding a selection.
        Main.Show()
        Main.tabsData.SelectedTab = Main.tabOutput
        Main.rtbOutput.Text = "PopA 0.5952"
        Main.ActiveControl = Main.rtbOutput
        ' Characters 0 to 3, "PopA", are selected; only the selection, not the whole text, should
        ' reach the clipboard.
        Main.rtbOutput.Select(0, 4)
        Main.CopySelectedTextToClipboardToolStripMenuItem.PerformClick()
        Assert.Equal("PopA", Clipboard.GetText())
        Main.Close()
    End Sub

    <Fact>
    Public Sub SelectPops_OKGivesCheckedAndCancelRaises()
        ' NPopsTotal and PopIDs are set before Show, and after Show the list holds one entry a
        ' population.
        Dim Picker As New frmSelectPops With {.NPopsTotal = 3, .PopIDs = {"PopA", "PopB", "PopC"}}
        Picker.Show()
        Assert.Equal(3, Picker.chkPops.Items.Count)
        Picker.chkPops.SetItemChecked(0, True)
        Picker.chkPops.SetItemChecked(2, True)
        Picker.cmdOK.PerformClick()
        ' UsePop has one flag a population, True where its box was checked.
        Assert.Equal({True, False, True}, Picker.UsePop)

        Dim Cancelled As New frmSelectPops With {.NPopsTotal = 3, .PopIDs = {"PopA", "PopB", "PopC"}}
        Cancelled.Show()
        Cancelled.cmdCancel.PerformClick()
        ' After Cancel, reading UsePop is expected to throw; any exception type passes.
        Assert.ThrowsAny(Of Exception)(Function() Cancelled.UsePop)
    End Sub

    <Fact>
    Public Sub WhichBaseline_AddRemoveAllAndOK()
        Dim Wizard As New frmControlWizard_WhichBaseline With {.Data = OpenBaseline("baseline.txt")}
        Wizard.Show()
        Assert.Contains("-->", Wizard.Label3.Text)
        ' Trace: PopC then PopA are added, giving (2, 0); the second PopA is refused; removing the
        ' first chosen entry, PopC, leaves (0).
        Wizard.lstPopsBaseline.SelectedIndex = 2
        Wizard.cmdAdd.PerformClick()
        Wizard.lstPopsBaseline.SelectedIndex = 0
        Wizard.cmdAdd.PerformClick()
        Wizard.lstPopsBaseline.SelectedIndex = 0
        Wizard.cmdAdd.PerformClick() 'already chosen: refused
        Wizard.lstPopsToUse.SelectedIndex = 0
        Wizard.cmdRemove.PerformClick()
        Wizard.cmdOK.PerformClick()
        Assert.Equal({0}, Wizard.BaselinePopsToUse)

        Dim All As New frmControlWizard_WhichBaseline With {.Data = OpenBaseline("baseline.txt")}
        All.Show()
        All.cmdAllBaselinePops.PerformClick()
        All.cmdOK.PerformClick()
        Assert.Equal({0, 1, 2}, All.BaselinePopsToUse)
    End Sub

    <Fact>
    Public Sub WhichLoci_AddRemoveAndOK()
        Dim Wizard As New frmControlWizard_WhichLoci With {.Data = OpenBaseline("baseline.txt")}
        Wizard.Show()
        ' Trace: Ots2, Ots3 and Ots4 are added as the selection advances, giving (1, 2, 3);
        ' removing the second chosen entry, Ots3, leaves (1, 3).
        Wizard.lstLociBaseline.SelectedIndex = 1
        Wizard.cmdAdd.PerformClick()
        Wizard.cmdAdd.PerformClick() 'the selection moved on to Ots3
        Wizard.cmdAdd.PerformClick()
        Wizard.cmdAdd.PerformClick() 'the selection stays on the last locus, already chosen: refused
        Wizard.lstLociToUse.SelectedIndex = 1
        Wizard.cmdRemove.PerformClick()
        Wizard.cmdOK.PerformClick()
        Assert.True(Wizard.blnOK)
        Assert.Equal({1, 3}, Wizard.LociToUse)

        Dim All As New frmControlWizard_WhichLoci With {.Data = OpenBaseline("baseline.txt")}
        All.Show()
        ' All loci are chosen in baseline order, so adding Ots1 again changes nothing.
        All.cmdAllLoci.PerformClick()
        All.lstLociBaseline.SelectedIndex = 0
        All.cmdAdd.PerformClick() 'already chosen: refused
        All.cmdOK.PerformClick()
        Assert.Equal({0, 1, 2, 3}, All.LociToUse)
    End Sub

    <Fact>
    Public Sub BaselineN_ConstantSizeShowsTheBoxAndOKConfirms()
        Dim Wizard As New frmControlWizard_BaselineN
        Wizard.Show()
        ' Same-as-baseline is the default, and the size box shows only while Constant size is
        ' checked.
        Assert.True(Wizard.btnSameAsBaseline.Checked)
        Assert.False(Wizard.txtBaselineN.Visible)
        Wizard.btnConstantSize.Checked = True
        Assert.True(Wizard.txtBaselineN.Visible)
        Wizard.btnSameAsBaseline.Checked = True
        Assert.False(Wizard.txtBaselineN.Visible)
        Wizard.cmdOK.PerformClick()
        Assert.True(Wizard.blnOK)
    End Sub

    <Fact>
    Public Sub ReadCONTROLFile_ProportionsAndRescaledCounts()
        Dim Data As CBaselineMixture = OpenBaseline("baseline.txt")
        Assert.True(Data.ReadCONTROLFile(DataPath("fishery.txt")))
        Assert.Equal("Fishery proportions", Data.strFisheryID)
        ' Proportions are kept in baseline population order.
        Assert.Equal({0.5, 0.3, 0.2}, Data.MixtureProportionsParametric)

        Dim Result As Boolean
        ' A file of counts raises a question: Yes rescales each count by their total, so PopA
        ' holds half and PopC a sixth, while No refuses the file.
        WithAnswers(Sub() Result = Data.ReadCONTROLFile(DataPath("fishery_counts.txt")), Press("Yes"))
        Assert.True(Result)
        Assert.Equal(0.5, Data.MixtureProportionsParametric(0), 9)
        Assert.Equal(1 / 6, Data.MixtureProportionsParametric(2), 9)
        WithAnswers(Sub() Result = Data.ReadCONTROLFile(DataPath("fishery_counts.txt")), Press("No"))
        Assert.False(Result)
        ' a proportion that is not a number: the file is not opened
        Dim strPath As String = Path.Combine(TempFolder(), "fishery.txt")
        ' The value "half" cannot be read as a number, so the whole file is refused.
        File.WriteAllText(strPath, "Fishery" & vbLf & "PopA" & vbTab & "0.5" & vbLf & "PopB" & vbTab & "half" & vbLf & "PopC" & vbTab & "0.5" & vbLf)
        WithAnswers(Sub() Result = Data.ReadCONTROLFile(strPath), Press("OK"))
        Assert.False(Result)
    End Sub

End Class
