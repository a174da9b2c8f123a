''' <summary>
''' Checks the wizard's first two steps: what shows on opening, the listing of found files by type,
''' and adding files from the clipboard, including refusals.
''' </summary>
Public Class WizardTests
    <Fact>
    Public Sub StartShowsStepOneAloneAndMakesMergeFolder()
        ' Built without Start, so the real Documents folder is used and the Merge folder is made
        ' there.
        Using form As New frmMergeWizard
            form.Show()
            Assert.Equal({form.tpChooseType}, ShownPages(form))
            Assert.False(form.btnNext.Enabled)
            ' The Merge folder is made in the program's folder in Documents.
            Assert.Equal("Merge", Path.GetFileName(Globals.Paths.MergePath))
            ' Two levels up from Merge is My Documents.
            Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Path.GetDirectoryName(Path.GetDirectoryName(Globals.Paths.MergePath)))
            Assert.True(Directory.Exists(Globals.Paths.MergePath))
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingTypeListsFoundFilesOfThatType()
        Using form = Start()
            ' The contents "x" do not keep a file off the list; only the type chosen decides which
            ' file appears.
            WriteFile("Exp1.txt", "x")
            WriteFile("Rev1.txt", "x")
            ChooseType(form, "Expenditure")
            Assert.Equal({form.tpAddFiles}, ShownPages(form))
            Assert.Contains("exp1.txt", ListedNames(form))
            Assert.DoesNotContain("rev1.txt", ListedNames(form))
        End Using
    End Sub

    <Fact>
    Public Sub AddFilesTakesClipboardDropAndRefusesOtherType()
        Using form = Start()
            ChooseType(form, "Expenditure")
            form.btnClear.PerformClick()
            ' With the list cleared and the clipboard empty, releasing the mouse adds nothing, so
            ' the one name after the drop belongs to the dropped file.
            Clipboard.Clear()
            ClickList(form)
            Dim dropped = WriteFile("expDropped.txt", "x")
            Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, {dropped}))
            ClickList(form)
            ' Names are listed in lower case.
            Assert.Equal({"expdropped.txt"}, ListedNames(form))

            Using boxes As New MessageBoxes
                ' A file named as revenue is refused by type, and the file already listed is
                ' refused as a duplicate; each opens a box and leaves the list as it was.
                For Each refused In {WriteFile("revOther.txt", "x"), dropped}
                    Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, {refused}))
                    ClickList(form)
                Next
                Assert.Equal({"This file is not an Expenditure file.", "You cannot add an item that is already in the list."}, boxes.Texts)
            End Using
            Assert.Equal({"expdropped.txt"}, ListedNames(form))
        End Using
    End Sub
End Class
