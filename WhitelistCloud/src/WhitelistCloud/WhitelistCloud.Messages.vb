Imports System.Management
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Diagnostics.Eventing.Reader

Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits System.Windows.Forms.Form

    Private ez As WhitelistItem
    Friend WithEvents ic As System.Windows.Forms.Button
    Friend WithEvents id As System.Windows.Forms.Label
    Friend WithEvents ie As System.Windows.Forms.Label
    Friend WithEvents ig As System.Windows.Forms.Button
    Friend WithEvents ih As System.Windows.Forms.Button
    Friend WithEvents ii As System.Windows.Forms.Panel
    Friend WithEvents ij As System.Windows.Forms.TextBox
    Friend WithEvents ik As System.Windows.Forms.PictureBox
    Friend WithEvents il As System.Windows.Forms.Label
    Friend WithEvents im As System.Windows.Forms.Label
    Friend WithEvents io As System.Windows.Forms.Label
    Friend WithEvents ip As System.Windows.Forms.Button
    Friend WithEvents iq As System.Windows.Forms.Label
    Friend WithEvents ir As System.Windows.Forms.TextBox
    Friend WithEvents it As System.Windows.Forms.TextBox
    Friend WithEvents iu As System.Windows.Forms.Button
    Friend WithEvents iv As System.Windows.Forms.Label
    Friend WithEvents iw As System.Windows.Forms.ComboBox
    Friend WithEvents ix As System.ComponentModel.BackgroundWorker
    Friend WithEvents iy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents iz As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ja As System.Windows.Forms.Label



    ''' <summary>
    ''' Reached through BeginInvoke from the import task, so it runs on the UI thread; the limit is
    ''' shown in whole MB: 524288000 / 1024 ^ 2 = 500.
    ''' </summary>
    Private Sub ShowFileSizeError()
        LabelStop.Text = Tx(67) & Math.Round(AppGlobals.MaxFileSize / 1024 ^ 2, 0) & Tx(70)
    End Sub

    ''' <summary>
    ''' Same 500 MB limit as ShowFileSizeError, framed by other texts.
    ''' </summary>
    Private Sub ShowDroppedFileSizeError()
        LabelStop.Text = Tx(68) & Math.Round(AppGlobals.MaxFileSize / 1024 ^ 2, 0) & Tx(63)
    End Sub

    ''' <summary>
    ''' Started by Task.Run from the firewall toggle, so it runs off the UI thread: it saves
    ''' currentWhitelistItem's user verdict in the local whitelist, then reshows the item.
    ''' </summary>
    Private Sub BackgroundWork()
        AppGlobals.WhitelistDatabase.UpdateUserFalsePositive(currentWhitelistItem)
        ' ListView_SelectedIndexChanged marshals itself onto the UI thread with Invoke, so this
        ' call is safe from the pool thread and finishes before the toggle handler continues.
        ListView_SelectedIndexChanged(currentWhitelistItem)
    End Sub

    ''' <summary>
    ''' The window's hidden-string accessor: it returns the text it is given, and an index gives none.
    ''' </summary>
    Private Function Tx(index As Integer) As String
        Return String.Empty
    End Function


End Class
End Namespace
