''' <summary>
''' Modeless progress bar; the caller sets ProgressBar1 and closes the dialog when done.
''' </summary>
Public Class DialogSimpleProgress

End Class
