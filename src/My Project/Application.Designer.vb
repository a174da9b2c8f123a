Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DraraLin.frmMergeWizard
        End Sub
    End Class
End Namespace
