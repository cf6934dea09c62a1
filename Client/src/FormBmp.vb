''' <summary>
''' Holds the deck's pictures and is never shown: PictureBox0 to PictureBox59 fill BarallaPic, and
''' PictureBox57 and PictureBox58 are also Trumfar's botifarra and delegate picks. The card art is
''' missing, so every picture holds its own copy of one blank card, Carta.png.
''' </summary>
Public Class FormBmp
    Inherits Form

    Friend ReadOnly PictureBox57 As PictureBox
    Friend ReadOnly PictureBox58 As PictureBox

    Public Sub New()
        Dim carta = Image.FromStream(GetType(FormBmp).Assembly.GetManifestResourceStream("Client.Carta.png"))
        For i = 0 To 59
            Controls.Add(New PictureBox With {.Name = "PictureBox" & i, .Image = New Bitmap(carta), .Size = carta.Size})
        Next
        PictureBox57 = Controls("PictureBox57")
        PictureBox58 = Controls("PictureBox58")
    End Sub

End Class
