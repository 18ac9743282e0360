Imports LorreZa.Fendanor.Diagnostics.Net
Imports LorreZa.Fendanor.Diagnostics.Update
Public Class frmSFMGuncelleniyor
    ''' <summary>
    ''' Shared so that code outside the form can see that İptal was pressed.
    ''' </summary>
    Public Shared Cancelled As Boolean = False
    ''' <summary>
    ''' Clears Project.Durum and Project.Updating and disables the button so the cancel is signalled
    ''' only once.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Project.Durum = False
        Project.Updating = False
        Cancelled = True
        btnCancel.Enabled = False
    End Sub

    Private Sub frmSFMGuncelleniyor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each update opens a new window: an İptal pressed in an earlier one does not stop it.
        Cancelled = False
    End Sub

    ''' <summary>
    ''' The percentage is shown as a bar only between 1 and 99; at 0 or 100 the bar switches to
    ''' marquee, since no progress is known yet or the file step is done.
    ''' </summary>
    Private Sub tmDownload_Tick(sender As Object, e As EventArgs) Handles tmDownload.Tick
        Me.Text = "Güncelleme Yapılıyor" & " (" & Fetch.FileDownloadCompletedPercent & " %)"
        lblGuncelleme.Text = "Dosya İndiriliyor" & " (" & Fetch.FileDownloadCompletedPercent & " %)"
        If Fetch.FileDownloadCompletedPercent > 0 AndAlso Fetch.FileDownloadCompletedPercent < 100 Then
            pbcGuncelleme.Style = ProgressBarStyle.Blocks
            pbcGuncelleme.Value = Fetch.FileDownloadCompletedPercent
        Else
            pbcGuncelleme.Style = ProgressBarStyle.Marquee
        End If
    End Sub
End Class
