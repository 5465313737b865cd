''' <summary>
''' The small modeless progress window behind CommonFunctions.ShowProgress/UpdateProgress/
''' CloseProgress and the readers: Label1 names the task, ProgressBar1 runs 0 to 100.
''' </summary>
Public Class frmProgress

End Class
