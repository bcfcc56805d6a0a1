<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.SvchostTree = New System.Windows.Forms.TreeView()
        Me.ServiceImages = New System.Windows.Forms.ImageList(Me.components)
        Me.StartBtn = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComputerBox = New System.Windows.Forms.TextBox()
        Me.BgThread = New System.ComponentModel.BackgroundWorker()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SvchostTree
        '
        Me.SvchostTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.SvchostTree.ImageIndex = 0
        Me.SvchostTree.ImageList = Me.ServiceImages
        Me.SvchostTree.Location = New System.Drawing.Point(12, 59)
        Me.SvchostTree.Name = "SvchostTree"
        Me.SvchostTree.SelectedImageIndex = 0
        Me.SvchostTree.Size = New System.Drawing.Size(484, 385)
        Me.SvchostTree.TabIndex = 0
        '
        'ServiceImages
        '
        Me.ServiceImages.ImageStream = CType(resources.GetObject("ServiceImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ServiceImages.TransparentColor = System.Drawing.Color.Transparent
        Me.ServiceImages.Images.SetKeyName(0, "monitor_24.png")
        Me.ServiceImages.Images.SetKeyName(1, "window_config_24.png")
        Me.ServiceImages.Images.SetKeyName(2, "gear_24.png")
        '
        'StartBtn
        '
        Me.StartBtn.Location = New System.Drawing.Point(265, 19)
        Me.StartBtn.Name = "StartBtn"
        Me.StartBtn.Size = New System.Drawing.Size(105, 23)
        Me.StartBtn.TabIndex = 1
        Me.StartBtn.Text = "Get Services"
        Me.StartBtn.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLbl, Me.ProgBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 459)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(508, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLbl
        '
        Me.StatusLbl.Name = "StatusLbl"
        Me.StatusLbl.Size = New System.Drawing.Size(39, 17)
        Me.StatusLbl.Text = "Ready"
        '
        'ProgBar
        '
        Me.ProgBar.MarqueeAnimationSpeed = 40
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(250, 16)
        Me.ProgBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgBar.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(13, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Computer:"
        '
        'ComputerBox
        '
        Me.ComputerBox.Location = New System.Drawing.Point(74, 21)
        Me.ComputerBox.Name = "ComputerBox"
        Me.ComputerBox.Size = New System.Drawing.Size(185, 20)
        Me.ComputerBox.TabIndex = 4
        '
        'BgThread
        '
        '
        'Form1
        '
        Me.AcceptButton = Me.StartBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 481)
        Me.Controls.Add(Me.ComputerBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.StartBtn)
        Me.Controls.Add(Me.SvchostTree)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Prinovan.co.uk - Show Services in Svchost.exe Processes"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SvchostTree As System.Windows.Forms.TreeView
    Friend WithEvents StartBtn As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComputerBox As System.Windows.Forms.TextBox
    Friend WithEvents ServiceImages As System.Windows.Forms.ImageList
    Friend WithEvents ProgBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BgThread As System.ComponentModel.BackgroundWorker

End Class
