' A Windows Forms wizard that merges several expenditure or revenue files into one. The user picks
' a type, checks files gathered from the CYBELIO folder tree, Documents and Downloads, or added by
' dialog, drag-and-drop or clipboard. Moving to the results step keeps only the checked files and
' passes them to the matching parser, which merges, sorts and validates them. A failed validation
' sends the user back to the file list, while a pass shows the totals in a web-browser report that
' can be printed and then saved. MergeCollection and the checked list box are kept in step only by
' their shared display text. Printing blanks the Internet Explorer page-setup header and footer in
' the registry, which closing the form restores.
Imports System.Text
Imports Microsoft.Win32
Imports System.IO


Public Class frmMergeWizard
    ''' <summary>
    ''' Wizard step counter, starting at 0. Only the values 2, 3 and 4 have a Case in
    ''' NextButton_Click, so a click that leaves it at any other value changes no page.
    ''' </summary>
    Private Property SelectedTab As Integer
    ''' <summary>
    ''' Set to "Expenditure" or "Revenue" when step 2 opens. populateList and LoadAddFiles branch on
    ''' it, and while it is still Nothing, populateList adds no files.
    ''' </summary>
    Property FileType() As String
    ''' <summary>
    ''' Shared state that is read right after a parser's Validate call and for the results totals.
    ''' Being Shared, these values are common to every instance of the form.
    ''' </summary>
    Public Shared Property Valid() As Boolean
    Public Shared Property RejectionMessage() As String
    Public Shared Property Expend5200s() As String
    Public Shared Property Expend5600() As String
    Public Shared Property Revenue5120s() As String
    Public Shared Property Revenue5600() As String
    ''' <summary>
    ''' One FileClass per candidate file, including entries flagged Duplicate that have no line of
    ''' their own in clbMergeFiles. GetCheckedValues prunes it down to the files sent to the parser.
    ''' </summary>
    Property MergeCollection() As New List(Of FileClass)
    ''' <summary>
    ''' Registry page-setup values captured by the first SetRegistryEntries call and written back by
    ''' RevertRegSettings.
    ''' </summary>
    Property IEFooterPrevious() As String
    Property IEHeaderPrevious() As String
    Property Paths() As New List(Of String)
    ReadOnly ExpendParser As New ExpenditureParser
    ReadOnly revParser As New RevenueParser
    ''' <summary>
    ''' True while the page-setup header and footer are blanked. It lets RevertRegSettings run only
    ''' once per blanking and stops a second print from overwriting the saved originals.
    ''' </summary>
    Private IsRegistryModified As Boolean

    ''' <summary>
    ''' Advances the wizard one step. It is also wired to the tab control's TabIndexChanged event,
    ''' which advances the step in the same way.
    ''' </summary>
    Private Sub NextButton_Click(sender As Object, e As EventArgs) Handles btnNext.Click, tabMergeWizard.TabIndexChanged
        DialogResult = DialogResult.OK
        SelectedTab += 1
        ' Entering step 3 merges and validates first, so the results page appears only for a set
        ' of files that passes validation.
        If SelectedTab = 3 Then
            GetCheckedValues()
            If FileType = "Revenue" Then
                For i = 0 To MergeCollection.Count - 1
                    revParser.ParseRevenue(MergeCollection(i).FullName)
                Next
                ' OrderBy is a stable sort, so rows with the same AccountNumber keep the order of
                ' their files in MergeCollection.
                revParser.RevenueList = revParser.RevenueList.OrderBy(Function(x) x.AccountNumber).ToList()
                revParser.ValidateRevenue()
                If Valid = False Then
                    MsgBox(RejectionMessage, MsgBoxStyle.Critical)
                    ' Falls back to step 2 and rebuilds the file list from disk. Exit Sub skips
                    ' the Select Case, so the Add Files page stays visible and the user must check
                    ' files again.
                    SelectedTab -= 1
                    MergeCollection.Clear()
                    revParser.RevenueFirstLines.Clear()
                    revParser.RevenueList.Clear()
                    clbMergeFiles.Items.Clear()
                    LoadAddFiles()
                    btnNext.Enabled = False
                    Exit Sub
                End If
            ElseIf FileType = "Expenditure" Then
                For i = 0 To MergeCollection.Count - 1
                    ExpendParser.GetExpenditures(MergeCollection(i).FullName)
                Next
                ExpendParser.ExpendList = ExpendParser.ExpendList.OrderBy(Function(x) x.AccountNumber).ToList()
                ExpendParser.ValidateExpenditure()
                If Valid = False Then
                    MsgBox(RejectionMessage, MsgBoxStyle.Critical)
                    SelectedTab -= 1
                    MergeCollection.Clear()
                    ExpendParser.ExpendFirstLines.Clear()
                    ExpendParser.ExpendList.Clear()
                    clbMergeFiles.Items.Clear()
                    LoadAddFiles()
                    btnNext.Enabled = False
                    Exit Sub
                End If
            End If
        End If
        Select Case SelectedTab
            Case 2
                ' Only one page is in the tab control at a time. Pages are swapped rather than
                ' selected, so the user cannot jump between steps by clicking tabs.
                tabMergeWizard.TabPages.Remove(tpChooseType)
                tabMergeWizard.TabPages.Add(tpAddFiles)

                If rbExpenditure.Checked = True Then

                    FileType = "Expenditure"
                    lblAddFilesTitle.Text = "Step 2 - Add your Expenditure files:"
                    LoadAddFiles()
                    ' Next stays disabled until at least two files are checked.
                    btnNext.Enabled = False
                Else
                    FileType = "Revenue"
                    lblAddFilesTitle.Text = "Step 2 - Add your Revenue files:"
                    LoadAddFiles()
                    btnNext.Enabled = False
                End If

            Case 3

                btnNext.Text = "Save File and Exit"
                tabMergeWizard.TabPages.Remove(tpAddFiles)
                tabMergeWizard.TabPages.Add(tpResults)
                If FileType = "Expenditure" Then
                    ' The parser's comparison sort runs before the totals are read from the shared
                    ' properties.
                    ExpendParser.SortExpendComparisons()
                    LoadBrowserWithVariablesExpenditure()
                    ' FormatCurrency converts the string total to a number and formats it in the
                    ' current culture's currency style.
                    txtResults5200s.Text = FormatCurrency(Expend5200s)
                    txtResults5600s.Text = FormatCurrency(Expend5600)
                ElseIf FileType = "Revenue" Then
                    revParser.SortRevenueComparisons()
                    LoadBrowserWithVariablesRevenue()
                    txtResults5200s.Text = FormatCurrency(Revenue5120s)
                    txtResults5600s.Text = FormatCurrency(Revenue5600)
                    lblResults5200s.Text = "Revenue Source 5120-5190 Total:"
                    lblResults5600s.Text = "Revenue Source 5600 Total:"
                End If

            Case 4
                If FileType = "Expenditure" Then
                    ' The final click writes the merged file through the parser that did the
                    ' parsing in step 3.
                    ExpendParser.SaveExpendFile()
                ElseIf FileType = "Revenue" Then
                    revParser.SaveRevenueFile()
                End If

        End Select

    End Sub
    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        DialogResult = DialogResult.Cancel
        Me.Close()
        ' RevertRegSettings also runs from FormClosed. After a successful revert the flag is
        ' False, so any repeated call exits at once.
        RevertRegSettings()
    End Sub
    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        Dim PathList As New List(Of String)
        Dim fileDialog As New OpenFileDialog With {
            .Title = "Select multiple files",
            .Multiselect = True
        }

        If fileDialog.ShowDialog() = DialogResult.OK Then
            ' Paths are normalised to full form before populateList builds their FileClass
            ' entries.
            PathList.AddRange(fileDialog.FileNames.Select(Function(f) IO.Path.GetFullPath(f)))


            populateList(PathList)

        End If
    End Sub
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        PrintDialog1.Document = PrintDocument1
        PrintDialog1.PrinterSettings = PrintDocument1.PrinterSettings

        ' A WebBrowser prints using the Internet Explorer page-setup header and footer stored in
        ' the current user's registry. Blanking them keeps the URL and page numbers off the
        ' printed report.
        SetRegistryEntries()

        PrintDialog1.AllowSomePages = True
        ' Prints the HTML report that LoadBrowserWithVariables* placed in wbReportBrowser.
        wbReportBrowser.ShowPrintDialog()

    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        btnNext.Enabled = False
        clbMergeFiles.Items.Clear()
        MergeCollection.Clear()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        btnNext.Enabled = False
        clbMergeFiles.Items.Clear()
        MergeCollection.Clear()
        ' LoadAddFiles needs an empty MergeCollection and list box, which the two Clear calls
        ' above provide.
        LoadAddFiles()
    End Sub

    Private Sub frmMergeWizard_Load(sender As Object, e As EventArgs) Handles Me.Load
        MyApp = "CYBELIO OCAS Wizard.exe"
        AddPathsToList()
        ' Only the type-choice page is left, and Next stays disabled until a radio button is
        ' changed.
        tabMergeWizard.TabPages.Remove(tpAddFiles)
        tabMergeWizard.TabPages.Remove(tpResults)
        tabMergeWizard.TabPages.Remove(tpSaveFile)
        btnNext.Enabled = False
        ' This runs after the search paths are built, so on a first run neither CYBELIO nor Merge
        ' exists yet and only Documents and Downloads are searched.
        CreateMergeDirectory()
    End Sub
    Private Sub AddPathsToList()
        Try
            ' Falls back to the root of drive C: when the Documents path is empty.
            If My.Computer.FileSystem.SpecialDirectories.MyDocuments = vbNullString Then
                Globals.Paths.MyDocumentsPath = "C:"
            Else
                Globals.Paths.MyDocumentsPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End If
            ' Any exception in this block is swallowed, which can leave Paths partly built.
            Globals.Paths.DownloadsPath = KnownFolders.GetPath(KnownFolder.Downloads)
            Globals.Paths.CybelioPath = IO.Path.Combine(Globals.Paths.MyDocumentsPath, "CYBELIO")
            Globals.Paths.MergePath = IO.Path.Combine(Globals.Paths.CybelioPath, "Merge")
            If Directory.Exists(Globals.Paths.MergePath) Then
                Me.Paths.Add(Globals.Paths.MergePath)
            End If
            If Directory.Exists(Globals.Paths.CybelioPath) Then
                Me.Paths.Add(Globals.Paths.CybelioPath)
            End If
            ' GetPathsList clears Paths at depth 0 and returns a new list. Paths becomes the
            ' CYBELIO folder and its subfolders up to four levels deep, followed by Documents and
            ' Downloads.
            Me.Paths = GetPathsList(Globals.Paths.CybelioPath, 4)
            Me.Paths.Add(Globals.Paths.MyDocumentsPath)
            Me.Paths.Add(Globals.Paths.DownloadsPath)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub clbMergeFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clbMergeFiles.SelectedIndexChanged
        ' Merging needs at least two checked files.
        If clbMergeFiles.CheckedItems.Count > 1 Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Any mouse-up over the file area imports files copied to the clipboard.
    ''' </summary>
    Private Sub CheckClipBoard(ByVal sender As Object, ByVal e As MouseEventArgs) Handles clbMergeFiles.MouseUp, tpAddFiles.MouseUp, pnlAddFilesBorder.MouseUp
        checkClipBoardFiles()
    End Sub

    ''' <summary>
    ''' Drops over the list, the page or the form all go through populateList, with the same type
    ''' and duplicate checks.
    ''' </summary>
    Private Sub clbMergeFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles clbMergeFiles.DragDrop, tpAddFiles.DragDrop, Me.DragDrop
        Dim PathList As New List(Of String)
        PathList.AddRange(DirectCast(e.Data.GetData(DataFormats.FileDrop, True), String()))
        populateList(PathList)
    End Sub
    Private Sub clbMergeFiles_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles clbMergeFiles.DragEnter, tpAddFiles.DragEnter, Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Marking the drag as Copy only for file drops means other data cannot be dropped.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub frmMergeWizard_FormClosed(sender As Object, e As EventArgs) Handles Me.FormClosed
        RevertRegSettings()
    End Sub
    Private Sub rbExpenditure_CheckedChanged(sender As Object, e As EventArgs) Handles rbExpenditure.CheckedChanged
        btnNext.Enabled = True
    End Sub
    Private Sub rbRevenue_CheckedChanged(sender As Object, e As EventArgs) Handles rbRevenue.CheckedChanged
        btnNext.Enabled = True
    End Sub
    Private Sub checkClipBoardFiles()

        Dim clipboardData As IDataObject = Clipboard.GetDataObject()

        If clipboardData IsNot Nothing AndAlso clipboardData.GetDataPresent(DataFormats.FileDrop) Then
            Dim PathList As New List(Of String)
            PathList.AddRange(CType(clipboardData.GetData(DataFormats.FileDrop), String()))

            populateList(PathList)

            ' Clearing the clipboard stops the same files from being imported again on the next
            ' mouse-up.
            Clipboard.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Validates each path and appends it to both MergeCollection and clbMergeFiles. Any exception
    ''' for one path, such as a name shorter than three characters making Substring fail, silently
    ''' skips that path only.
    ''' </summary>
    Private Sub populateList(ByVal listPaths As List(Of String))
        For Each filePath In listPaths
            Try
                If FileType = "Expenditure" Then
                    Dim NewFile As New FileClass
                    With NewFile
                        .FileDate = IO.File.GetLastWriteTime(filePath)
                        .FileName = IO.Path.GetFileName(filePath)
                        .FolderPath = IO.Path.GetDirectoryName(filePath)
                        .Selected = False
                    End With

                    ' Display line: the date is left-padded to 25 characters, followed by 35 minus
                    ' its length in spaces, then the lowercased name padded to 25. For a
                    ' 20-character date that gives 5 leading spaces and 15 trailing ones, so every
                    ' name starts after 40 characters.
                    Dim ListedDate As String = String.Format("{0:MMM dd,yyyy hh:mm tt}", NewFile.FileDate)
                    Dim PaddedName As String = LCase(NewFile.FileName).PadRight(25)
                    Dim PaddedDate As String = ListedDate.PadLeft(25)
                    Dim DateGap As Integer = 35 - (Len(ListedDate))
                    Dim FileNameAndDate As String = PaddedDate & Space(DateGap) & PaddedName

                    ' A wrong prefix ends the whole call, so the remaining paths in the batch are
                    ' not added either.
                    If LCase(NewFile.FileName).Substring(0, 3) <> "exp" Then
                        MsgBox("This file is not an Expenditure file.")
                        Exit Sub
                    End If
                    ' Files count as duplicates when their display text matches: the same
                    ' lowercased name and the same last-write minute, whatever their folders. A
                    ' match also ends the call for the rest of the batch.
                    For x = 0 To clbMergeFiles.Items.Count - 1
                        If clbMergeFiles.Items(x) <> FileNameAndDate Then

                        Else
                            MsgBox("You cannot add an item that is already in the list.")
                            Exit Sub
                        End If
                    Next
                    ' The FileClass and its display line are added together so that
                    ' GetCheckedValues can find one from the other.
                    MergeCollection.Add(NewFile)
                    clbMergeFiles.Items.Add(FileNameAndDate)

                End If


                If FileType = "Revenue" Then
                    Dim NewFile As New FileClass
                    With NewFile
                        .FileDate = IO.File.GetLastWriteTime(filePath)
                        .FileName = IO.Path.GetFileName(filePath)
                        .FolderPath = IO.Path.GetDirectoryName(filePath)
                        .Selected = False
                    End With

                    Dim ListedDate As String = String.Format("{0:MMM dd,yyyy hh:mm tt}", NewFile.FileDate)
                    Dim PaddedName As String = LCase(NewFile.FileName).PadRight(25)
                    Dim PaddedDate As String = ListedDate.PadLeft(25)
                    Dim DateGap As Integer = 35 - (Len(ListedDate))
                    Dim FileNameAndDate As String = PaddedDate & Space(DateGap) & PaddedName
                    ' The Revenue branch repeats the Expenditure steps with the "rev" prefix.
                    If LCase(NewFile.FileName).Substring(0, 3) <> "rev" Then
                        MsgBox("This file is not a Revenue file.")
                        Exit Sub
                    End If

                    For x = 0 To clbMergeFiles.Items.Count - 1
                        If clbMergeFiles.Items(x) <> FileNameAndDate Then

                        Else
                            MsgBox("You cannot add an item that is already in the list.")
                            Exit Sub
                        End If
                    Next

                    MergeCollection.Add(NewFile)
                    clbMergeFiles.Items.Add(FileNameAndDate)
                End If

            Catch ex As Exception
            End Try
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds the candidate list from the folders in Paths. It needs MergeCollection and the list
    ''' box to start empty, because an entry already listed would be flagged Duplicate and then
    ''' dropped by GetCheckedValues.
    ''' </summary>
    Private Sub LoadAddFiles()

        Dim MyFileNames As String()
        Dim FilePath As String
        Dim FileDate As Date
        Dim AlreadyListed As Boolean
        Dim ListedDate As String
        Dim FileName As String
        Dim MyFilesToAdd As New List(Of String)

        ' Documents is added each time this runs, and AddPathsToList has usually added it already.
        ' Its files are gathered repeatedly, and the display-text check below keeps one line for
        ' each.
        If Directory.Exists(Globals.Paths.MyDocumentsPath) Then
            Me.Paths.Add(Globals.Paths.MyDocumentsPath)
        End If
        For i As Integer = 0 To Me.Paths.Count - 1
            Try
                If FileType = "Expenditure" Then

                    ' A folder that is missing or unreadable throws and is skipped by the Catch.
                    MyFileNames = IO.Directory.GetFiles(Me.Paths.Item(i), "Exp*.*")

                Else
                    MyFileNames = IO.Directory.GetFiles(Me.Paths.Item(i), "Rev*.*")

                End If


                ' An empty result has UBound -1, so the loop body never runs.
                For j As Integer = 0 To UBound(MyFileNames)
                    MyFilesToAdd.Add(MyFileNames(j))
                Next

            Catch ex As Exception
            End Try
        Next

        For i As Integer = 0 To MyFilesToAdd.Count - 1
            Dim MyFile As New FileClass
            FilePath = MyFilesToAdd.Item(i)

            With MyFile
                .FileDate = IO.File.GetLastWriteTime(FilePath)
                .FileName = IO.Path.GetFileName(FilePath)
                .FolderPath = IO.Path.GetDirectoryName(FilePath)
                .Selected = False
            End With
            MergeCollection.Add(MyFile)

        Next 'Fills the listbox
        ' Every entry, old or new, is reset to unselected.
        For i As Integer = 0 To MergeCollection.Count - 1

            AlreadyListed = False
            FileDate = MergeCollection(i).FileDate
            ListedDate = String.Format("{0:MMM dd,yyyy hh:mm tt}", FileDate)

            FileName = MergeCollection(i).FileName
            MergeCollection(i).Selected = False
            FileName = LCase(FileName)

            Dim PaddedName As String = FileName.PadRight(25)
            Dim PaddedDate As String = ListedDate.PadLeft(25, " "c)
            Dim DateGap As Integer = 35 - (Len(ListedDate))
            Dim FileNameAndDate As String = PaddedDate & Space(DateGap) & PaddedName

            For x As Integer = 0 To clbMergeFiles.Items.Count - 1
                If clbMergeFiles.Items(x) = FileNameAndDate Then

                    AlreadyListed = True
                End If
            Next
            If AlreadyListed = False Then

                clbMergeFiles.Items.Add(FileNameAndDate)
            Else
                ' Entries whose line is already listed stay in MergeCollection but are flagged, so
                ' GetCheckedValues can drop them and keep one FileClass per line.
                MergeCollection(i).Duplicate = True
            End If

        Next

    End Sub
    Private Sub CreateMergeDirectory()
        If Directory.Exists(Globals.Paths.MergePath) = False Then
            Directory.CreateDirectory(Globals.Paths.MergePath)
        End If
    End Sub
    ''' <summary>
    ''' Walks the folder tree depth first and lists children before their parent, down to maxDepth
    ''' levels below startPath. For CYBELIO containing only Merge, it returns Merge and then
    ''' CYBELIO. At depth 0 it also clears Paths.
    ''' </summary>
    Private Function GetPathsList(ByVal startPath As String, ByVal maxDepth As Integer, Optional ByVal currentDepth As Integer = 0) As List(Of String)
        Dim directories As New List(Of String)
        If currentDepth = 0 Then
            Paths.Clear()
        End If
        Try
            For Each subDir As String In Directory.GetDirectories(startPath)
                ' At maxDepth the folder itself is still added, but its subfolders are not
                ' visited.
                If currentDepth < maxDepth Then
                    directories.AddRange(GetPathsList(subDir, maxDepth, currentDepth + 1))
                End If
            Next
            ' An unreadable or missing folder throws before this Add, so it is left out entirely
            ' and returns an empty list. Its siblings are still listed.
            directories.Add(startPath)
        Catch ex As Exception
        End Try
        Return directories
    End Function
    ''' <summary>
    ''' Reduces MergeCollection to the files whose lines are checked.
    ''' </summary>
    Private Sub GetCheckedValues()

        'used to reference checked item in checkedlistbox
        For i As Integer = 0 To MergeCollection.Count - 1
            For e As Integer = 0 To clbMergeFiles.CheckedItems.Count - 1
                ' A checked line is matched to a file by its lowercased name and its listed date
                ' in the display text. The folder plays no part in the match.
                If clbMergeFiles.CheckedItems(e).contains(LCase(MergeCollection(i).FileName)) AndAlso
                    clbMergeFiles.CheckedItems(e).contains(String.Format("{0:MMM dd,yyyy hh:mm tt}", MergeCollection(i).FileDate)) Then
                    MergeCollection(i).Selected = True
                End If
            Next
        Next
        ' Walks backwards so that RemoveAt does not shift entries that have not been checked yet.
        ' Duplicate entries match the same checked line as their listed twin, so they are removed
        ' explicitly to avoid parsing a file twice.
        For z As Integer = MergeCollection.Count - 1 To 0 Step -1
            If MergeCollection(z).Duplicate = True Or MergeCollection(z).Selected = False Then
                MergeCollection.RemoveAt(z)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds the printable HTML report from the shared expenditure totals. The same totals also
    ''' fill the results text boxes.
    ''' </summary>
    Private Sub LoadBrowserWithVariablesExpenditure()

        Dim builder As New StringBuilder()
        builder.AppendLine("<p>&nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; 
                        &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; 
                        &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; 
                        &nbsp;<img src='https://images.example/cloud-logo.png' alt= width=124 height=124 /></p>
                        <h4 style<p><em>&nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;
                        &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;
                        &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;CYBELIO Merge Program Results</em></p></span></h4>
                        <p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p>  
                        <p>Expenditure Function 5200's Total:</p>")

        builder.AppendLine(FormatCurrency(Expend5200s))

        builder.AppendLine("<p>&nbsp;</p><p>Expenditure Function 5600 total:</p>")


        builder.AppendLine(FormatCurrency(Expend5600))

        builder.AppendLine("<p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p>
                       <blockquote><p><em>Note: Please ensure your Expenditure totals for 5200s and 5600 match your Revenue totals or they will be kicked out by the state department.</em></p></blockquote>")
        ' Setting DocumentText replaces whatever report was shown before.
        wbReportBrowser.DocumentText = builder.ToString()
    End Sub
    ''' <summary>
    ''' Revenue version of the report, using the revenue totals and labels.
    ''' </summary>
    Private Sub LoadBrowserWithVariablesRevenue()
        Dim builder As New StringBuilder()

        builder.AppendLine("<p>&nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; 
                               &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; 
                               &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; 
                               &nbsp;<img src='https://images.example/cloud-logo.png' alt= width=124 height=124 /></p>
                               <h4 style<p><em>&nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;
                               &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;
                               &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;CYBELIO Merge Program Results</em></p></span></h4>
                               <p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p>
                               <p>Revenue Source 5120-5190 Total:</p>")
        builder.AppendLine(FormatCurrency(Revenue5120s))

        builder.AppendLine("<p>&nbsp;</p><p>Revenue Source 5600 total:</p>")

        builder.AppendLine(FormatCurrency(Revenue5600))

        builder.AppendLine("<p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p><p>&nbsp;</p> 
                       <blockquote><p><em>Note: Please ensure your Revenue totals for 5120-5190 and 5600 match your Expenditure totals or they will be kicked out by the state department.</em></p></blockquote>")
        wbReportBrowser.DocumentText = builder.ToString()
    End Sub

    ''' <summary>
    ''' Blanks the header and footer values under the current user's Internet Explorer PageSetup
    ''' key, opening it writable through HKCU\SOFTWARE.
    ''' </summary>
    Private Sub SetRegistryEntries()
        Dim reg As RegistryKey
        Dim regCurrentUser As RegistryKey
        Dim SubKey As String
        SubKey = "Microsoft\Internet Explorer\PageSetup"
        Try
            regCurrentUser = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)

            If regCurrentUser Is Nothing Then
            Else
                reg = regCurrentUser.OpenSubKey(SubKey, True)

                ' Without a page-setup key there is nothing to blank or restore.
                If reg IsNot Nothing Then
                    ' Previous values are saved before the first blanking so RevertRegSettings can
                    ' put them back. A later print would only save the blanked values.
                    If IsRegistryModified = False Then
                        IEFooterPrevious = CStr(reg.GetValue("footer", ""))
                        IEHeaderPrevious = CStr(reg.GetValue("header", ""))
                    End If
                    IsRegistryModified = True

                    reg.SetValue("footer", "")
                    reg.SetValue("header", "")
                End If

                If regCurrentUser IsNot Nothing Then
                    ' Both keys are closed here, and neither is left open on the normal path.
                    regCurrentUser.Close()
                End If

                If reg IsNot Nothing Then
                    reg.Close()
                End If

            End If

        Catch ex As Exception
            ' Errors are rethrown unchanged to the print button's caller.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Writes the saved header and footer back and then clears IsRegistryModified.
    ''' </summary>
    Private Sub RevertRegSettings()
        If IsRegistryModified = False Then
            Exit Sub
        End If
        Dim reg As RegistryKey
        Dim regCurrentUser As RegistryKey
        Dim SubKey As String
        SubKey = "Microsoft\Internet Explorer\PageSetup"
        Try
            regCurrentUser = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            If regCurrentUser Is Nothing Then
                Exit Sub
            Else
                reg = regCurrentUser.OpenSubKey(SubKey, True)
                ' Only non-empty saved values are written. An originally empty value was already
                ' blanked to "", so it ends up as it was.
                If IEFooterPrevious <> "" Then
                    reg.SetValue("footer", IEFooterPrevious)
                End If
                If IEHeaderPrevious <> "" Then
                    reg.SetValue("header", IEHeaderPrevious)
                End If
                If regCurrentUser IsNot Nothing Then
                    regCurrentUser.Close()
                End If
                If reg IsNot Nothing Then
                    reg.Close()
                End If
            End If
        Catch ex As Exception
            ' After a failure the flag stays True, so a later call tries again.
            Throw
        End Try
        IsRegistryModified = False
    End Sub

End Class
