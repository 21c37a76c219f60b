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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.labelNoAds = New System.Windows.Forms.Label()
        Me.webIntAd = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'labelNoAds
        '
        Me.labelNoAds.BackColor = System.Drawing.Color.Gainsboro
        Me.labelNoAds.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labelNoAds.Dock = System.Windows.Forms.DockStyle.Top
        Me.labelNoAds.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelNoAds.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.labelNoAds.Location = New System.Drawing.Point(0, 0)
        Me.labelNoAds.Name = "labelNoAds"
        Me.labelNoAds.Size = New System.Drawing.Size(761, 20)
        Me.labelNoAds.TabIndex = 2
        Me.labelNoAds.Text = "Ad not displaying properly? You can just click here to skip it directly."
        Me.labelNoAds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labelNoAds.Visible = False
        '
        'webIntAd
        '
        Me.webIntAd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webIntAd.IsWebBrowserContextMenuEnabled = False
        Me.webIntAd.Location = New System.Drawing.Point(0, 20)
        Me.webIntAd.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webIntAd.Name = "webIntAd"
        Me.webIntAd.ScriptErrorsSuppressed = True
        Me.webIntAd.Size = New System.Drawing.Size(761, 440)
        Me.webIntAd.TabIndex = 10
        Me.webIntAd.Url = New System.Uri("about:Blank", System.UriKind.Absolute)
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(761, 460)
        Me.Controls.Add(Me.webIntAd)
        Me.Controls.Add(Me.labelNoAds)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Skip This Ad Before Installing"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents labelNoAds As System.Windows.Forms.Label
    Friend WithEvents webIntAd As System.Windows.Forms.WebBrowser
End Class
