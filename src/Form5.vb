''' <summary>
''' The progress window (ftt2): Module11's jobs count pictures in TextBox1 and files or folders in
''' TextBox2 while they run.
''' </summary>
Public Class Form5
End Class
