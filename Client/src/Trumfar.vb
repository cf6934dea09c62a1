''' <summary>
''' Offers a choice of six card images: four show the same randomly picked position in each 12-image
''' block of BarallaPic, and two are copied from FormBmp. Clicking any card hides the form and calls
''' HemTrunfat.
''' </summary>
Public Class Trumfar
    Private Sub Trumfar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Next(0, 12) gives 0 to 11, so the offsets below stay within 0 to 47. For example, 5
        ' selects 5, 17, 29 and 41.
        Dim randomNum As Integer = rnd.Next(0, 12)

        CardPicture0.Image = BarallaPic(randomNum).Image
        CardPicture1.Image = BarallaPic(randomNum + 12).Image
        CardPicture2.Image = BarallaPic(randomNum + 24).Image
        CardPicture3.Image = BarallaPic(randomNum + 36).Image

        CardPicture4.Image = FormBmp.PictureBox57.Image
        CardPicture5.Image = FormBmp.PictureBox58.Image
    End Sub

    Private Sub Trumfar_0_Click(sender As Object, e As EventArgs) Handles CardPicture0.Click, CardPicture1.Click, CardPicture2.Click, CardPicture3.Click, CardPicture4.Click, CardPicture5.Click
        Hide()

        HemTrunfat(CInt(CType(sender, PictureBox).Name.Substring(8, 1)))
    End Sub

    Private Sub Trumfar_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close started by the user is cancelled, so a card must be clicked, while closes
        ' from code or shutdown still go through.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If
    End Sub
End Class
