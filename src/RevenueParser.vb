' Reads fixed-width revenue text files into RevenueClass records, checks them against each other,
' totals two groups of source codes onto frmMergeWizard, and writes one merged file in the same
' column layout. RevenueList and RevenueFirstLines grow with each ParseRevenue call, so several
' files can be loaded before the other methods run. ValidateRevenue reports through
' frmMergeWizard.RejectionMessage and Valid. SortRevenueComparisons adds into the form's
' Revenue5120s and Revenue5600 strings. SaveRevenueFile names its output from the first record,
' then restarts or exits the application.
Imports System.IO

Public Class RevenueParser
    ''' <summary>
    ''' Collects every parsed record from all files loaded so far. Validation, totals and saving all
    ''' read it.
    ''' </summary>
    Public RevenueList As New List(Of RevenueClass)
    ''' <summary>
    ''' Gets one entry per ParseRevenue call, the first line of that file, so the same file loaded
    ''' twice can be spotted.
    ''' </summary>
    Property RevenueFirstLines As New List(Of String)

    Sub ParseRevenue(mergeFileName As String)
        Dim lineOfText As String = ""
        ' A separate reader takes just the first line and is closed before the full pass reopens
        ' the file from the start. The first line is therefore also parsed as a record.
        Dim firstLineStream As New StreamReader(mergeFileName)
        Try

            RevenueFirstLines.Add(firstLineStream.ReadLine())
            firstLineStream.Close()
            Using sr As StreamReader = New StreamReader(mergeFileName)
                ' Peek returns -1 at end of file. Blank lines are skipped rather than parsed, so
                ' they add no record.
                While sr.Peek() >= 0
                    Dim revenue As New RevenueClass
                    lineOfText = sr.ReadLine()
                    If lineOfText <> "" Then
                        With revenue
                            ' The columns are fixed: year 0-3, county 4-5 and district 6-9, then
                            ' the account number and two 13-character amount fields. A line
                            ' shorter than 51 characters makes Substring throw
                            ' ArgumentOutOfRangeException.
                            .FiscalYear = Integer.Parse(lineOfText.Substring(0, 4))
                            .County = lineOfText.Substring(4, 2)
                            .District = lineOfText.Substring(6, 4)
                            .OCASSource = lineOfText.Substring(15, 4)
                            ' The 15-character account number spans columns 10-24, so it includes
                            ' the four-character source code read from 15-18.
                            .AccountNumber = lineOfText.Substring(10, 15)
                            ' The sign column is kept as text and is also the first of the 13
                            ' characters parsed. A field such as "-000000012345" gives -12345, and
                            ' a leading space gives a positive value.
                            .EstimatedSign = lineOfText.Substring(25, 1)
                            .Estimated = CDec(lineOfText.Substring(25, 13))
                            .ActualSign = lineOfText.Substring(38, 1)
                            .Actual = Decimal.Parse(lineOfText.Substring(38, 13))
                        End With
                        RevenueList.Add(revenue)
                    End If
                End While
            End Using
        Catch ex As Exception
            ' A number that does not parse, a line too short for the layout or a read error shows
            ' the notice and exits.
            If TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentOutOfRangeException OrElse TypeOf ex Is IOException Then
                MsgBox("There is an issue with one of the files being merged. We expected numbers, and possibly recieved a space or other character. Please start the wizard and try again with new files.", vbInformation, "Merge Wizard")
                Application.Exit()
            End If
        End Try

    End Sub
    Sub ValidateRevenue()
        ' Distinct shrinks the list only when two loaded files begin with an identical line.
        Dim uniquevalues = RevenueFirstLines.Distinct().ToList()

        If RevenueFirstLines.Count <> uniquevalues.Count Then
            ' This branch sets only the message, so Valid keeps whatever value it already had.
            frmMergeWizard.RejectionMessage = "Please check your files." & vbCrLf & vbCrLf _
                & "The same line was detected on multiple files which may mean you have multiple identical files."
        Else

            ' Each record is checked against the entry at index 0. The first mismatch sets the
            ' message, clears Valid and leaves.
            For y = 0 To RevenueList.Count - 1
                If RevenueList(0).County <> RevenueList(y).County Then
                    frmMergeWizard.RejectionMessage = "Please reselect or recreate your revenue files, a county code in one of the entries does not match the rest of the file."
                    frmMergeWizard.Valid = False
                    Exit Sub
                End If
                If RevenueList(0).FiscalYear <> RevenueList(y).FiscalYear Then
                    frmMergeWizard.RejectionMessage = "Please reselect or recreate your revenue files, a fiscal year entryon one of the lines does not match the rest of the file."
                    frmMergeWizard.Valid = False
                    Exit Sub
                End If
                If RevenueList(0).District <> RevenueList(y).District Then
                    frmMergeWizard.RejectionMessage = "Please reselect or recreate your revenue files, a district code in oneof the entries does not match the rest of the file."
                    frmMergeWizard.Valid = False
                    Exit Sub
                End If
                If Len(RevenueList(y).AccountNumber) <> 15 Then
                    frmMergeWizard.RejectionMessage = "Please reselect or recreate your revenue files, an account number in one of the entries is missing some information."
                    frmMergeWizard.Valid = False
                    Exit Sub
                End If
            Next
            ' With an empty RevenueList the loop does nothing, and the records are reported valid.
            frmMergeWizard.Valid = True

        End If
    End Sub

    Sub SortRevenueComparisons()
        Dim Int5120HundredthDecimals As String
        Dim Int5600HundredthDecimals As String
        Try
            ' Each record's source text and actual amount pass through CDbl, so a non-numeric
            ' source code throws and is handled below.
            For n = 0 To RevenueList.Count - 1
                ' Source codes 5120 through 5190 inclusive go into one running total. Code 5600
                ' is totalled on its own.
                If CDbl(RevenueList(n).OCASSource) >= 5120 And CDbl(RevenueList(n).OCASSource) <= 5190 Then
                    ' The running totals are strings on the form: converted to Double, added to,
                    ' and stored back. Whatever the form holds beforehand is the starting value,
                    ' so "1000" plus an actual of 250 becomes "1250".
                    frmMergeWizard.Revenue5120s = CStr(CDbl(frmMergeWizard.Revenue5120s) + CDbl(RevenueList(n).Actual))
                End If
                If CDbl(RevenueList(n).OCASSource) = 5600 Then
                    frmMergeWizard.Revenue5600 = CStr(CDbl(frmMergeWizard.Revenue5600) + CDbl(RevenueList(n).Actual))
                End If
            Next
            ' The totals are treated as whole hundredths. For example, "123456" gives cents "56"
            ' and 123456 \ 100 = 1234, which becomes "1234.56". "5" gives cents "05" and "0.05".
            Int5120HundredthDecimals = Right(Format(CLng(frmMergeWizard.Revenue5120s), "00"), 2)                          'Strip out the decimals to continue as numbers and reattach them later.
            Int5600HundredthDecimals = Right(Format(CLng(frmMergeWizard.Revenue5600), "00"), 2)                          'Strip out the decimals to continue as numbers and reattach them later.

            ' Integer division drops the last two digits. A negative total such as -123 gives -1
            ' and cents "23", which become "-1.23".
            frmMergeWizard.Revenue5120s = CStr(CLng(frmMergeWizard.Revenue5120s) \ 100)
            frmMergeWizard.Revenue5600 = CStr(CLng(frmMergeWizard.Revenue5600) \ 100)

            frmMergeWizard.Revenue5120s = frmMergeWizard.Revenue5120s & "." & Int5120HundredthDecimals
            frmMergeWizard.Revenue5600 = frmMergeWizard.Revenue5600 & "." & Int5600HundredthDecimals
        Catch ex As Exception
            ' CDbl on a non-numeric string raises an exception that wraps a FormatException, so
            ' the inner exception is what gets tested.
            If TypeOf ex.InnerException Is FormatException Then
                MsgBox("There is an issue with one of the files being merged. We expected numbers, and possibly recieved a space or other character. Please start the wizard and try again with new files.", vbInformation, "Merge Wizard")
                Application.Exit()
            End If
        End Try

    End Sub


    Sub SaveRevenueFile()
        Dim PaddedAmount As String
        Dim RevenueTextFile As StreamWriter

        ' The output name comes from the first record's county and district: county "12" and
        ' district "3456" give "123456.rev". At least one record is needed, and ValidateRevenue
        ' checks that every record shares that pair.
        Dim RevenueFileName As String = Path.Combine(Globals.Paths.MergePath, RevenueList(0).County & RevenueList(0).District & ".rev")

        ' An existing file is deleted first, so opening in append mode starts an empty file that
        ' replaces any earlier merge.
        If My.Computer.FileSystem.FileExists(RevenueFileName) = True Then
            My.Computer.FileSystem.DeleteFile(RevenueFileName)
            RevenueTextFile = My.Computer.FileSystem.OpenTextFileWriter(RevenueFileName, True)
        Else
            RevenueTextFile = My.Computer.FileSystem.OpenTextFileWriter(RevenueFileName, True)
        End If

        ' Records that match on account number, both sign characters, county, fiscal year and
        ' district collapse into one, with Estimated and Actual summed. The same account with
        ' actuals of 100 and 250 in two files gives one line of 350, while a differing sign
        ' character keeps the records apart.
        Dim grouping = From rev In RevenueList
                       Group
                       By x = New With {Key rev.AccountNumber, Key rev.EstimatedSign, Key rev.ActualSign, Key rev.County, Key rev.FiscalYear, Key rev.District} Into g = Group
                       Select New RevenueClass With {
                            .AccountNumber = x.AccountNumber,
                            .County = x.County,
                            .District = x.District,
                            .EstimatedSign = x.EstimatedSign,
                            .ActualSign = x.ActualSign,
                            .FiscalYear = x.FiscalYear,
                            .Estimated = g.Sum(Function(rev) rev.Estimated),
                            .Actual = g.Sum(Function(rev) rev.Actual)}

        For Each revenueline In grouping

            RevenueTextFile.Write("{0}", revenueline.FiscalYear)
            RevenueTextFile.Write("{0}", revenueline.County)
            RevenueTextFile.Write("{0}", revenueline.District)
            ' Each line is rebuilt in the parse layout: 4+2+4+15 = 25 characters, then column 25.
            ' That column holds the estimated sign when the estimate is negative and a space
            ' otherwise, which is why only non-negative estimates get a space after the account.
            If revenueline.Estimated < 0 Then
                RevenueTextFile.Write("{0}", revenueline.AccountNumber)
            Else
                RevenueTextFile.Write("{0} ", revenueline.AccountNumber)    'don't yet know why this one takes a space AND if it should pad with zeros.
            End If

            ' When the length test passes, the magnitude is zero-padded to 12 digits. The space
            ' written after it fills column 38 when Actual is not negative, so that column gets
            ' either the actual sign or the space.
            If Len(revenueline.Estimated) < 12 Then
                PaddedAmount = revenueline.Estimated
                If revenueline.Estimated < 0 Then
                    ' Multiplying by -1 drops the minus before padding. -12345 becomes "12345" and
                    ' then "000000012345", with the stored sign character written in front.
                    PaddedAmount = revenueline.Estimated * (-1)          'remove sign to pad field with zeros
                    RevenueTextFile.Write("{0}", revenueline.EstimatedSign)
                    If revenueline.Actual < 0 Then
                        RevenueTextFile.Write("{0}", PaddedAmount.PadLeft(12, "0"c))
                    Else
                        RevenueTextFile.Write("{0} ", PaddedAmount.PadLeft(12, "0"c))
                    End If
                Else
                    If revenueline.Actual < 0 Then
                        RevenueTextFile.Write("{0}", PaddedAmount.PadLeft(12, "0"c))
                    Else
                        RevenueTextFile.Write("{0} ", PaddedAmount.PadLeft(12, "0"c))
                    End If
                End If
                PaddedAmount = ""
            Else
                RevenueTextFile.Write("{0} ", revenueline.Estimated)    'don't yet know why this one takes a space AND if it should pad with zeros.
            End If

            ' The actual field mirrors the estimate and ends the line. A negative value gets its
            ' sign character plus 12 padded digits; otherwise 12 digits follow the space written
            ' earlier.
            If Len(revenueline.Actual) < 12 Then
                PaddedAmount = revenueline.Actual
                If revenueline.Actual < 0 Then
                    PaddedAmount = revenueline.Actual * (-1)
                    RevenueTextFile.Write("{0}", revenueline.ActualSign)
                    RevenueTextFile.WriteLine("{0}", PaddedAmount.PadLeft(12, "0"c))
                Else
                    RevenueTextFile.WriteLine("{0}", PaddedAmount.PadLeft(12, "0"c))
                End If
                PaddedAmount = ""
            Else
                RevenueTextFile.WriteLine("{0}", revenueline.Actual)
            End If
        Next
        RevenueTextFile.Close()

        Dim reply As MsgBoxResult
        reply = MsgBox("Your Revenue File is saved at" & vbCrLf & RevenueFileName & vbCrLf & vbCrLf & "Would you like to Merge any more files?", vbYesNo, "CYBELIO Merge Wizard")
        If reply = MsgBoxResult.Yes Then
            Application.Restart()
        Else
            Application.Exit()
        End If
        ' Application.Exit and Application.Restart return to the caller, so this line still runs
        ' and opens the merge folder in Explorer after either answer.
        Process.Start("explorer.exe", Globals.Paths.MergePath)


    End Sub

End Class
