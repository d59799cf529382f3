Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_LoadingSplash
	Inherits System.Windows.Forms.UserControl

	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer

	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form. 
	'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.LC_Content = New DevExpress.XtraLayout.LayoutControl()
        Me.lblDescription = New DevExpress.XtraEditors.LabelControl()
        Me.lblCaption = New DevExpress.XtraEditors.LabelControl()
        Me.CTRL_LoadingProgress = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.CTRL_LoadingForeground = New DevExpress.XtraEditors.ProgressBarControl()
        Me.LCG_Content = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LCI_Progress = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LCI_Marquee = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LCI_Image = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.CTRL_LbCaption = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CTRL_LbDescription = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.LC_Content, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LC_Content.SuspendLayout()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CTRL_LoadingForeground.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCG_Content, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_Progress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_Marquee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LCI_Image, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CTRL_LbCaption, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CTRL_LbDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LC_Content
        '
        Me.LC_Content.AutoScroll = False
        Me.LC_Content.BackColor = System.Drawing.Color.Transparent
        Me.LC_Content.Controls.Add(Me.lblDescription)
        Me.LC_Content.Controls.Add(Me.lblCaption)
        Me.LC_Content.Controls.Add(Me.CTRL_LoadingProgress)
        Me.LC_Content.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.LC_Content.Controls.Add(Me.CTRL_LoadingForeground)
        Me.LC_Content.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LC_Content.Location = New System.Drawing.Point(0, 0)
        Me.LC_Content.Name = "LC_Content"
        Me.LC_Content.OptionsView.ItemBorderColor = System.Drawing.Color.Transparent
        Me.LC_Content.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LC_Content.Root = Me.LCG_Content
        Me.LC_Content.Size = New System.Drawing.Size(300, 80)
        Me.LC_Content.TabIndex = 0
        Me.LC_Content.Text = "LC_Content"
        '
        'lblDescription
        '
        Me.lblDescription.AutoEllipsis = True
        Me.lblDescription.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblDescription.Location = New System.Drawing.Point(60, 41)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.ShowToolTips = False
        Me.lblDescription.Size = New System.Drawing.Size(232, 13)
        Me.lblDescription.StyleController = Me.LC_Content
        Me.lblDescription.TabIndex = 9
        Me.lblDescription.Text = "LabelControl2"
        '
        'lblCaption
        '
        Me.lblCaption.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.lblCaption.Appearance.Options.UseFont = True
        Me.lblCaption.AutoEllipsis = True
        Me.lblCaption.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblCaption.Location = New System.Drawing.Point(60, 18)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.ShowToolTips = False
        Me.lblCaption.Size = New System.Drawing.Size(232, 19)
        Me.lblCaption.StyleController = Me.LC_Content
        Me.lblCaption.TabIndex = 8
        Me.lblCaption.Text = "LabelControl1"
        '
        'CTRL_LoadingProgress
        '
        Me.CTRL_LoadingProgress.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.CTRL_LoadingProgress.Appearance.Options.UseBackColor = True
        Me.CTRL_LoadingProgress.AutoHeight = True
        Me.CTRL_LoadingProgress.BarAnimationElementThickness = 2
        Me.CTRL_LoadingProgress.Location = New System.Drawing.Point(7, 22)
        Me.CTRL_LoadingProgress.Name = "CTRL_LoadingProgress"
        Me.CTRL_LoadingProgress.ShowCaption = False
        Me.CTRL_LoadingProgress.ShowDescription = False
        Me.CTRL_LoadingProgress.ShowToolTips = False
        Me.CTRL_LoadingProgress.Size = New System.Drawing.Size(50, 35)
        Me.CTRL_LoadingProgress.StyleController = Me.LC_Content
        Me.CTRL_LoadingProgress.TabIndex = 7
        Me.CTRL_LoadingProgress.Text = "CTRL_LoadingProgress"
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(60, 88)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.ShowToolTips = False
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(232, 14)
        Me.MarqueeProgressBarControl1.StyleController = Me.LC_Content
        Me.MarqueeProgressBarControl1.TabIndex = 6
        '
        'CTRL_LoadingForeground
        '
        Me.CTRL_LoadingForeground.Location = New System.Drawing.Point(60, 68)
        Me.CTRL_LoadingForeground.Name = "CTRL_LoadingForeground"
        Me.CTRL_LoadingForeground.Properties.ShowTitle = True
        Me.CTRL_LoadingForeground.ShowToolTips = False
        Me.CTRL_LoadingForeground.Size = New System.Drawing.Size(232, 16)
        Me.CTRL_LoadingForeground.StyleController = Me.LC_Content
        Me.CTRL_LoadingForeground.TabIndex = 5
        '
        'LCG_Content
        '
        Me.LCG_Content.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem5, Me.LCI_Progress, Me.LCI_Marquee, Me.LCI_Image, Me.EmptySpaceItem1, Me.CTRL_LbCaption, Me.CTRL_LbDescription})
        Me.LCG_Content.Name = "Root"
        Me.LCG_Content.Padding = New DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5)
        Me.LCG_Content.Size = New System.Drawing.Size(300, 110)
        Me.LCG_Content.TextVisible = False
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(52, 0)
        Me.EmptySpaceItem5.MinSize = New System.Drawing.Size(10, 10)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(236, 10)
        Me.EmptySpaceItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'LCI_Progress
        '
        Me.LCI_Progress.Control = Me.CTRL_LoadingForeground
        Me.LCI_Progress.Location = New System.Drawing.Point(52, 60)
        Me.LCI_Progress.Name = "LCI_Progress"
        Me.LCI_Progress.Size = New System.Drawing.Size(236, 20)
        Me.LCI_Progress.TextSize = New System.Drawing.Size(0, 0)
        Me.LCI_Progress.TextVisible = False
        Me.LCI_Progress.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LCI_Marquee
        '
        Me.LCI_Marquee.Control = Me.MarqueeProgressBarControl1
        Me.LCI_Marquee.Location = New System.Drawing.Point(52, 80)
        Me.LCI_Marquee.Name = "LCI_Marquee"
        Me.LCI_Marquee.Size = New System.Drawing.Size(236, 18)
        Me.LCI_Marquee.TextSize = New System.Drawing.Size(0, 0)
        Me.LCI_Marquee.TextVisible = False
        Me.LCI_Marquee.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LCI_Image
        '
        Me.LCI_Image.Control = Me.CTRL_LoadingProgress
        Me.LCI_Image.Location = New System.Drawing.Point(0, 0)
        Me.LCI_Image.Name = "LCI_Image"
        Me.LCI_Image.Padding = New DevExpress.XtraLayout.Utils.Padding(1, 1, 16, 1)
        Me.LCI_Image.Size = New System.Drawing.Size(52, 98)
        Me.LCI_Image.TextSize = New System.Drawing.Size(0, 0)
        Me.LCI_Image.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(52, 50)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(236, 10)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'CTRL_LbCaption
        '
        Me.CTRL_LbCaption.Control = Me.lblCaption
        Me.CTRL_LbCaption.Location = New System.Drawing.Point(52, 10)
        Me.CTRL_LbCaption.Name = "CTRL_LbCaption"
        Me.CTRL_LbCaption.Size = New System.Drawing.Size(236, 23)
        Me.CTRL_LbCaption.TextSize = New System.Drawing.Size(0, 0)
        Me.CTRL_LbCaption.TextVisible = False
        '
        'CTRL_LbDescription
        '
        Me.CTRL_LbDescription.Control = Me.lblDescription
        Me.CTRL_LbDescription.Location = New System.Drawing.Point(52, 33)
        Me.CTRL_LbDescription.Name = "CTRL_LbDescription"
        Me.CTRL_LbDescription.Size = New System.Drawing.Size(236, 17)
        Me.CTRL_LbDescription.TextSize = New System.Drawing.Size(0, 0)
        Me.CTRL_LbDescription.TextVisible = False
        '
        'CTRL_LoadingSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Controls.Add(Me.LC_Content)
        Me.Name = "CTRL_LoadingSplash"
        Me.Size = New System.Drawing.Size(300, 80)
        CType(Me.LC_Content, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LC_Content.ResumeLayout(False)
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CTRL_LoadingForeground.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCG_Content, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_Progress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_Marquee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LCI_Image, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CTRL_LbCaption, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CTRL_LbDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents CTRL_LoadingProgress As DevExpress.XtraWaitForm.ProgressPanel
    Private WithEvents LCG_Content As DevExpress.XtraLayout.LayoutControlGroup
    Private WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Private WithEvents LCI_Progress As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LC_Content As DevExpress.XtraLayout.LayoutControl
	Private WithEvents LCI_Image As DevExpress.XtraLayout.LayoutControlItem
	Private WithEvents LCI_Marquee As DevExpress.XtraLayout.LayoutControlItem
	Private WithEvents CTRL_LbCaption As DevExpress.XtraLayout.LayoutControlItem
	Private WithEvents CTRL_LbDescription As DevExpress.XtraLayout.LayoutControlItem
	Private WithEvents lblDescription As DevExpress.XtraEditors.LabelControl
	Private WithEvents lblCaption As DevExpress.XtraEditors.LabelControl
	Private WithEvents CTRL_LoadingForeground As DevExpress.XtraEditors.ProgressBarControl
End Class
End Namespace
