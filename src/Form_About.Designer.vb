Partial Public Class Form_About
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents GroupBox_About As System.Windows.Forms.GroupBox
    Friend WithEvents Label_Txt_Caption As System.Windows.Forms.Label
    Friend WithEvents Label_Txt_Copyright As System.Windows.Forms.Label
    Friend WithEvents PictureBox_Logo As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel_Contact As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_About))
        Me.GroupBox_About = New System.Windows.Forms.GroupBox
        Me.LinkLabel_Contact = New System.Windows.Forms.LinkLabel
        Me.Label_Txt_Copyright = New System.Windows.Forms.Label
        Me.PictureBox_Logo = New System.Windows.Forms.PictureBox
        Me.Label_Txt_Caption = New System.Windows.Forms.Label
        Me.GroupBox_About.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox_About
        '
        Me.GroupBox_About.Controls.Add(Me.LinkLabel_Contact)
        Me.GroupBox_About.Controls.Add(Me.Label_Txt_Copyright)
        Me.GroupBox_About.Controls.Add(Me.PictureBox_Logo)
        Me.GroupBox_About.Controls.Add(Me.Label_Txt_Caption)
        Me.GroupBox_About.Location = New System.Drawing.Point(8, 3)
        Me.GroupBox_About.Name = "GroupBox_About"
        Me.GroupBox_About.Size = New System.Drawing.Size(352, 208)
        Me.GroupBox_About.TabIndex = 0
        Me.GroupBox_About.TabStop = False
        '
        'LinkLabel_Contact
        '
        Me.LinkLabel_Contact.AutoSize = True
        Me.LinkLabel_Contact.Location = New System.Drawing.Point(264, 184)
        Me.LinkLabel_Contact.Name = "LinkLabel_Contact"
        Me.LinkLabel_Contact.Size = New System.Drawing.Size(75, 16)
        Me.LinkLabel_Contact.TabIndex = 5
        Me.LinkLabel_Contact.TabStop = True
        Me.LinkLabel_Contact.Text = "Jamie Sampleby"
        '
        'Label_Txt_Copyright
        '
        Me.Label_Txt_Copyright.AutoSize = True
        Me.Label_Txt_Copyright.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Txt_Copyright.Location = New System.Drawing.Point(168, 184)
        Me.Label_Txt_Copyright.Name = "Label_Txt_Copyright"
        Me.Label_Txt_Copyright.Size = New System.Drawing.Size(97, 16)
        Me.Label_Txt_Copyright.TabIndex = 4
        Me.Label_Txt_Copyright.Text = "Copyright (c) 2004"
        Me.Label_Txt_Copyright.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PictureBox_Logo
        '
        Me.PictureBox_Logo.Image = CType(resources.GetObject("PictureBox_Logo.Image"), System.Drawing.Image)
        Me.PictureBox_Logo.Location = New System.Drawing.Point(32, 40)
        Me.PictureBox_Logo.Name = "PictureBox_Logo"
        Me.PictureBox_Logo.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox_Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Logo.TabIndex = 2
        Me.PictureBox_Logo.TabStop = False
        '
        'Label_Txt_Caption
        '
        Me.Label_Txt_Caption.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Txt_Caption.Location = New System.Drawing.Point(96, 48)
        Me.Label_Txt_Caption.Name = "Label_Txt_Caption"
        Me.Label_Txt_Caption.Size = New System.Drawing.Size(240, 16)
        Me.Label_Txt_Caption.TabIndex = 1
        Me.Label_Txt_Caption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Form_About
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 214)
        Me.Controls.Add(Me.GroupBox_About)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About Where Spider"
        Me.TopMost = True
        Me.GroupBox_About.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
