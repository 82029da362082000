Partial Class About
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
    Friend WithEvents capWELTENOR As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents picWELTENOR As System.Windows.Forms.PictureBox
    Friend WithEvents capSubscriber As System.Windows.Forms.LinkLabel
    Friend WithEvents capBuilderVersion As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(About))
        Me.capWELTENOR = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.capBuilderVersion = New System.Windows.Forms.Label()
        Me.picWELTENOR = New System.Windows.Forms.PictureBox()
        Me.capSubscriber = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'capWELTENOR
        '
        Me.capWELTENOR.Location = New System.Drawing.Point(8, 224)
        Me.capWELTENOR.Name = "capWELTENOR"
        Me.capWELTENOR.Size = New System.Drawing.Size(208, 16)
        Me.capWELTENOR.TabIndex = 3
        Me.capWELTENOR.TabStop = True
        Me.capWELTENOR.Text = "Fabrikam Works web site"
        Me.capWELTENOR.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 48)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Copyright Fabrikam Works, 2005 - 2007.  All rights reserved."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(72, 256)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 32)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'capBuilderVersion
        '
        Me.capBuilderVersion.BackColor = System.Drawing.Color.White
        Me.capBuilderVersion.Location = New System.Drawing.Point(8, 120)
        Me.capBuilderVersion.Name = "capBuilderVersion"
        Me.capBuilderVersion.Size = New System.Drawing.Size(208, 16)
        Me.capBuilderVersion.TabIndex = 0
        Me.capBuilderVersion.Text = "RSS Feed Subscriber version x.x"
        Me.capBuilderVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'picWELTENOR
        '
        Me.picWELTENOR.Image = CType(resources.GetObject("picWELTENOR.Image"), System.Drawing.Image)
        Me.picWELTENOR.Location = New System.Drawing.Point(0, 0)
        Me.picWELTENOR.Name = "picWELTENOR"
        Me.picWELTENOR.Size = New System.Drawing.Size(224, 120)
        Me.picWELTENOR.TabIndex = 12
        Me.picWELTENOR.TabStop = False
        '
        'capSubscriber
        '
        Me.capSubscriber.Location = New System.Drawing.Point(8, 200)
        Me.capSubscriber.Name = "capSubscriber"
        Me.capSubscriber.Size = New System.Drawing.Size(208, 16)
        Me.capSubscriber.TabIndex = 2
        Me.capSubscriber.TabStop = True
        Me.capSubscriber.Text = "Subscriber documentation"
        Me.capSubscriber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'About
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(224, 301)
        Me.Controls.Add(Me.capSubscriber)
        Me.Controls.Add(Me.capWELTENOR)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.capBuilderVersion)
        Me.Controls.Add(Me.picWELTENOR)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(232, 328)
        Me.Name = "About"
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub
End Class
