Public Class Form1
    ' ReportPrinter loads each picture into PictureBox1 to save it again as bytes.
End Class
