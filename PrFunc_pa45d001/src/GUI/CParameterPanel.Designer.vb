Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CParameterPanel
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblFooter As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btnWrite As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents FG_Std As C1.Win.C1FlexGrid.C1FlexGrid

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FG_Std = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lblFooter = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.btnUpdate = New JALDETO.GUI.Controls.CJaldetoButton
        Me.btnWrite = New JALDETO.GUI.Controls.CJaldetoButton
        CType(Me.FG_Std, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FG_Std
        '
        Me.FG_Std.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FG_Std.ColumnInfo = "220,292"
        Me.FG_Std.ExtendLastCol = True
        Me.FG_Std.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FG_Std.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.FG_Std.Location = New System.Drawing.Point(36, 40)
        Me.FG_Std.Name = "FG_Std"
        Me.FG_Std.Rows.Count = 1
        Me.FG_Std.Rows.DefaultSize = 18
        Me.FG_Std.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FG_Std.Size = New System.Drawing.Size(512, 220)
        Me.FG_Std.StyleInfo = "Normal=LeftCenter;Fixed=LeftCenter"
        Me.FG_Std.TabIndex = 0
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(594, 32)
        Me.lblHeader.TabIndex = 16
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFile
        '
        Me.lblFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFile.Location = New System.Drawing.Point(36, 270)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(80, 20)
        '
        'txtFile
        '
        Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFile.Location = New System.Drawing.Point(120, 268)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(428, 22)
        Me.txtFile.TabIndex = 1
        '
        'lblFooter
        '
        Me.lblFooter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFooter.Location = New System.Drawing.Point(0, 356)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(594, 84)
        Me.lblFooter.TabIndex = 17
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnUpdate.Location = New System.Drawing.Point(36, 366)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(200, 28)
        Me.btnUpdate.TabIndex = 18
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'btnWrite
        '
        Me.btnWrite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnWrite.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnWrite.Location = New System.Drawing.Point(256, 366)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(200, 28)
        Me.btnWrite.TabIndex = 19
        Me.btnWrite.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(36, 400)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(512, 34)
        Me.lblStatus.TabIndex = 20
        '
        'CParameterPanel
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnWrite)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblFooter)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.FG_Std)
        Me.Name = "CParameterPanel"
        Me.Size = New System.Drawing.Size(592, 440)
        CType(Me.FG_Std, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
