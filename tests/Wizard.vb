<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the wizard as the program does, with its Documents and Merge folders in a new folder,
''' and steps it as a user would.
''' </summary>
Friend Module Wizard
    Public Documents As String

    ''' <summary>
    ''' Sets what a new run of the program starts with: no quit message left from an earlier test's
    ''' Application.Exit, the shared values unset, and Documents and the Merge folder in a new folder.
    ''' </summary>
    Sub NewRun()
        Application.DoEvents()
        frmMergeWizard.Valid = False
        frmMergeWizard.Expend5200s = Nothing
        frmMergeWizard.Expend5600 = Nothing
        frmMergeWizard.Revenue5120s = Nothing
        frmMergeWizard.Revenue5600 = Nothing
        Documents = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Globals.Paths.MyDocumentsPath = Documents
        Globals.Paths.MergePath = Directory.CreateDirectory(Path.Combine(Documents, "Merge")).FullName
    End Sub

    Function Start() As frmMergeWizard
        Dim form As New frmMergeWizard
        form.Show()
        NewRun()
        Return form
    End Function

    Function WriteFile(name As String, ParamArray lines As String()) As String
        Dim filePath = Path.Combine(Documents, name)
        File.WriteAllLines(filePath, lines)
        Return filePath
    End Function

    Function ShownPages(form As frmMergeWizard) As TabPage()
        Return form.tabMergeWizard.TabPages.Cast(Of TabPage).Where(Function(page) page.Visible).ToArray()
    End Function

    Function ListedNames(form As frmMergeWizard) As String()
        Return form.clbMergeFiles.Items.Cast(Of String).Select(Function(line) line.Substring(40).Trim()).ToArray()
    End Function

    ''' <summary>
    ''' Chooses the file type on step 1 and clicks Next to list the files found.
    ''' </summary>
    Sub ChooseType(form As frmMergeWizard, type As String)
        If type = "Revenue" Then form.rbRevenue.Checked = True Else form.rbExpenditure.Checked = True
        form.btnNext.PerformClick()
    End Sub

    ''' <summary>
    ''' Releases the mouse on the file list, which adds the files copied to the clipboard.
    ''' </summary>
    Sub ClickList(form As frmMergeWizard)
        Dim mouseUp = GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        mouseUp.Invoke(form.clbMergeFiles, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    ''' <summary>
    ''' Checks the listed files with these names, one click each, and clicks Next.
    ''' </summary>
    Sub MergeFiles(form As frmMergeWizard, ParamArray names As String())
        For Each name In names
            Dim index = Array.IndexOf(ListedNames(form), name)
            form.clbMergeFiles.SetItemChecked(index, True)
            form.clbMergeFiles.SelectedIndex = index
        Next
        form.btnNext.PerformClick()
    End Sub
End Module

''' <summary>
''' Answers each message box that opens while it runs by clicking its button, as a user would,
''' and keeps the boxes' texts.
''' </summary>
Friend Class MessageBoxes
    Implements IDisposable
    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly Answer As String
    Private WithEvents Clicker As New Timer With {.Interval = 50}

    Sub New(Optional answer As String = "OK")
        Me.Answer = answer
        Clicker.Start()
    End Sub

    Private Sub Clicker_Tick(sender As Object, e As EventArgs) Handles Clicker.Tick
        For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
            Texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
            box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Answer).PerformClick()
        Next
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Clicker.Dispose()
    End Sub
End Class
