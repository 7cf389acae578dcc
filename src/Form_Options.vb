''' <summary>
''' Edits the program settings. The caller sets the properties, shows the dialog and copies the
''' properties back only when it returns DialogResult.OK.
''' </summary>
Public Class Form_Options

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' What the box shows, clamped to its range as the box does; text that is no number keeps the
    ''' box's value. Mono's NumericUpDown takes no typed text as its value when the text that code
    ''' last set was unchanged, such as 0 set on a box that held 0.
    ''' </summary>
    Private Shared Function BoxValue(ByVal Box As NumericUpDown) As Integer
        Dim Typed As Decimal
        If Not Decimal.TryParse(Box.Text, Typed) Then Return Convert.ToInt32(Box.Value)
        Return Convert.ToInt32(Math.Min(Box.Maximum, Math.Max(Box.Minimum, Typed)))
    End Function

    Public Property NumberOfThreads() As Integer
        Get
            Return BoxValue(NumericUpDown_Threads)
        End Get
        Set(ByVal Value As Integer)
            NumericUpDown_Threads.Value = Value
        End Set
    End Property

    Public Property RetryCount() As Integer
        Get
            Return BoxValue(NumericUpDown_Retries)
        End Get
        Set(ByVal Value As Integer)
            NumericUpDown_Retries.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' In kilobytes, like the maximum.
    ''' </summary>
    Public Property MinimumFileSize() As Integer
        Get
            Return BoxValue(NumericUpDown_MinimumFileSize)
        End Get
        Set(ByVal Value As Integer)
            NumericUpDown_MinimumFileSize.Value = Value
        End Set
    End Property

    Public Property MaximumFileSize() As Integer
        Get
            Return BoxValue(NumericUpDown_MaximumFileSize)
        End Get
        Set(ByVal Value As Integer)
            NumericUpDown_MaximumFileSize.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' In seconds.
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return BoxValue(NumericUpDown_Timeout)
        End Get
        Set(ByVal Value As Integer)
            NumericUpDown_Timeout.Value = Value
        End Set
    End Property

    Public Property UserAgent() As String
        Get
            Return TextBox_UserAgent.Text
        End Get
        Set(ByVal Value As String)
            TextBox_UserAgent.Text = Value
        End Set
    End Property

    Public Property Proxy() As String
        Get
            Return TextBox_Proxy.Text
        End Get
        Set(ByVal Value As String)
            TextBox_Proxy.Text = Value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return TextBox_Username.Text
        End Get
        Set(ByVal Value As String)
            TextBox_Username.Text = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return TextBox_Password.Text
        End Get
        Set(ByVal Value As String)
            TextBox_Password.Text = Value
        End Set
    End Property

    Public Property Domain() As String
        Get
            Return TextBox_Domain.Text
        End Get
        Set(ByVal Value As String)
            TextBox_Domain.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' True for wildcard patterns, False for regular expressions.
    ''' </summary>
    Public Property Pattern() As Boolean
        Get
            Return RadioButton_Wildcards.Checked
        End Get
        Set(ByVal Value As Boolean)
            RadioButton_Wildcards.Checked = Value
            RadioButton_RegularExpressions.Checked = Not Value
        End Set
    End Property

End Class
