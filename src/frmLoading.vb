Public Class frmLoading

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Application.EnableVisualStyles()
    End Sub

End Class
