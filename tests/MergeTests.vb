''' <summary>
''' Drives the wizard from start to finish on revenue and expenditure files written to a new
''' Documents folder. Each test picks a type, checks files on the list and clicks Next. It then
''' reads the totals, the pages shown, the saved merged file or the message boxes. Start resets the
''' shared state before each test, and MessageBoxes answers any box the merge or save opens so that
''' a test is not held by a modal box.
''' </summary>
Public Class MergeTests
    ''' <summary>
    ''' Merges two revenue files and leaves the wizard on its results page, ready for the tests of
    ''' totals, saving and printing.
    ''' </summary>
    Private Shared Function MergeRevenue() As frmMergeWizard
        Dim form = Start()
        ' Worked totals: the last amounts of the 5120 and 5190 lines here and in Rev2 (123.45 −
        ' 1.00 + 100.00) give the 222.45 shown for 5120-5190. The 5200 line in Rev2 falls outside
        ' that range, and the 5600 lines give 500.00 + 0.07 = 500.07.
        WriteFile("Rev1.txt", "2024010001110005120000000-000000004500 000000012345",
                              "2024010001110005600000000 000000010000 000000050000",
                              "2024010001110005190000000 000000000000-000000000100")
        WriteFile("Rev2.txt", "2024010001110005120000000-000000001000 000000010000",
                              "2024010001110005600000000 000000000000 000000000007",
                              "2024010001110005200000000 000000000005 000000000999")
        ChooseType(form, "Revenue")
        MergeFiles(form, "rev1.txt", "rev2.txt")
        Return form
    End Function

    <Fact>
    Public Sub MergingExpenditureFilesShowsTotals()
        Using form = Start()
            ' The last amounts of the 5210 lines and the 5299 line (123.45 − 5.00 + 100.55 + 1.00)
            ' make the 220 for the 5200s. The 5600 lines give 200.00 + 30.00 = 230, and the 1000
            ' line counts in neither total.
            WriteFile("Exp1.txt", "20240100011100052100000000000000000 000000100000 000000002000 000000012345",
                                  "20240100011100056000000000000000000 000000050000 000000000000 000000020000",
                                  "20240100011100052100000000000000000 000000000001 000000000001-000000000500",
                                  "20240100011100010000000000000000000 000000000001 000000000001 000000099999")
            WriteFile("Exp2.txt", "20240100011100052100000000000000000 000000300000 000000001000 000000010055",
                                  "20240100011100056000000000000000000 000000001000 000000000000 000000003000",
                                  "20240100011100052990000000000000000 000000000000 000000000000 000000000100")
            ChooseType(form, "Expenditure")
            MergeFiles(form, "exp1.txt", "exp2.txt")
            ' Only the results page is shown, so validation passed and no rejection sent the
            ' wizard back.
            Assert.Equal({form.tpResults}, ShownPages(form))
            Assert.Equal(FormatCurrency(220), form.txtResults5200s.Text)
            Assert.Equal(FormatCurrency(230), form.txtResults5600s.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MergingRevenueFilesShowsTotals()
        Using form = MergeRevenue()
            Assert.Equal("Revenue Source 5120-5190 Total:", form.lblResults5200s.Text)
            Assert.Equal(FormatCurrency(222.45), form.txtResults5200s.Text)
            Assert.Equal(FormatCurrency(500.07), form.txtResults5600s.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SavingWritesMergedFileInMergeFolder()
        ' The save opens one box, answered No; Single fails if any other box opened.
        Using form = MergeRevenue(), boxes As New MessageBoxes("No")
            form.btnNext.PerformClick()
            Dim saved = Path.Combine(Globals.Paths.MergePath, "010001.rev")
            Assert.StartsWith("Your Revenue File is saved at", boxes.Texts.Single())
            ' Lines whose leading fields match across the two files are summed field by field with
            ' their signs, so the two 5120 lines give −55.00 and 223.45. The merged lines come out
            ' ordered by account: 5120, 5190, 5200, 5600.
            Assert.Equal({"2024010001110005120000000-000000005500 000000022345",
                          "2024010001110005190000000 000000000000-000000000100",
                          "2024010001110005200000000 000000000005 000000000999",
                          "2024010001110005600000000 000000010000 000000050007"}, File.ReadAllLines(saved))
        End Using
    End Sub

    <Fact>
    Public Sub UncheckedFileOfTheSameNameIsLeftOut()
        Using form = Start()
            WriteFile("Exp1.txt", "20240100011100052100000000000000000 000000000000 000000000000 000000012345")
            WriteFile("Exp2.txt", "20240100011100052100000000000000000 000000000000 000000000000 000000000100")
            ' A file with the same name in a subfolder, holding a much larger amount and an older
            ' date, is added from the clipboard but never checked.
            Dim older = Path.Combine(Directory.CreateDirectory(Path.Combine(Documents, "Older")).FullName, "Exp1.txt")
            File.WriteAllText(older, "20240100011100052100000000000000000 000000000000 000000000000 000000500000")
            File.SetLastWriteTime(older, New Date(2020, 1, 1))
            ChooseType(form, "Expenditure")
            Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, {older}))
            ClickList(form)
            MergeFiles(form, "exp1.txt", "exp2.txt")
            ' 124.45 is 123.45 + 1.00 from the two checked files, so the older file's 5000.00 was
            ' not read.
            Assert.Equal(FormatCurrency(124.45), form.txtResults5200s.Text)
        End Using
    End Sub

    <Theory>
    <InlineData("Expenditure", "Exp", "20240100011100052100000000000000000 000000100000 000000002000-000000000005", "010001.exp")>
    <InlineData("Revenue", "Rev", "2024010001110005120000000-000000004500 000000000005", "010001.rev")>
    Public Sub OneLineInAllFilesIsMergedAndSaved(type As String, prefix As String, line As String, saved As String)
        Using form = Start(), boxes As New MessageBoxes("No")
            WriteFile(prefix & "1.txt", line)
            ' An empty second file still counts as a file to merge, and the one line passes
            ' through unchanged, negative last amount included.
            WriteFile(prefix & "2.txt", "")
            ChooseType(form, type)
            MergeFiles(form, LCase(prefix) & "1.txt", LCase(prefix) & "2.txt")
            Assert.Equal({form.tpResults}, ShownPages(form))
            form.btnNext.PerformClick()
            Assert.Equal({line}, File.ReadAllLines(Path.Combine(Globals.Paths.MergePath, saved)))
        End Using
    End Sub

    <Fact>
    Public Sub PrintBlanksPageSetupOnceAndCloseRestoresIt()
        Const PageSetup = "SOFTWARE\Microsoft\Internet Explorer\PageSetup"
        ' SetRegistryEntries is private, so it is reached by reflection to stand in for printing.
        Dim print = GetType(frmMergeWizard).GetMethod("SetRegistryEntries", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using form = MergeRevenue()
            ' Passing False lets the delete succeed when the key is absent, so the first call runs
            ' with no header saved.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(PageSetup, False)
            print.Invoke(form, Nothing)
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\" & PageSetup, "header", "&w&bPage &p")
            ' It is called twice after the header is set, so the second call must not record the
            ' blank it wrote as the value to restore.
            print.Invoke(form, Nothing)
            print.Invoke(form, Nothing)
            Assert.Equal("", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & PageSetup, "header", Nothing))
            form.btnClose.PerformClick()
            ' Closing puts back the header that was there before the blanking calls.
            Assert.Equal("&w&bPage &p", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & PageSetup, "header", Nothing))
            ' Removes the key so later runs start without it.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(PageSetup)
        End Using
    End Sub

    <Fact>
    Public Sub FilesOfAnotherDistrictAreRefusedAndListedAgain()
        Using form = Start(), boxes As New MessageBoxes
            WriteFile("Rev1.txt", "2024010001110005120000000 000000000001 000000000001",
                                  "2024010001110005600000000 000000000001 000000000001")
            ' Rev2's district code differs from Rev1's, which triggers the district rejection.
            WriteFile("Rev2.txt", "2024010002110005120000000 000000000001 000000000001")
            ChooseType(form, "Revenue")
            MergeFiles(form, "rev1.txt", "rev2.txt")
            Assert.Contains("a district code", boxes.Texts.Single())
            Assert.Equal({form.tpAddFiles}, ShownPages(form))
            Assert.Contains("rev1.txt", ListedNames(form))
            Assert.Contains("rev2.txt", ListedNames(form))
            ' After the refusal the files are listed again with none checked, so the user must
            ' choose again.
            Assert.Empty(form.clbMergeFiles.CheckedItems)
        End Using
    End Sub
End Class
