Partial Public Class Form_Options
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

    Friend WithEvents Label_Txt_Threads As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Threads As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Txt_Retries As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Retries As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Txt_MinimumFileSize As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_MinimumFileSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Txt_MaximumFileSize As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_MaximumFileSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Txt_Timeout As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_Timeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_Txt_UserAgent As System.Windows.Forms.Label
    Friend WithEvents TextBox_UserAgent As System.Windows.Forms.TextBox
    Friend WithEvents Label_Txt_Proxy As System.Windows.Forms.Label
    Friend WithEvents TextBox_Proxy As System.Windows.Forms.TextBox
    Friend WithEvents Label_Txt_Username As System.Windows.Forms.Label
    Friend WithEvents TextBox_Username As System.Windows.Forms.TextBox
    Friend WithEvents Label_Txt_Password As System.Windows.Forms.Label
    Friend WithEvents TextBox_Password As System.Windows.Forms.TextBox
    Friend WithEvents Label_Txt_Domain As System.Windows.Forms.Label
    Friend WithEvents TextBox_Domain As System.Windows.Forms.TextBox
    Friend WithEvents Label_Txt_Pattern As System.Windows.Forms.Label
    Friend WithEvents RadioButton_Wildcards As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_RegularExpressions As System.Windows.Forms.RadioButton
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label_Txt_Threads = New System.Windows.Forms.Label
        Me.NumericUpDown_Threads = New System.Windows.Forms.NumericUpDown
        Me.Label_Txt_Retries = New System.Windows.Forms.Label
        Me.NumericUpDown_Retries = New System.Windows.Forms.NumericUpDown
        Me.Label_Txt_MinimumFileSize = New System.Windows.Forms.Label
        Me.NumericUpDown_MinimumFileSize = New System.Windows.Forms.NumericUpDown
        Me.Label_Txt_MaximumFileSize = New System.Windows.Forms.Label
        Me.NumericUpDown_MaximumFileSize = New System.Windows.Forms.NumericUpDown
        Me.Label_Txt_Timeout = New System.Windows.Forms.Label
        Me.NumericUpDown_Timeout = New System.Windows.Forms.NumericUpDown
        Me.Label_Txt_UserAgent = New System.Windows.Forms.Label
        Me.TextBox_UserAgent = New System.Windows.Forms.TextBox
        Me.Label_Txt_Proxy = New System.Windows.Forms.Label
        Me.TextBox_Proxy = New System.Windows.Forms.TextBox
        Me.Label_Txt_Username = New System.Windows.Forms.Label
        Me.TextBox_Username = New System.Windows.Forms.TextBox
        Me.Label_Txt_Password = New System.Windows.Forms.Label
        Me.TextBox_Password = New System.Windows.Forms.TextBox
        Me.Label_Txt_Domain = New System.Windows.Forms.Label
        Me.TextBox_Domain = New System.Windows.Forms.TextBox
        Me.Label_Txt_Pattern = New System.Windows.Forms.Label
        Me.RadioButton_Wildcards = New System.Windows.Forms.RadioButton
        Me.RadioButton_RegularExpressions = New System.Windows.Forms.RadioButton
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        CType(Me.NumericUpDown_Threads, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Retries, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_MinimumFileSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_MaximumFileSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Timeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label_Txt_Threads
        '
        Me.Label_Txt_Threads.Location = New System.Drawing.Point(8, 10)
        Me.Label_Txt_Threads.Name = "Label_Txt_Threads"
        Me.Label_Txt_Threads.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Threads.TabIndex = 0
        Me.Label_Txt_Threads.Text = "Number of threads"
        '
        'NumericUpDown_Threads
        '
        Me.NumericUpDown_Threads.Location = New System.Drawing.Point(144, 8)
        Me.NumericUpDown_Threads.Name = "NumericUpDown_Threads"
        Me.NumericUpDown_Threads.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumericUpDown_Threads.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_Threads.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_Threads.TabIndex = 1
        '
        'Label_Txt_Retries
        '
        Me.Label_Txt_Retries.Location = New System.Drawing.Point(8, 34)
        Me.Label_Txt_Retries.Name = "Label_Txt_Retries"
        Me.Label_Txt_Retries.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Retries.TabIndex = 2
        Me.Label_Txt_Retries.Text = "Retries"
        '
        'NumericUpDown_Retries
        '
        Me.NumericUpDown_Retries.Location = New System.Drawing.Point(144, 32)
        Me.NumericUpDown_Retries.Name = "NumericUpDown_Retries"
        Me.NumericUpDown_Retries.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown_Retries.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDown_Retries.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_Retries.TabIndex = 3
        '
        'Label_Txt_MinimumFileSize
        '
        Me.Label_Txt_MinimumFileSize.Location = New System.Drawing.Point(8, 58)
        Me.Label_Txt_MinimumFileSize.Name = "Label_Txt_MinimumFileSize"
        Me.Label_Txt_MinimumFileSize.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_MinimumFileSize.TabIndex = 4
        Me.Label_Txt_MinimumFileSize.Text = "Minimum file size (KB)"
        '
        'NumericUpDown_MinimumFileSize
        '
        Me.NumericUpDown_MinimumFileSize.Location = New System.Drawing.Point(144, 56)
        Me.NumericUpDown_MinimumFileSize.Name = "NumericUpDown_MinimumFileSize"
        Me.NumericUpDown_MinimumFileSize.Maximum = New Decimal(New Integer() {102400, 0, 0, 0})
        Me.NumericUpDown_MinimumFileSize.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDown_MinimumFileSize.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_MinimumFileSize.TabIndex = 5
        '
        'Label_Txt_MaximumFileSize
        '
        Me.Label_Txt_MaximumFileSize.Location = New System.Drawing.Point(8, 82)
        Me.Label_Txt_MaximumFileSize.Name = "Label_Txt_MaximumFileSize"
        Me.Label_Txt_MaximumFileSize.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_MaximumFileSize.TabIndex = 6
        Me.Label_Txt_MaximumFileSize.Text = "Maximum file size (KB)"
        '
        'NumericUpDown_MaximumFileSize
        '
        Me.NumericUpDown_MaximumFileSize.Location = New System.Drawing.Point(144, 80)
        Me.NumericUpDown_MaximumFileSize.Name = "NumericUpDown_MaximumFileSize"
        Me.NumericUpDown_MaximumFileSize.Maximum = New Decimal(New Integer() {102400, 0, 0, 0})
        Me.NumericUpDown_MaximumFileSize.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDown_MaximumFileSize.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_MaximumFileSize.TabIndex = 7
        '
        'Label_Txt_Timeout
        '
        Me.Label_Txt_Timeout.Location = New System.Drawing.Point(8, 106)
        Me.Label_Txt_Timeout.Name = "Label_Txt_Timeout"
        Me.Label_Txt_Timeout.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Timeout.TabIndex = 8
        Me.Label_Txt_Timeout.Text = "Timeout (s)"
        '
        'NumericUpDown_Timeout
        '
        Me.NumericUpDown_Timeout.Location = New System.Drawing.Point(144, 104)
        Me.NumericUpDown_Timeout.Name = "NumericUpDown_Timeout"
        Me.NumericUpDown_Timeout.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.NumericUpDown_Timeout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_Timeout.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_Timeout.TabIndex = 9
        '
        'Label_Txt_UserAgent
        '
        Me.Label_Txt_UserAgent.Location = New System.Drawing.Point(8, 130)
        Me.Label_Txt_UserAgent.Name = "Label_Txt_UserAgent"
        Me.Label_Txt_UserAgent.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_UserAgent.TabIndex = 10
        Me.Label_Txt_UserAgent.Text = "User agent"
        '
        'TextBox_UserAgent
        '
        Me.TextBox_UserAgent.Location = New System.Drawing.Point(144, 128)
        Me.TextBox_UserAgent.Name = "TextBox_UserAgent"
        Me.TextBox_UserAgent.MaxLength = 1024
        Me.TextBox_UserAgent.Size = New System.Drawing.Size(248, 20)
        Me.TextBox_UserAgent.TabIndex = 11
        '
        'Label_Txt_Proxy
        '
        Me.Label_Txt_Proxy.Location = New System.Drawing.Point(8, 154)
        Me.Label_Txt_Proxy.Name = "Label_Txt_Proxy"
        Me.Label_Txt_Proxy.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Proxy.TabIndex = 12
        Me.Label_Txt_Proxy.Text = "Proxy"
        '
        'TextBox_Proxy
        '
        Me.TextBox_Proxy.Location = New System.Drawing.Point(144, 152)
        Me.TextBox_Proxy.Name = "TextBox_Proxy"
        Me.TextBox_Proxy.MaxLength = 1024
        Me.TextBox_Proxy.Size = New System.Drawing.Size(248, 20)
        Me.TextBox_Proxy.TabIndex = 13
        '
        'Label_Txt_Username
        '
        Me.Label_Txt_Username.Location = New System.Drawing.Point(8, 178)
        Me.Label_Txt_Username.Name = "Label_Txt_Username"
        Me.Label_Txt_Username.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Username.TabIndex = 14
        Me.Label_Txt_Username.Text = "User name"
        '
        'TextBox_Username
        '
        Me.TextBox_Username.Location = New System.Drawing.Point(144, 176)
        Me.TextBox_Username.Name = "TextBox_Username"
        Me.TextBox_Username.MaxLength = 100
        Me.TextBox_Username.Size = New System.Drawing.Size(248, 20)
        Me.TextBox_Username.TabIndex = 15
        '
        'Label_Txt_Password
        '
        Me.Label_Txt_Password.Location = New System.Drawing.Point(8, 202)
        Me.Label_Txt_Password.Name = "Label_Txt_Password"
        Me.Label_Txt_Password.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Password.TabIndex = 16
        Me.Label_Txt_Password.Text = "Password"
        '
        'TextBox_Password
        '
        Me.TextBox_Password.Location = New System.Drawing.Point(144, 200)
        Me.TextBox_Password.Name = "TextBox_Password"
        Me.TextBox_Password.MaxLength = 100
        Me.TextBox_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_Password.Size = New System.Drawing.Size(248, 20)
        Me.TextBox_Password.TabIndex = 17
        '
        'Label_Txt_Domain
        '
        Me.Label_Txt_Domain.Location = New System.Drawing.Point(8, 226)
        Me.Label_Txt_Domain.Name = "Label_Txt_Domain"
        Me.Label_Txt_Domain.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Domain.TabIndex = 18
        Me.Label_Txt_Domain.Text = "Domain"
        '
        'TextBox_Domain
        '
        Me.TextBox_Domain.Location = New System.Drawing.Point(144, 224)
        Me.TextBox_Domain.Name = "TextBox_Domain"
        Me.TextBox_Domain.MaxLength = 1024
        Me.TextBox_Domain.Size = New System.Drawing.Size(248, 20)
        Me.TextBox_Domain.TabIndex = 19
        '
        'Label_Txt_Pattern
        '
        Me.Label_Txt_Pattern.Location = New System.Drawing.Point(8, 250)
        Me.Label_Txt_Pattern.Name = "Label_Txt_Pattern"
        Me.Label_Txt_Pattern.Size = New System.Drawing.Size(128, 16)
        Me.Label_Txt_Pattern.TabIndex = 20
        Me.Label_Txt_Pattern.Text = "Link patterns"
        '
        'RadioButton_Wildcards
        '
        Me.RadioButton_Wildcards.Checked = True
        Me.RadioButton_Wildcards.Location = New System.Drawing.Point(144, 248)
        Me.RadioButton_Wildcards.Name = "RadioButton_Wildcards"
        Me.RadioButton_Wildcards.Size = New System.Drawing.Size(96, 20)
        Me.RadioButton_Wildcards.TabIndex = 21
        Me.RadioButton_Wildcards.TabStop = True
        Me.RadioButton_Wildcards.Text = "&Wildcards"
        '
        'RadioButton_RegularExpressions
        '
        Me.RadioButton_RegularExpressions.Location = New System.Drawing.Point(248, 248)
        Me.RadioButton_RegularExpressions.Name = "RadioButton_RegularExpressions"
        Me.RadioButton_RegularExpressions.Size = New System.Drawing.Size(144, 20)
        Me.RadioButton_RegularExpressions.TabIndex = 22
        Me.RadioButton_RegularExpressions.Text = "R&egular expressions"
        '
        'Button_OK
        '
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Location = New System.Drawing.Point(232, 280)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(75, 23)
        Me.Button_OK.TabIndex = 23
        Me.Button_OK.Text = "OK"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Location = New System.Drawing.Point(317, 280)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_Cancel.TabIndex = 24
        Me.Button_Cancel.Text = "Cancel"
        '
        'Form_Options
        '
        Me.AcceptButton = Me.Button_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(400, 312)
        Me.Controls.Add(Me.Label_Txt_Threads)
        Me.Controls.Add(Me.NumericUpDown_Threads)
        Me.Controls.Add(Me.Label_Txt_Retries)
        Me.Controls.Add(Me.NumericUpDown_Retries)
        Me.Controls.Add(Me.Label_Txt_MinimumFileSize)
        Me.Controls.Add(Me.NumericUpDown_MinimumFileSize)
        Me.Controls.Add(Me.Label_Txt_MaximumFileSize)
        Me.Controls.Add(Me.NumericUpDown_MaximumFileSize)
        Me.Controls.Add(Me.Label_Txt_Timeout)
        Me.Controls.Add(Me.NumericUpDown_Timeout)
        Me.Controls.Add(Me.Label_Txt_UserAgent)
        Me.Controls.Add(Me.TextBox_UserAgent)
        Me.Controls.Add(Me.Label_Txt_Proxy)
        Me.Controls.Add(Me.TextBox_Proxy)
        Me.Controls.Add(Me.Label_Txt_Username)
        Me.Controls.Add(Me.TextBox_Username)
        Me.Controls.Add(Me.Label_Txt_Password)
        Me.Controls.Add(Me.TextBox_Password)
        Me.Controls.Add(Me.Label_Txt_Domain)
        Me.Controls.Add(Me.TextBox_Domain)
        Me.Controls.Add(Me.Label_Txt_Pattern)
        Me.Controls.Add(Me.RadioButton_Wildcards)
        Me.Controls.Add(Me.RadioButton_RegularExpressions)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        CType(Me.NumericUpDown_Threads, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Retries, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_MinimumFileSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_MaximumFileSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Timeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
