<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents picWELTENOR As System.Windows.Forms.PictureBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents capRSSA As System.Windows.Forms.LinkLabel
    Friend WithEvents capWELTENOR As System.Windows.Forms.LinkLabel
    Friend WithEvents capRSSAVersion As System.Windows.Forms.Label
    Friend WithEvents labSettingsDirectory As System.Windows.Forms.Label
    Friend WithEvents capCopyright As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.picWELTENOR = New System.Windows.Forms.PictureBox
        Me.capRSSAVersion = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.capCopyright = New System.Windows.Forms.Label
        Me.capRSSA = New System.Windows.Forms.LinkLabel
        Me.capWELTENOR = New System.Windows.Forms.LinkLabel
        Me.labSettingsDirectory = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'picWELTENOR
        '
        Me.picWELTENOR.Image = CType(resources.GetObject("picWELTENOR.Image"), System.Drawing.Image)
        Me.picWELTENOR.Location = New System.Drawing.Point(0, 0)
        Me.picWELTENOR.Name = "picWELTENOR"
        Me.picWELTENOR.Size = New System.Drawing.Size(224, 120)
        Me.picWELTENOR.TabIndex = 0
        Me.picWELTENOR.TabStop = False
        '
        'capRSSAVersion
        '
        Me.capRSSAVersion.Location = New System.Drawing.Point(8, 120)
        Me.capRSSAVersion.Name = "capRSSAVersion"
        Me.capRSSAVersion.Size = New System.Drawing.Size(208, 16)
        Me.capRSSAVersion.TabIndex = 0
        Me.capRSSAVersion.Text = "RSS Aggregator version x.x"
        Me.capRSSAVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(72, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 32)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'capCopyright
        '
        Me.capCopyright.Location = New System.Drawing.Point(8, 144)
        Me.capCopyright.Name = "capCopyright"
        Me.capCopyright.Size = New System.Drawing.Size(208, 56)
        Me.capCopyright.TabIndex = 1
        Me.capCopyright.Text = "Copyright Northwind Software Ltd, 2004-2007.  All rights reserved."
        Me.capCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'capRSSA
        '
        Me.capRSSA.Location = New System.Drawing.Point(8, 200)
        Me.capRSSA.Name = "capRSSA"
        Me.capRSSA.Size = New System.Drawing.Size(208, 16)
        Me.capRSSA.TabIndex = 2
        Me.capRSSA.TabStop = True
        Me.capRSSA.Text = "RSS Aggregator web site"
        Me.capRSSA.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'capWELTENOR
        '
        Me.capWELTENOR.Location = New System.Drawing.Point(8, 224)
        Me.capWELTENOR.Name = "capWELTENOR"
        Me.capWELTENOR.Size = New System.Drawing.Size(208, 16)
        Me.capWELTENOR.TabIndex = 3
        Me.capWELTENOR.TabStop = True
        Me.capWELTENOR.Text = "Northwind Software web site"
        Me.capWELTENOR.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labSettingsDirectory
        '
        Me.labSettingsDirectory.Location = New System.Drawing.Point(8, 248)
        Me.labSettingsDirectory.Name = "labSettingsDirectory"
        Me.labSettingsDirectory.Size = New System.Drawing.Size(208, 88)
        Me.labSettingsDirectory.TabIndex = 5
        Me.labSettingsDirectory.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(224, 374)
        Me.Controls.Add(Me.labSettingsDirectory)
        Me.Controls.Add(Me.capWELTENOR)
        Me.Controls.Add(Me.capRSSA)
        Me.Controls.Add(Me.capCopyright)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.capRSSAVersion)
        Me.Controls.Add(Me.picWELTENOR)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.Text = "About RSS Aggregator"
        Me.ResumeLayout(False)

    End Sub

End Class
