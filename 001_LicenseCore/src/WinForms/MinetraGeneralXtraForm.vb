' Shows the progress of long work on the form's status bar, as a message text and a progress bar
' item. Callers run ProgressStart with the step count, then ProgressStep once per unit, then
' ProgressFinish to reset and hide the bar. Every update calls Application.DoEvents so the bar
' repaints while the UI thread is busy.
Namespace WinForms
Public Class MinetraGeneralXtraForm

    Protected Overridable Sub SetProgramMessage(ByVal Message As String)
        StatusMinetraXtraStatusBar.ProgramMessage = Message
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Minimum and value are zeroed before Maximum is set, so the bar starts empty; Maximum 5
    ''' allows five steps.
    ''' </summary>
    Protected Overridable Sub ProgressStart(ByVal Maximum As Integer)
        DirectCast(StatusMinetraXtraStatusBar.ProgressBarEditItem.Edit, DevExpress.XtraEditors.Repository.RepositoryItemProgressBar).Minimum = 0
        StatusMinetraXtraStatusBar.ProgressBarEditItem.EditValue = 0
        DirectCast(StatusMinetraXtraStatusBar.ProgressBarEditItem.Edit, DevExpress.XtraEditors.Repository.RepositoryItemProgressBar).Maximum = Maximum
        StatusMinetraXtraStatusBar.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        Application.DoEvents()
    End Sub

    Protected Overridable Sub ProgressStep()
        ' Steps stop at Maximum: with Maximum 3 and value 3, 3+1 exceeds it, so extra calls do
        ' nothing, and a Nothing value is skipped.
        If StatusMinetraXtraStatusBar.ProgressBarEditItem.EditValue IsNot Nothing AndAlso _
        (StatusMinetraXtraStatusBar.ProgressBarEditItem.EditValue + 1) <= DirectCast(StatusMinetraXtraStatusBar.ProgressBarEditItem.Edit, DevExpress.XtraEditors.Repository.RepositoryItemProgressBar).Maximum Then
            StatusMinetraXtraStatusBar.ProgressBarEditItem.EditValue += 1
            Application.DoEvents()
        End If
    End Sub

    Protected Overridable Sub ProgressFinish()
        DirectCast(StatusMinetraXtraStatusBar.ProgressBarEditItem.Edit, DevExpress.XtraEditors.Repository.RepositoryItemProgressBar).Minimum = 0
        StatusMinetraXtraStatusBar.ProgressBarEditItem.EditValue = 0
        StatusMinetraXtraStatusBar.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        Application.DoEvents()
    End Sub

End Class
End Namespace
