Partial Class About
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
    Friend WithEvents capWELTENOR As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents picWELTENOR As System.Windows.Forms.PictureBox
    Friend WithEvents capRSSAVersion As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(About))
        Me.capWELTENOR = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.capRSSAVersion = New System.Windows.Forms.Label
        Me.picWELTENOR = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'capWELTENOR
        '
        Me.capWELTENOR.Location = New System.Drawing.Point(8, 200)
        Me.capWELTENOR.Name = "capWELTENOR"
        Me.capWELTENOR.Size = New System.Drawing.Size(208, 16)
        Me.capWELTENOR.TabIndex = 9
        Me.capWELTENOR.TabStop = True
        Me.capWELTENOR.Text = "Brightfield Consulting web site"
        Me.capWELTENOR.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 40)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Copyright Brightfield Consulting Ltd, 2004 - 2007.  All rights reserved."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(72, 232)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 32)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        '
        'capRSSAVersion
        '
        Me.capRSSAVersion.BackColor = System.Drawing.Color.White
        Me.capRSSAVersion.Location = New System.Drawing.Point(8, 120)
        Me.capRSSAVersion.Name = "capRSSAVersion"
        Me.capRSSAVersion.Size = New System.Drawing.Size(208, 16)
        Me.capRSSAVersion.TabIndex = 5
        Me.capRSSAVersion.Text = "RSS Channel Builder version x.x"
        Me.capRSSAVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'picWELTENOR
        '
        Me.picWELTENOR.Image = CType(resources.GetObject("picWELTENOR.Image"), System.Drawing.Image)
        Me.picWELTENOR.Location = New System.Drawing.Point(0, 0)
        Me.picWELTENOR.Name = "picWELTENOR"
        Me.picWELTENOR.Size = New System.Drawing.Size(224, 120)
        Me.picWELTENOR.TabIndex = 6
        Me.picWELTENOR.TabStop = False
        '
        'About
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(224, 277)
        Me.Controls.Add(Me.capWELTENOR)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.capRSSAVersion)
        Me.Controls.Add(Me.picWELTENOR)
        Me.Name = "About"
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub

End Class
