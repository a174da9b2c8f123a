' Builds one merged expenditure file from several input files. GetExpenditures is called once per
' file. Each call appends that file's first line to ExpendFirstLines and its records to
' ExpendList, so both lists grow across calls. ValidateExpenditure and SortExpendComparisons then
' read the combined list and write their results into shared members of frmMergeWizard.
' SaveExpendFile names the output from the first record, so ExpendList must hold at least one
' record before it runs.
Imports System.IO

''' <summary>
''' Reads fixed-width expenditure lines from one or more files into ExpendList, checks they agree,
''' totals selected function codes and writes the merged file.
''' </summary>
Public Class ExpenditureParser
    ''' <summary>
    ''' Shared by every later step and never cleared in this class, so each file read adds to the
    ''' records already held.
    ''' </summary>
    Public Property ExpendList As New List(Of ExpenditureClass)
    ''' <summary>
    ''' Holds one line per file read, which ValidateExpenditure compares to spot the same file
    ''' picked twice.
    ''' </summary>
    Public Property ExpendFirstLines As New List(Of String)
    Public Sub GetExpenditures(ByVal mergeFileName As String)
        Dim LineOfText As String = ""
        ' This reader is created before the Try, so an error while opening the file is not handled
        ' by the Catch below.
        Dim FirstLineReader As New StreamReader(mergeFileName)

        Try
            ' Only the first line is read here; the file is then reopened from the start, so this
            ' line is also parsed as a record.
            ExpendFirstLines.Add(FirstLineReader.ReadLine)
            FirstLineReader.Close()

            Using sr As New StreamReader(mergeFileName)
                ' Peek returns -1 at end of stream, and blank lines are skipped rather than
                ' parsed.
                While sr.Peek >= 0
                    Dim Expenditure As New ExpenditureClass
                    LineOfText = sr.ReadLine
                    If LineOfText <> "" Then
                        With Expenditure
                            ' Fixed columns: year 0-3, county 4-5, district 6-9, account 10-34,
                            ' then three 13-character amounts at 35, 48 and 61, so a line needs at
                            ' least 74 characters. Each amount's first character is stored as its
                            ' sign and is also part of the text parsed as the number.
                            .FiscalYear = Integer.Parse(LineOfText.Substring(0, 4))
                            .County = LineOfText.Substring(4, 2)
                            .District = LineOfText.Substring(6, 4)
                            .AccountNumber = LineOfText.Substring(10, 25)
                            .AppropriatedSign = LineOfText.Substring(35, 1)
                            .Appropriated = CDec(LineOfText.Substring(35, 13))
                            ' The function code is read from columns 15-18, which lie inside the
                            ' 25-character account number.
                            .OCASFunction = LineOfText.Substring(15, 4)
                            .EncumberedSign = LineOfText.Substring(48, 1)
                            .Encumbered = Decimal.Parse(LineOfText.Substring(48, 13))
                            .ExpendedSign = LineOfText.Substring(61, 1)
                            .Expended = Decimal.Parse(LineOfText.Substring(61, 13))
                        End With
                        ExpendList.Add(Expenditure)
                    End If
                End While
            End Using
        Catch ex As Exception
            ' A number that does not parse, a line too short for the layout or a read error shows
            ' the message and ends the program.
            If TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentOutOfRangeException OrElse TypeOf ex Is IOException Then
                ' Exception types other than these three are caught and ignored, leaving whatever
                ' records were already added in ExpendList.
                MsgBox("There is an issue with one of the files being merged. " &
                       "We expected numbers, and possibly recieved a space or " &
                       "other character. Please start the wizard and try again with " &
                       "new files.", vbOKOnly + vbInformation, "Merge Wizard")
                Application.Exit()
            End If
        End Try
    End Sub
    Public Sub ValidateExpenditure()
        ' A repeated first line shrinks the distinct count; for example, three files where two
        ' share a first line give 3 against 2.
        Dim DistinctFirstLines As List(Of String) = ExpendFirstLines.Distinct.ToList
        If ExpendFirstLines.Count <> DistinctFirstLines.Count Then
            ' Returns without changing frmMergeWizard.Valid, unlike the record checks below.
            frmMergeWizard.RejectionMessage = "Please check your files." & vbNewLine & vbNewLine & "The same line was detected on multiple files which may mean you have multiple identical files."
            Return
        End If

        ' Every entry must share county, fiscal year and district with ExpendList(0). The first
        ' mismatch sets the message and stops the check.
        For i As Integer = 0 To ExpendList.Count - 1
            ' Comparing against ExpendList(0) includes i = 0 itself; with an empty list the loop
            ' is skipped and Valid becomes True.
            If ExpendList(0).County <> ExpendList(i).County Then
                frmMergeWizard.RejectionMessage = "Please reselect or recreate your expenditure files, a county code in one of the entries does not match the rest of the file."
                frmMergeWizard.Valid = False
                Exit Sub
            End If
            If ExpendList(0).FiscalYear <> ExpendList(i).FiscalYear Then
                frmMergeWizard.RejectionMessage = "Please reselect or recreate your expenditure files, a fiscal year entry on one  of the lines does not match the rest of the file."
                frmMergeWizard.Valid = False
                Exit Sub
            End If
            If ExpendList(0).District <> ExpendList(i).District Then
                frmMergeWizard.RejectionMessage = "Please reselect or recreate your expenditure files, a district code in one of the entries does not match the rest of the file."
                frmMergeWizard.Valid = False
                Exit Sub
            End If
            ' Substring(10, 25) in GetExpenditures always yields 25 characters, so records built
            ' by that method pass this check.
            If Len(ExpendList(i).AccountNumber) <> 25 Then
                frmMergeWizard.RejectionMessage = "Please reselect or recreate your expenditure files, an account number in one of the entries is missing some information."
                frmMergeWizard.Valid = False
                Exit Sub
            End If
        Next

        ' Reached only when every record passed all four checks.
        frmMergeWizard.Valid = True
    End Sub
    Public Sub SortExpendComparisons()
        Dim Cents5200s As String
        Dim Cents5600 As String
        Try
            ' The totals are added onto the wizard's current values, which this method does not
            ' reset first.
            For i As Integer = 0 To ExpendList.Count - 1
                ' The range is 5200 through 5299 inclusive, so a code such as "5250" counts and
                ' "5300" does not.
                If CDbl(ExpendList(i).OCASFunction) >= 5200 AndAlso
                    CDbl(ExpendList(i).OCASFunction) < 5300 Then
                    frmMergeWizard.Expend5200s += CType(ExpendList(i).Expended, Double)
                End If
                ' Only the exact code 5600 counts toward this total.
                If CDbl(ExpendList(i).OCASFunction) = 5600 Then
                    frmMergeWizard.Expend5600 += CType(ExpendList(i).Expended, Double)
                End If
            Next
            ' The last two digits must be taken before the division below overwrites the total.
            ' For example, 123456 gives "56", then 1234, then "1234.56", and 5 gives "05", then "0.05".
            Cents5200s = Right(Format(CLng(frmMergeWizard.Expend5200s), "00"), 2)
            Cents5600 = Right(Format(CLng(frmMergeWizard.Expend5600), "00"), 2)
            ' Integer division truncates toward zero, dropping the two digits already saved as
            ' cents.
            frmMergeWizard.Expend5200s = CLng(frmMergeWizard.Expend5200s) \ 100
            frmMergeWizard.Expend5600 = CLng(frmMergeWizard.Expend5600) \ 100
            ' The whole part and the saved two cent digits are joined as text with a point between
            ' them.
            frmMergeWizard.Expend5600 = frmMergeWizard.Expend5600 & "." & Cents5600
            frmMergeWizard.Expend5200s = frmMergeWizard.Expend5200s & "." & Cents5200s
        Catch ex As Exception
            ' CDbl wraps the number-format error of a function code that is not a number.
            If TypeOf ex.InnerException Is FormatException Then
                MsgBox("There is an issue with one of the files being merged. " &
                       "We expected numbers, and possibly recieved a space or " &
                       "other character. Please start the wizard and try again with " &
                       "new files.", vbOKOnly + vbInformation, "Merge Wizard")
                Application.Exit()
            End If
        End Try
    End Sub
    Public Sub SaveExpendFile()
        ' The name is county plus district from the first record; for example, county "07" and
        ' district "0123" give "070123.exp".
        Dim ExpendMergeFile As String = Path.Combine(Paths.MergePath, ExpendList(0).County & ExpendList(0).District & ".exp")
        Dim sw As StreamWriter
        ' Deleting first means the append-mode writer starts on an empty file, so both branches
        ' write a fresh file.
        If My.Computer.FileSystem.FileExists(ExpendMergeFile) Then
            My.Computer.FileSystem.DeleteFile(ExpendMergeFile)
            sw = My.Computer.FileSystem.OpenTextFileWriter(ExpendMergeFile, True)
        Else
            sw = My.Computer.FileSystem.OpenTextFileWriter(ExpendMergeFile, True)
        End If

        ' Records from all files that share account, county, year, district and all three sign
        ' strings become one row with summed amounts. The same account with different sign
        ' characters stays as separate rows. Rows come out in the order each key first appears.
        Dim resultExpend = From exp In ExpendList
                     Group By x = New With {Key exp.AccountNumber, Key exp.County,
                                            Key exp.AppropriatedSign, Key exp.EncumberedSign, Key exp.ExpendedSign,
                                            Key exp.FiscalYear, Key exp.District}
                     Into g = Group
                     Select New ExpenditureClass() With {
                         .AccountNumber = x.AccountNumber,
                         .County = x.County,
                         .District = x.District,
                         .FiscalYear = x.FiscalYear,
                         .AppropriatedSign = x.AppropriatedSign,
                         .EncumberedSign = x.EncumberedSign,
                         .ExpendedSign = x.ExpendedSign,
                         .Appropriated = g.Sum(Function(exp) exp.Appropriated),
                         .Encumbered = g.Sum(Function(exp) exp.Encumbered),
                         .Expended = g.Sum(Function(exp) exp.Expended)
                         }

        Dim MaskAmount As String
        For Each expenditure As ExpenditureClass In resultExpend
            sw.Write(String.Format("{0}", expenditure.FiscalYear))
            sw.Write(String.Format("{0}", expenditure.County))
            sw.Write(String.Format("{0}", expenditure.District))
            ' Each amount field is written as one leading column plus 12 digits. That column holds
            ' the sign when the amount is negative and a space otherwise, and the code before each
            ' amount writes it.
            If expenditure.Appropriated < 0 Then
                sw.Write(String.Format("{0}", expenditure.AccountNumber))
            Else
                sw.Write(String.Format("{0} ", expenditure.AccountNumber))
            End If
            If Len(expenditure.Appropriated) < 12 Then
                MaskAmount = expenditure.Appropriated
                If expenditure.Appropriated < 0 Then
                    ' Negating makes the digits unsigned; for example, -4500 becomes "4500" and
                    ' then "000000004500" after padding, with the sign string written in front.
                    MaskAmount = expenditure.Appropriated * -1
                    sw.Write(String.Format("{0}", expenditure.AppropriatedSign))
                    ' Whether a space follows depends on the next amount, because a negative
                    ' Encumbered writes its sign string in that column.
                    If expenditure.Encumbered < 0 Then
                        sw.Write(String.Format("{0}", MaskAmount.PadLeft(12, "0"c)))
                    Else
                        sw.Write(String.Format("{0} ", MaskAmount.PadLeft(12, "0"c)))
                    End If
                Else
                    If expenditure.Encumbered < 0 Then
                        sw.Write(String.Format("{0}", MaskAmount.PadLeft(12, "0"c)))
                    Else
                        sw.Write(String.Format("{0} ", MaskAmount.PadLeft(12, "0"c)))
                    End If
                End If
                MaskAmount = ""
            Else
                ' This branch writes the value in its default text form with no padding or
                ' separate sign.
                sw.Write(String.Format("{0} ", expenditure.Appropriated))
            End If
            If Len(expenditure.Encumbered) < 12 Then
                MaskAmount = expenditure.Encumbered
                If expenditure.Encumbered < 0 Then
                    MaskAmount = expenditure.Encumbered * -1
                    sw.Write(String.Format("{0}", expenditure.EncumberedSign))
                    ' The same rule applies here: a negative Expended supplies the column after
                    ' this field through its sign.
                    If expenditure.Expended < 0 Then
                        sw.Write(String.Format("{0}", MaskAmount.PadLeft(12, "0"c)))
                    Else
                        sw.Write(String.Format("{0} ", MaskAmount.PadLeft(12, "0"c)))
                    End If
                Else
                    If expenditure.Expended < 0 Then
                        sw.Write(String.Format("{0}", MaskAmount.PadLeft(12, "0"c)))
                    Else
                        sw.Write(String.Format("{0} ", MaskAmount.PadLeft(12, "0"c)))
                    End If
                End If
                MaskAmount = ""
            Else
                sw.Write(String.Format("{0} ", expenditure.Encumbered))
            End If
            ' The last amount ends the record with WriteLine and has no trailing column after it.
            If Len(expenditure.Expended) < 12 Then
                MaskAmount = expenditure.Expended
                If expenditure.Expended < 0 Then
                    MaskAmount = expenditure.Expended * -1
                    sw.Write(String.Format("{0}", expenditure.ExpendedSign))
                    sw.WriteLine(String.Format("{0}", MaskAmount.PadLeft(12, "0"c)))
                Else
                    sw.WriteLine(String.Format("{0}", MaskAmount.PadLeft(12, "0"c)))
                End If
                MaskAmount = ""
            Else
                sw.WriteLine(String.Format("{0}", expenditure.Expended))
            End If
        Next
        ' Closing flushes the buffered text to the merged file.
        sw.Close()

        Dim reply As MsgBoxResult = MsgBox("Your Expenditure File is saved at" & vbNewLine &
                                           ExpendMergeFile & vbNewLine & vbNewLine &
                                           "Would you like to Merge any more files?", vbYesNo, "CYBELIO Merge Wizard")

        ' Yes restarts the application for another merge; No exits it.
        If reply = vbYes Then
            Application.Restart()
        Else
            Application.Exit()
        End If

        ' Opens the merge folder in Windows Explorer.
        System.Diagnostics.Process.Start("explorer.exe", Paths.MergePath)
    End Sub
End Class
