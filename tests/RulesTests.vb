''' <summary>
''' Feeds record lines straight to ExpenditureParser, without the form's buttons, to check the rules
''' it enforces across files and the way it merges lines. It drives the form only for lines that do
''' not parse. Validation writes its outcome to frmMergeWizard's shared Valid and RejectionMessage,
''' which the tests read after each call.
''' </summary>
Public Class RulesTests
    ''' <summary>
    ''' Each array becomes its own file (Exp0.txt, Exp1.txt and so on), read in order into one
    ''' parser so that the lines of all files gather in it.
    ''' </summary>
    Private Shared Function Parse(ParamArray files As String()()) As ExpenditureParser
        NewRun()
        Dim parser As New ExpenditureParser
        For i = 0 To files.Length - 1
            parser.GetExpenditures(WriteFile("Exp" & i & ".txt", files(i)))
        Next
        Return parser
    End Function

    Const Line = "20240100011100052100000000000000000 000000000001 000000000001 000000000500"

    <Theory>
    <InlineData(Line, "The same line was detected on multiple files")>
    <InlineData("20240200011100052100000000000000000 000000000001 000000000001 000000000500", "a county code")>
    <InlineData("20250100011100052100000000000000000 000000000001 000000000001 000000000500", "a fiscal year")>
    <InlineData("20240100021100052100000000000000000 000000000001 000000000001 000000000500", "a district code")>
    Public Sub ValidationRefusesFilesThatDisagree(otherFileLine As String, message As String)
        ' Each other line changes one field of Line, and an identical line in a second file is
        ' refused as well.
        Dim parser = Parse({Line}, {otherFileLine})
        parser.ValidateExpenditure()
        Assert.False(frmMergeWizard.Valid)
        Assert.Contains(message, frmMergeWizard.RejectionMessage)
    End Sub

    <Fact>
    Public Sub ValidationRefusesShortAccountNumber()
        ' The same line twice in one file passes; only the shortened account number makes
        ' validation fail.
        Dim parser = Parse({Line, Line})
        parser.ValidateExpenditure()
        Assert.True(frmMergeWizard.Valid)
        parser.ExpendList(0).AccountNumber = "1100052"
        parser.ValidateExpenditure()
        Assert.False(frmMergeWizard.Valid)
        Assert.Contains("an account number", frmMergeWizard.RejectionMessage)
    End Sub

    <Fact>
    Public Sub LinesDifferingOnlyInSignStayApart()
        ' This line has the same fields as Line but a −2.00 last amount. The two copies of Line,
        ' one per file, sum to 2, 2 and 10.00, while the signed line stays on its own.
        Dim negative = Line.Replace(" 000000000500", "-000000000200")
        Dim parser = Parse({Line, negative}, {Line})
        Using New MessageBoxes("No")
            parser.SaveExpendFile()
        End Using
        Assert.Equal({"20240100011100052100000000000000000 000000000002 000000000002 000000001000", negative},
                     File.ReadAllLines(Path.Combine(Globals.Paths.MergePath, "010001.exp")))
    End Sub

    ''' <summary>
    ''' A letter in a number field, or an amount one digit short, makes a line fail to parse for
    ''' either type.
    ''' </summary>
    <Theory>
    <InlineData("Expenditure", "Exp", "20X40100011100052100000000000000000 000000000001 000000000001 000000000500")>
    <InlineData("Expenditure", "Exp", "20240100011100052100000000000000000 000000000001 000000000001 00000000050")>
    <InlineData("Expenditure", "Exp", "202401000111000520A0000000000000000 000000000001 000000000001 000000000500")>
    <InlineData("Revenue", "Rev", "2024010001110005120000000 000000000001 00000000001")>
    Public Sub LineThatDoesNotParseShowsNumberMessage(type As String, prefix As String, badLine As String)
        Using form = Start(), boxes As New MessageBoxes
            WriteFile(prefix & "1.txt", badLine)
            WriteFile(prefix & "2.txt", "")
            ChooseType(form, type)
            MergeFiles(form, LCase(prefix) & "1.txt", LCase(prefix) & "2.txt")
            Assert.Contains("We expected numbers", boxes.Texts.First())
        End Using
    End Sub
End Class
