Namespace eBook
Partial Class frmInputRepPrompts
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents sbStatus As System.Windows.Forms.StatusBar
	Friend WithEvents pnlMensaje_ As System.Windows.Forms.StatusBarPanel
	Friend WithEvents pnlRecordStatus_ As System.Windows.Forms.StatusBarPanel
	Friend WithEvents pnlComandos_ As System.Windows.Forms.Panel
	Friend WithEvents Panel As System.Windows.Forms.Panel
	Friend WithEvents groupReportes_ As System.Windows.Forms.GroupBox
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnCancelar_ As System.Windows.Forms.Button
	Friend WithEvents groupResult As System.Windows.Forms.GroupBox
	Public WithEvents pnlAreaTrabajo As System.Windows.Forms.Panel
	Friend WithEvents PanelHead As System.Windows.Forms.Panel
	Friend WithEvents lblTitleReport As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInputRepPrompts))
		Me.sbStatus = New System.Windows.Forms.StatusBar
		Me.pnlMensaje_ = New System.Windows.Forms.StatusBarPanel
		Me.pnlRecordStatus_ = New System.Windows.Forms.StatusBarPanel
		Me.pnlComandos_ = New System.Windows.Forms.Panel
		Me.Panel = New System.Windows.Forms.Panel
		Me.groupReportes_ = New System.Windows.Forms.GroupBox
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancelar_ = New System.Windows.Forms.Button
		Me.groupResult = New System.Windows.Forms.GroupBox
		Me.pnlAreaTrabajo = New System.Windows.Forms.Panel
		Me.PanelHead = New System.Windows.Forms.Panel
		Me.lblTitleReport = New System.Windows.Forms.Label
		CType(Me.pnlMensaje_, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pnlRecordStatus_, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlComandos_.SuspendLayout()
		Me.Panel.SuspendLayout()
		Me.groupReportes_.SuspendLayout()
		Me.groupResult.SuspendLayout()
		Me.PanelHead.SuspendLayout()
		Me.SuspendLayout()
		'
		'sbStatus
		'
		Me.sbStatus.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.sbStatus.Location = New System.Drawing.Point(0, 528)
		Me.sbStatus.Name = "sbStatus"
		Me.sbStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.pnlMensaje_, Me.pnlRecordStatus_})
		Me.sbStatus.ShowPanels = True
		Me.sbStatus.Size = New System.Drawing.Size(774, 16)
		Me.sbStatus.TabIndex = 62
		Me.sbStatus.Text = "sbStatus"
		'
		'pnlMensaje_
		'
		Me.pnlMensaje_.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.pnlMensaje_.Text = ""
		Me.pnlMensaje_.ToolTipText = ""
		Me.pnlMensaje_.Width = 123
		'
		'pnlRecordStatus_
		'
		Me.pnlRecordStatus_.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
		Me.pnlRecordStatus_.Width = 635
		'
		'pnlComandos_
		'
		Me.pnlComandos_.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlComandos_.Controls.Add(Me.Panel)
		Me.pnlComandos_.Controls.Add(Me.PanelHead)
		Me.pnlComandos_.Location = New System.Drawing.Point(8, 4)
		Me.pnlComandos_.Name = "pnlComandos_"
		Me.pnlComandos_.Size = New System.Drawing.Size(758, 528)
		Me.pnlComandos_.TabIndex = 61
		'
		'Panel
		'
		Me.Panel.Controls.Add(Me.groupReportes_)
		Me.Panel.Controls.Add(Me.groupResult)
		Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel.Location = New System.Drawing.Point(0, 32)
		Me.Panel.Name = "Panel"
		Me.Panel.Size = New System.Drawing.Size(758, 496)
		Me.Panel.TabIndex = 9
		'
		'groupReportes_
		'
		Me.groupReportes_.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupReportes_.Controls.Add(Me.btnOK)
		Me.groupReportes_.Controls.Add(Me.btnCancelar_)
		Me.groupReportes_.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.groupReportes_.Location = New System.Drawing.Point(-2, 434)
		Me.groupReportes_.Name = "groupReportes_"
		Me.groupReportes_.Size = New System.Drawing.Size(752, 56)
		Me.groupReportes_.TabIndex = 7
		Me.groupReportes_.TabStop = False
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
		Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnOK.Location = New System.Drawing.Point(528, 16)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(104, 32)
		Me.btnOK.TabIndex = 2
		Me.btnOK.Text = ""
		'
		'btnCancelar_
		'
		Me.btnCancelar_.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancelar_.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancelar_.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnCancelar_.Image = CType(resources.GetObject("btnCancelar_.Image"), System.Drawing.Image)
		Me.btnCancelar_.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnCancelar_.Location = New System.Drawing.Point(640, 16)
		Me.btnCancelar_.Name = "btnCancelar_"
		Me.btnCancelar_.Size = New System.Drawing.Size(104, 32)
		Me.btnCancelar_.TabIndex = 0
		Me.btnCancelar_.Text = ""
		'
		'groupResult
		'
		Me.groupResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupResult.Controls.Add(Me.pnlAreaTrabajo)
		Me.groupResult.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.groupResult.Location = New System.Drawing.Point(8, 0)
		Me.groupResult.Name = "groupResult"
		Me.groupResult.Size = New System.Drawing.Size(742, 432)
		Me.groupResult.TabIndex = 6
		Me.groupResult.TabStop = False
		'
		'pnlAreaTrabajo
		'
		Me.pnlAreaTrabajo.AutoScroll = True
		Me.pnlAreaTrabajo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlAreaTrabajo.Location = New System.Drawing.Point(3, 16)
		Me.pnlAreaTrabajo.Name = "pnlAreaTrabajo"
		Me.pnlAreaTrabajo.Size = New System.Drawing.Size(736, 413)
		Me.pnlAreaTrabajo.TabIndex = 0
		'
		'PanelHead
		'
		Me.PanelHead.BackgroundImage = CType(resources.GetObject("PanelHead.BackgroundImage"), System.Drawing.Image)
		Me.PanelHead.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelHead.Controls.Add(Me.lblTitleReport)
		Me.PanelHead.Dock = System.Windows.Forms.DockStyle.Top
		Me.PanelHead.Location = New System.Drawing.Point(0, 0)
		Me.PanelHead.Name = "PanelHead"
		Me.PanelHead.Size = New System.Drawing.Size(758, 32)
		Me.PanelHead.TabIndex = 0
		'
		'lblTitleReport
		'
		Me.lblTitleReport.BackColor = System.Drawing.Color.Transparent
		Me.lblTitleReport.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblTitleReport.Font = New System.Drawing.Font("", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitleReport.ForeColor = System.Drawing.Color.White
		Me.lblTitleReport.Location = New System.Drawing.Point(0, 0)
		Me.lblTitleReport.Name = "lblTitleReport"
		Me.lblTitleReport.Size = New System.Drawing.Size(756, 30)
		Me.lblTitleReport.TabIndex = 0
		Me.lblTitleReport.Text = ""
		Me.lblTitleReport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'frmInputRepPrompts
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancelar_
		Me.ClientSize = New System.Drawing.Size(774, 544)
		Me.Controls.Add(Me.sbStatus)
		Me.Controls.Add(Me.pnlComandos_)
		Me.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "frmInputRepPrompts"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = ""
		CType(Me.pnlMensaje_, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pnlRecordStatus_, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlComandos_.ResumeLayout(False)
		Me.Panel.ResumeLayout(False)
		Me.groupReportes_.ResumeLayout(False)
		Me.groupResult.ResumeLayout(False)
		Me.PanelHead.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

	End Class
End Namespace
