Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form
#Region "Objects"

#End Region

End Class
