''' <summary>
''' About dialog that shows the product name and version and a contact link label. Clicking the link
''' passes its stored link data to OpenWithDesktop, and any exception is shown in an error message
''' box.
''' </summary>
Public Class Form_About

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Frm_About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label_Txt_Caption.Text = Application.ProductName + " " + Application.ProductVersion
        ' The link spans characters 0 to 14, which covers the whole 14-character text set on the
        ' next line.
        LinkLabel_Contact.Links.Add(0, 14, "mailto:author@mail.example")
        LinkLabel_Contact.Text = "Jamie Sampleby"

    End Sub

    Private Sub LinkLabel_Contact_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Contact.LinkClicked
        Try
            OpenWithDesktop(Convert.ToString(LinkLabel_Contact.Links(0).LinkData))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Cannot start e-mail client", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
