''' <summary>
''' Adds no behaviour; the progress bar, status labels and Cancel button are all laid out in
''' InitializeComponent.
''' </summary>
Public Class FileDownloadProgressForm

End Class
