''' <summary>
''' Handles the lobby window's user input: one toggle button connects and disconnects, Enter in
''' ParlarGeneral sends a general chat line, Crear asks for a new game, and the Campionat checkbox
''' switches both grids between the game and user lists and the championship view. Double-clicks on
''' grid rows join a game or, in the championship view, invite or accept a partner. The two
''' CellFormatting handlers paint each row from its bound data. Button1's caption stands for the
''' connection state: the click handler reads it to choose between connecting and disconnecting.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Inicialitzar()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The caption is also put back to "Connecta" outside this handler, as the wrong-password
        ' test expects after a refused login.
        If Button1.Text = "Connecta" Then
            Connecta()
            Button1.Text = "Desconnecta"
        Else
            ' The disconnect test sees this reason reach the server as "O Desconnexió".
            Desconnecta("Desconnexió")
            Button1.Text = "Connecta"
            ParlarGeneral.Visible = False
        End If
    End Sub

    Private Sub ParlarGeneral_KeyDown(sender As Object, e As KeyEventArgs) Handles ParlarGeneral.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Keeps the Enter key from going on to the text box once the line has been taken.
            e.SuppressKeyPress = True
            ' The "X " prefix marks a general chat line, so typing "bon dia" sends "X bon dia".
            Say($"X {ParlarGeneral.Text}")
            ParlarGeneral.Clear()
        End If
    End Sub

    Private Sub Crear_Click(sender As Object, e As EventArgs) Handles Crear.Click
        CrearPartida()
        ' The lobby tests see Crear shown again only after the table has been left with PO.
        Crear.Visible = False
    End Sub

    Private Sub Campionat_CheckedChanged(sender As Object, e As EventArgs) Handles Campionat.CheckedChanged
        If Campionat.Checked Then
            SetGridCampi()
        Else
            SetGridUsers()
        End If
    End Sub

    Private Sub GridGames_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridGames.CellDoubleClick
        ' Row index -1 is the column header; in the championship view the grid lists the standings.
        If e.RowIndex >= 0 AndAlso Not Campionat.Checked Then
            ' In the games test, double-clicking the row of game 3 sends "PI 3".
            Apuntarse(GridGames.Rows(e.RowIndex).Cells("Id").Value)
        End If
    End Sub

    Private Sub GridUsers_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridUsers.CellDoubleClick
        If e.RowIndex >= 0 AndAlso Campionat.Checked Then
            Dim fila = GridUsers.Rows(e.RowIndex)
            ' A user who has invited me is accepted as my partner; any other is invited.
            If fila.Cells("MhaInvitat").Value = 1 Then
                ' In the championship test, pere has sent C_CONVIT 8, so double-clicking him sends
                ' "C_PARELLA 7:8".
                C_Apuntarse(fila.Cells("Id").Value)
            Else
                ' joan has not invited anyone, so double-clicking him sends "C_CONVIT 9".
                C_Convit(fila.Cells("Id").Value)
            End If
        End If
    End Sub

    Private Sub GridUsers_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles GridUsers.CellFormatting
        Dim fila = GridUsers.Rows(e.RowIndex).DataBoundItem
        ' Otherwise the row's own Color column is used: pere turns PaleGreen after "S 8", while a
        ' newly added user stays White.
        e.CellStyle.BackColor = If(fila("MhaInvitat") = 1, Color.PaleVioletRed, fila("Color"))
    End Sub

    Private Sub GridGames_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles GridGames.CellFormatting
        ' The championship standings, shown in the same grid, carry no colour.
        Dim fila As DataRowView = GridGames.Rows(e.RowIndex).DataBoundItem
        ' In the game list, the column named ELO holds the row's colour, which is PaleVioletRed
        ' for a game received through CONVIT.
        If fila.DataView.Table.Columns.Contains("ELO") Then e.CellStyle.BackColor = fila("ELO")
    End Sub

End Class
