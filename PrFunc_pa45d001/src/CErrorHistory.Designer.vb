<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CErrorHistory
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
    Friend WithEvents btnUpdate As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents FG_Std As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents CJaldetoButton1 As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btnResetErrRec As JALDETO.GUI.Controls.CJaldetoButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CErrorHistory))
		Me.FG_Std = New C1.Win.C1FlexGrid.C1FlexGrid
		Me.lblHeader = New System.Windows.Forms.Label
		Me.lblFooter = New System.Windows.Forms.Label
		Me.btnUpdate = New JALDETO.GUI.Controls.CJaldetoButton
		Me.CJaldetoButton1 = New JALDETO.GUI.Controls.CJaldetoButton
		Me.btnResetErrRec = New JALDETO.GUI.Controls.CJaldetoButton
		CType(Me.FG_Std, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'FG_Std
		'
		Me.FG_Std.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.FG_Std.ColumnInfo = resources.GetString("FG_Std.ColumnInfo")
		Me.FG_Std.ExtendLastCol = True
		Me.FG_Std.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FG_Std.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.FG_Std.Location = New System.Drawing.Point(36, 40)
		Me.FG_Std.Name = "FG_Std"
		Me.FG_Std.Rows.Count = 1
		Me.FG_Std.Rows.DefaultSize = 18
		Me.FG_Std.Rows.MinSize = 24
		Me.FG_Std.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.FG_Std.Size = New System.Drawing.Size(512, 295)
		Me.FG_Std.StyleInfo = resources.GetString("FG_Std.StyleInfo")
		Me.FG_Std.TabIndex = 0
		'
		'lblHeader
		'
		Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
		Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHeader.Location = New System.Drawing.Point(0, 0)
		Me.lblHeader.Name = "lblHeader"
		Me.lblHeader.Size = New System.Drawing.Size(594, 32)
		Me.lblHeader.TabIndex = 16
		Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblFooter
		'
		Me.lblFooter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
		Me.lblFooter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFooter.Location = New System.Drawing.Point(0, 338)
		Me.lblFooter.Name = "lblFooter"
		Me.lblFooter.Size = New System.Drawing.Size(594, 45)
		Me.lblFooter.TabIndex = 17
		Me.lblFooter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'btnUpdate
		'
		Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.btnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.btnUpdate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.btnUpdate.Location = New System.Drawing.Point(93, 348)
		Me.btnUpdate.Name = "btnUpdate"
		Me.btnUpdate.ParentBackColorWhite = False
		Me.btnUpdate.Size = New System.Drawing.Size(200, 28)
		Me.btnUpdate.TabIndex = 18
		Me.btnUpdate.Text = "Update"
		Me.btnUpdate.TranslatorKey = Nothing
		Me.btnUpdate.UseVisualStyleBackColor = False
		'
		'CJaldetoButton1
		'
		Me.CJaldetoButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.CJaldetoButton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.CJaldetoButton1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.CJaldetoButton1.Location = New System.Drawing.Point(384, 348)
		Me.CJaldetoButton1.Name = "CJaldetoButton1"
		Me.CJaldetoButton1.ParentBackColorWhite = False
		Me.CJaldetoButton1.Size = New System.Drawing.Size(144, 24)
		Me.CJaldetoButton1.TabIndex = 23
		Me.CJaldetoButton1.Text = "Update"
		Me.CJaldetoButton1.TranslatorKey = Nothing
		Me.CJaldetoButton1.UseVisualStyleBackColor = False
		'
		'btnResetErrRec
		'
		Me.btnResetErrRec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.btnResetErrRec.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
		Me.btnResetErrRec.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.btnResetErrRec.Location = New System.Drawing.Point(320, 348)
		Me.btnResetErrRec.Name = "btnResetErrRec"
		Me.btnResetErrRec.ParentBackColorWhite = False
		Me.btnResetErrRec.Size = New System.Drawing.Size(200, 28)
		Me.btnResetErrRec.TabIndex = 24
		Me.btnResetErrRec.Text = "Reset Error Records"
		Me.btnResetErrRec.TranslatorKey = Nothing
		Me.btnResetErrRec.UseVisualStyleBackColor = False
		'
		'CErrorHistory
		'
		Me.AutoScroll = True
		Me.AutoScrollMinSize = New System.Drawing.Size(586, 366)
		Me.Controls.Add(Me.btnResetErrRec)
		Me.Controls.Add(Me.btnUpdate)
		Me.Controls.Add(Me.lblFooter)
		Me.Controls.Add(Me.lblHeader)
		Me.Controls.Add(Me.FG_Std)
		Me.Controls.Add(Me.CJaldetoButton1)
		Me.Name = "CErrorHistory"
		Me.Size = New System.Drawing.Size(592, 383)
		CType(Me.FG_Std, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
