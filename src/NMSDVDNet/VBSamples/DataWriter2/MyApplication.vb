Namespace My
    ' The program's start: My.Application shows frmMain as the main form.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.NMSDVDNet.VBSamples.DataWriter2.frmMain
        End Sub
    End Class
End Namespace
