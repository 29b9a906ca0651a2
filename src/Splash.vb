''' <summary>
''' Builds a borderless 300 by 100 window, centred on screen, whose whole area is one label with
''' centred text.
''' </summary>
Public Class Splash
    Inherits System.Windows.Forms.Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(300, 100)
        Controls.Add(New Label With {.Text = "BWDashboard", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class
