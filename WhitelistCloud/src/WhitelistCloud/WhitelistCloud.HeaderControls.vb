' Declares the form's controls and components as Friend WithEvents fields of a partial Form class,
' so code elsewhere in the class can reach them and attach handlers through Handles clauses.
Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With WithEvents, a Handles clause follows whatever instance the field holds, so assigning a
    ''' new control detaches handlers from the old one and attaches them to the new one.
    ''' </summary>
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pbxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents tbnHeaderName As System.Windows.Forms.Label
    Friend WithEvents niNotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miExitProgram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miLogOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgvNotifications As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so it must not touch controls; ProgressChanged and
    ''' RunWorkerCompleted return to the UI thread when started from it.
    ''' </summary>
    Friend WithEvents bgwImageLoader As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' A Forms Timer raises Tick on the UI thread, so a slow handler stalls the whole form.
    ''' </summary>
    Friend WithEvents dispatcherTimer As System.Windows.Forms.Timer
    Friend WithEvents timerPrediction As System.Windows.Forms.Timer
    Friend WithEvents pnlPredictionSettings As System.Windows.Forms.Panel
    Friend WithEvents lblPredictionSetting1 As System.Windows.Forms.Label
    Friend WithEvents lblPredictionSetting2 As System.Windows.Forms.Label
    Friend WithEvents lblPredictionSetting3 As System.Windows.Forms.Label
    Friend WithEvents lblPredictionSetting4 As System.Windows.Forms.Label
    Friend WithEvents lblPredictionSetting5 As System.Windows.Forms.Label
    Friend WithEvents lblPredictionSetting0 As System.Windows.Forms.Label
    Friend WithEvents btnPredictionSave As System.Windows.Forms.Button
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents pnlFollow As System.Windows.Forms.Panel
    Friend WithEvents TextBlock13 As System.Windows.Forms.Label
    Friend WithEvents TextBlock10 As System.Windows.Forms.Label
    Friend WithEvents TextBlock12 As System.Windows.Forms.Label
    Friend WithEvents TextBlock1 As System.Windows.Forms.Label
    Friend WithEvents TextBlock4 As System.Windows.Forms.Label
    Friend WithEvents TextBlock6 As System.Windows.Forms.Label
    Friend WithEvents TextBlock2 As System.Windows.Forms.Label
End Class
End Namespace
