<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CProgressBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlBar As System.Windows.Forms.Panel
    Friend WithEvents lblPercent As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlBar = New System.Windows.Forms.Panel
        Me.lblPercent = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlBar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Name = "Panel1"
        '
        'pnlBar
        '
        Me.pnlBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBar.Name = "pnlBar"
        Me.pnlBar.Width = 0
        '
        'lblPercent
        '
        Me.lblPercent.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblPercent.Name = "lblPercent"
        Me.lblPercent.Size = New System.Drawing.Size(44, 20)
        Me.lblPercent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CProgressBar
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblPercent)
        Me.Name = "CProgressBar"
        Me.Size = New System.Drawing.Size(384, 24)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
