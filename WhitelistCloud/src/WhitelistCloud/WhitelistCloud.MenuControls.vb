' Declares, as one part of a partial Form class, the controls, a timer and seven grid text columns
' that the form's code reaches by field. Each field is Friend and WithEvents, so code anywhere in
' the assembly can use it, and methods of this class can bind its events with Handles clauses;
' assigning a new object to a field moves those handlers to it.
Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every field stays Nothing until assigned, and Handles bindings take effect only once a field
    ''' holds an object.
    ''' </summary>
    Friend WithEvents mnMinimize As System.Windows.Forms.Label
    Friend WithEvents mnClose As System.Windows.Forms.Label
    ''' <summary>
    ''' A panel raises drag-and-drop events only while its AllowDrop property is True.
    ''' </summary>
    Friend WithEvents pnlDropZone As System.Windows.Forms.Panel
    Friend WithEvents btnAction1 As System.Windows.Forms.Button
    Friend WithEvents btnAction2 As System.Windows.Forms.Button
    Friend WithEvents lblInfo1 As System.Windows.Forms.Label
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    Friend WithEvents btnAction3 As System.Windows.Forms.Button
    Friend WithEvents btnAction4 As System.Windows.Forms.Button
    Friend WithEvents lblInfo3 As System.Windows.Forms.Label
    Friend WithEvents lblInfo4 As System.Windows.Forms.Label
    Friend WithEvents lblInfo5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Setting Value outside the Minimum to Maximum range throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblHeader1 As System.Windows.Forms.Label
    Friend WithEvents lblHeader2 As System.Windows.Forms.Label
    Friend WithEvents lblHeader3 As System.Windows.Forms.Label
    Friend WithEvents lblMenu1 As System.Windows.Forms.Label
    Friend WithEvents lblMenu2 As System.Windows.Forms.Label
    Friend WithEvents pnlContent1 As System.Windows.Forms.Panel
    Friend WithEvents pnlContent2 As System.Windows.Forms.Panel
    Friend WithEvents lblInfo6 As System.Windows.Forms.Label
    ''' <summary>
    ''' CheckedChanged fires for code changes as well as clicks, so setting Checked in code also
    ''' runs its handlers.
    ''' </summary>
    Friend WithEvents chkOption1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOption2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOption3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOption4 As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDropZone2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' SelectedIndex is -1 while nothing is selected.
    ''' </summary>
    Friend WithEvents cboSelection As System.Windows.Forms.ComboBox
    Friend WithEvents chkOption5 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This timer raises Tick on the UI thread, so its handlers may update these controls directly.
    ''' </summary>
    Friend WithEvents tmrMain As System.Windows.Forms.Timer
    Friend WithEvents btnAction5 As System.Windows.Forms.Button
    Friend WithEvents chkOption6 As System.Windows.Forms.CheckBox
    Friend WithEvents btnAction6 As System.Windows.Forms.Button
    Friend WithEvents lblInfo7 As System.Windows.Forms.Label
    Friend WithEvents lblInfo8 As System.Windows.Forms.Label
    Friend WithEvents lblInfo9 As System.Windows.Forms.Label
    Friend WithEvents lblInfo10 As System.Windows.Forms.Label
    ''' <summary>
    ''' These columns appear only after they are added to a DataGridView's Columns collection.
    ''' </summary>
    Friend WithEvents colColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnAction7 As System.Windows.Forms.Button
    Friend WithEvents btnAction8 As System.Windows.Forms.Button

End Class
End Namespace
