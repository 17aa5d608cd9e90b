<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorDialog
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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrorDialog))
        Me.BoxTop = New System.Windows.Forms.GroupBox
        Me.LblTopMessage = New System.Windows.Forms.Label
        Me.ImgIcon = New System.Windows.Forms.PictureBox
        Me.PanContents = New System.Windows.Forms.Panel
        Me.TxtMoreInfo = New System.Windows.Forms.TextBox
        Me.LblMoreInfo = New System.Windows.Forms.Label
        Me.LblDescription = New System.Windows.Forms.Label
        Me.LblDescriptionTitle = New System.Windows.Forms.Label
        Me.ButQuit = New System.Windows.Forms.Button
        Me.ButContinue = New System.Windows.Forms.Button
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.WorkerReport = New System.ComponentModel.BackgroundWorker
        Me.BoxTop.SuspendLayout()
        CType(Me.ImgIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanContents.SuspendLayout()
        Me.SuspendLayout()
        '
        'BoxTop
        '
        Me.BoxTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BoxTop.Controls.Add(Me.LblTopMessage)
        Me.BoxTop.Controls.Add(Me.ImgIcon)
        Me.BoxTop.Location = New System.Drawing.Point(5, -2)
        Me.BoxTop.Name = "BoxTop"
        Me.BoxTop.Size = New System.Drawing.Size(453, 53)
        Me.BoxTop.TabIndex = 0
        Me.BoxTop.TabStop = False
        '
        'LblTopMessage
        '
        Me.LblTopMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblTopMessage.Location = New System.Drawing.Point(41, 13)
        Me.LblTopMessage.Name = "LblTopMessage"
        Me.LblTopMessage.Size = New System.Drawing.Size(406, 32)
        Me.LblTopMessage.TabIndex = 0
        Me.LblTopMessage.Text = "..."
        '
        'ImgIcon
        '
        Me.ImgIcon.Image = CType(resources.GetObject("ImgIcon.Image"), System.Drawing.Image)
        Me.ImgIcon.Location = New System.Drawing.Point(6, 13)
        Me.ImgIcon.Name = "ImgIcon"
        Me.ImgIcon.Size = New System.Drawing.Size(32, 32)
        Me.ImgIcon.TabIndex = 0
        Me.ImgIcon.TabStop = False
        '
        'PanContents
        '
        Me.PanContents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanContents.BackColor = System.Drawing.SystemColors.Window
        Me.PanContents.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanContents.Controls.Add(Me.TxtMoreInfo)
        Me.PanContents.Controls.Add(Me.LblMoreInfo)
        Me.PanContents.Controls.Add(Me.LblDescription)
        Me.PanContents.Controls.Add(Me.LblDescriptionTitle)
        Me.PanContents.Location = New System.Drawing.Point(5, 57)
        Me.PanContents.Name = "PanContents"
        Me.PanContents.Size = New System.Drawing.Size(453, 253)
        Me.PanContents.TabIndex = 1
        '
        'TxtMoreInfo
        '
        Me.TxtMoreInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtMoreInfo.BackColor = System.Drawing.SystemColors.Window
        Me.TxtMoreInfo.Location = New System.Drawing.Point(6, 102)
        Me.TxtMoreInfo.Multiline = True
        Me.TxtMoreInfo.Name = "TxtMoreInfo"
        Me.TxtMoreInfo.ReadOnly = True
        Me.TxtMoreInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtMoreInfo.Size = New System.Drawing.Size(439, 144)
        Me.TxtMoreInfo.TabIndex = 99
        Me.TxtMoreInfo.Text = "..."
        Me.TxtMoreInfo.WordWrap = False
        '
        'LblMoreInfo
        '
        Me.LblMoreInfo.AutoSize = True
        Me.LblMoreInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMoreInfo.Location = New System.Drawing.Point(4, 82)
        Me.LblMoreInfo.Name = "LblMoreInfo"
        Me.LblMoreInfo.Size = New System.Drawing.Size(49, 13)
        Me.LblMoreInfo.TabIndex = 0
        Me.LblMoreInfo.Text = "Details:"
        '
        'LblDescription
        '
        Me.LblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblDescription.Location = New System.Drawing.Point(4, 26)
        Me.LblDescription.Name = "LblDescription"
        Me.LblDescription.Size = New System.Drawing.Size(443, 48)
        Me.LblDescription.TabIndex = 0
        Me.LblDescription.Text = "..."
        '
        'LblDescriptionTitle
        '
        Me.LblDescriptionTitle.AutoSize = True
        Me.LblDescriptionTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDescriptionTitle.Location = New System.Drawing.Point(4, 6)
        Me.LblDescriptionTitle.Name = "LblDescriptionTitle"
        Me.LblDescriptionTitle.Size = New System.Drawing.Size(74, 13)
        Me.LblDescriptionTitle.TabIndex = 0
        Me.LblDescriptionTitle.Text = "Description:"
        '
        'ButQuit
        '
        Me.ButQuit.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButQuit.Location = New System.Drawing.Point(334, 320)
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.Size = New System.Drawing.Size(124, 23)
        Me.ButQuit.TabIndex = 6
        Me.ButQuit.Text = "Quit application"
        Me.ToolTips.SetToolTip(Me.ButQuit, "Click to quit the application")
        '
        'ButContinue
        '
        Me.ButContinue.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButContinue.Location = New System.Drawing.Point(5, 320)
        Me.ButContinue.Name = "ButContinue"
        Me.ButContinue.Size = New System.Drawing.Size(124, 23)
        Me.ButContinue.TabIndex = 4
        Me.ButContinue.Text = "Continue"
        Me.ToolTips.SetToolTip(Me.ButContinue, "Click to ignore and continue")
        '
        'ErrorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(463, 353)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.ButContinue)
        Me.Controls.Add(Me.PanContents)
        Me.Controls.Add(Me.BoxTop)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ErrorDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Error"
        Me.TopMost = True
        Me.BoxTop.ResumeLayout(False)
        CType(Me.ImgIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanContents.ResumeLayout(False)
        Me.PanContents.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents BoxTop As System.Windows.Forms.GroupBox
    Private WithEvents ImgIcon As System.Windows.Forms.PictureBox
    Private WithEvents PanContents As System.Windows.Forms.Panel
    Private WithEvents LblMoreInfo As System.Windows.Forms.Label
    Private WithEvents LblDescriptionTitle As System.Windows.Forms.Label
    Private WithEvents ButQuit As System.Windows.Forms.Button
    Private WithEvents ButContinue As System.Windows.Forms.Button
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Private WithEvents WorkerReport As System.ComponentModel.BackgroundWorker
    Friend WithEvents LblTopMessage As System.Windows.Forms.Label
    Friend WithEvents TxtMoreInfo As System.Windows.Forms.TextBox
    Friend WithEvents LblDescription As System.Windows.Forms.Label

End Class
