<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstLog = New System.Windows.Forms.ListView()
        Me.colTime = New System.Windows.Forms.ColumnHeader()
        Me.colType = New System.Windows.Forms.ColumnHeader()
        Me.colSource = New System.Windows.Forms.ColumnHeader()
        Me.colMessage = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lstLog
        '
        Me.lstLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTime, Me.colType, Me.colSource, Me.colMessage})
        Me.lstLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLog.FullRowSelect = True
        Me.lstLog.Name = "lstLog"
        Me.lstLog.View = System.Windows.Forms.View.Details
        '
        'colTime
        '
        Me.colTime.Text = "Time"
        Me.colTime.Width = 140
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.Width = 60
        '
        'colSource
        '
        Me.colSource.Text = "Source"
        Me.colSource.Width = 120
        '
        'colMessage
        '
        Me.colMessage.Text = "Message"
        Me.colMessage.Width = 500
        '
        'frmLog
        '
        Me.ClientSize = New System.Drawing.Size(840, 420)
        Me.Controls.Add(Me.lstLog)
        Me.Name = "frmLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "View Log"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstLog As System.Windows.Forms.ListView
    Friend WithEvents colTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMessage As System.Windows.Forms.ColumnHeader
End Class
