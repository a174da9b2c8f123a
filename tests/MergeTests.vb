Public Class MergeTests
    Private Shared Function MergeRevenue() As frmMergeWizard
        Dim form = Start()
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
            WriteFile("Exp1.txt", "20240100011100052100000000000000000 000000100000 000000002000 000000012345",
                                  "20240100011100056000000000000000000 000000050000 000000000000 000000020000",
                                  "20240100011100052100000000000000000 000000000001 000000000001-000000000500",
                                  "20240100011100010000000000000000000 000000000001 000000000001 000000099999")
            WriteFile("Exp2.txt", "20240100011100052100000000000000000 000000300000 000000001000 000000010055",
                                  "20240100011100056000000000000000000 000000001000 000000000000 000000003000",
                                  "20240100011100052990000000000000000 000000000000 000000000000 000000000100")
            ChooseType(form, "Expenditure")
            MergeFiles(form, "exp1.txt", "exp2.txt")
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
        Using form = MergeRevenue(), boxes As New MessageBoxes("No")
            form.btnNext.PerformClick()
            Dim saved = Path.Combine(Globals.Paths.MergePath, "010001.rev")
            Assert.StartsWith("Your Revenue File is saved at", boxes.Texts.Single())
            Assert.Equal({"2024010001110005120000000-000000005500 000000022345",
                          "2024010001110005190000000 000000000000-000000000100",
                          "2024010001110005200000000 000000000005 000000000999",
                          "2024010001110005600000000 000000010000 000000050007"}, File.ReadAllLines(saved))
        End Using
    End Sub

    <Fact>
    Public Sub FilesOfAnotherDistrictAreRefusedAndListedAgain()
        Using form = Start(), boxes As New MessageBoxes
            WriteFile("Rev1.txt", "2024010001110005120000000 000000000001 000000000001",
                                  "2024010001110005600000000 000000000001 000000000001")
            WriteFile("Rev2.txt", "2024010002110005120000000 000000000001 000000000001")
            ChooseType(form, "Revenue")
            MergeFiles(form, "rev1.txt", "rev2.txt")
            Assert.Contains("a district code", boxes.Texts.Single())
            Assert.Equal({form.tpAddFiles}, ShownPages(form))
            Assert.Contains("rev1.txt", ListedNames(form))
            Assert.Contains("rev2.txt", ListedNames(form))
            Assert.Empty(form.clbMergeFiles.CheckedItems)
        End Using
    End Sub
End Class
