' Runs one card-table window: on load it finds the hand, seat-name, trump and table-card controls
' by their name suffix, fills arrays with them and records their original size and position. Every
' resize then rebuilds the layout from those saved values. User actions such as toggling the
' checkbox, chatting, double-clicking a card, dragging a seat name or double-clicking the grid
' become text commands sent through Say, each carrying IdPartida. Load must finish before Resize
' acts, which uiReady enforces. Closing is refused while a game is active and the user closes it;
' otherwise the table sends an abandon or leave command.
Imports System.Drawing.Drawing2D

Public Class Partida

    Private Sub Publica_CheckedChanged(sender As Object, e As EventArgs) Handles Publica.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            Publicar()
        Else
            Despublicar()
        End If
    End Sub

    Private Sub ParlarPartida_KeyDown(sender As Object, e As KeyEventArgs) Handles ParlarPartida.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key press keeps the Enter out of the text box, so only the command
            ' is sent.
            e.SuppressKeyPress = True
            Say($"XP {IdPartida} {ParlarPartida.Text}")
            ParlarPartida.Clear()
        End If
    End Sub

    Private Sub Partida_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' As owner, this form keeps Trumfar above it and minimizes it along with it.
        Trumfar.Owner = Me
        ' Closing a table disposes its window, and the next table is a new Partida.
        GridUsers.DataSource = UsuarisLliures

        Tapete.BackColor = Color.FromArgb(0, 120, 0)

        ' These baselines are what Resize divides by and scales from.
        OriginalFinestra = Me.Size
        originalTapete = Me.Tapete.Size

        Dim i As Integer

        ' Seat names are 1-based in their names, so Nom3 goes to Noms(2), while MaN and TrumfoN
        ' use N directly as the index. Hand cards stay out of controlsVoltants because Resize lays
        ' them out itself.
        For Each ctrl In Me.Controls
            If ctrl.Name.StartsWith("Nom") Then
                Noms(CInt(ctrl.Name.Substring("Nom".Length)) - 1) = ctrl
                ctrl.enabled = False
                controlsVoltants.Add(ctrl)
            End If
            If ctrl.Name.StartsWith("Ma") Then
                i = CInt(ctrl.Name.Substring("Ma".Length))
                MaPic(i) = ctrl
                ctrl.enabled = False
                ctrl.SizeMode = PictureBoxSizeMode.Zoom
                AddHandler MaPic(i).DoubleClick, AddressOf Ma_DoubleClick
            End If
            If ctrl.Name.StartsWith("Trumfo") Then
                TrumfoPic(CInt(ctrl.Name.Substring("Trumfo".Length))) = ctrl
                ctrl.enabled = False
                controlsVoltants.Add(ctrl)
            End If
        Next

        controlsVoltants.Add(ParlarPartida)
        controlsVoltants.Add(XatPartida)
        controlsVoltants.Add(GridUsers)
        controlsVoltants.Add(Iniciar)
        controlsVoltants.Add(Publica)
        controlsVoltants.Add(AfegirRobot)
        controlsVoltants.Add(Tapete)

        ' The table-card slots are children of Tapete, so they are searched there. Their original
        ' Top and Left go into columns 0 and 1 of taula_pos_UI.
        For Each ctrl In Me.Tapete.Controls
            If ctrl.Name.StartsWith("Taula_Pos") Then
                i = CInt(ctrl.Name.Substring("Taula_Pos".Length))
                Taula_Pos(i) = ctrl
                taula_pos_UI(i, 0) = Taula_Pos(i).Top
                taula_pos_UI(i, 1) = Taula_Pos(i).Left
                ctrl.SizeMode = PictureBoxSizeMode.Zoom
            End If
        Next

        ' Haig de fer cridar aquí perquè encara no ha inicialitzat MaPic().
        CW0 = MaPic(0).Width
        ' MaPic(0) is the template for every card's size and its place in the fan during Resize.
        CH0 = MaPic(0).Height
        CL0 = MaPic(0).Left
        CT0 = MaPic(0).Top

        ' The snapshot is taken only after every control has been added, so each one has an entry
        ' that Resize can look up.
        For Each ctrl In controlsVoltants
            posicionsOriginals(ctrl) = New Point(ctrl.Left, ctrl.Top)
        Next

        last_width = Last.Width
        ' Set last, so Resize events raised while the form is still being built are ignored.
        uiReady = True
    End Sub

    Private Sub Partida_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close is blocked during a game. Other close reasons fall through and send
        ' the abandon command.
        If e.CloseReason = CloseReason.UserClosing AndAlso sw_partida_activa Then
            ParlaServer(1, "Quan funcioni Rodalies ...")
            e.Cancel = True
            Exit Sub
        End If
        If sw_partida_activa Then
            Say($"PA {IdPartida}") ' Abandonarà.
        Else
            ' -1 marks "no table", so the leave command is sent at most once, and the create
            ' button on Form1 is shown again.
            If IdPartida <> -1 Then
                Say($"PO {IdPartida}") ' Sortir.
                IdPartida = -1
                Form1.Crear.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' All twelve cards are disabled first, which blocks a second play until they are re-enabled.
    ''' The index sent is counted from the first visible card: if Ma0 and Ma1 are hidden and Ma4 is
    ''' double-clicked, pic becomes -2 + 4 = 2.
    ''' </summary>
    Private Sub Ma_DoubleClick(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim pic As Integer = 0
        For i = 0 To 11
            MaPic(i).Enabled = False
        Next
        For i = 0 To 11
            If MaPic(i).Visible Then Exit For
            pic -= 1
        Next
        pic += CType(CType(sender, Control).Name.Substring("Ma".Length), Integer)
        Jugar(pic)
    End Sub

    Private Sub Iniciar_Click(sender As Object, e As EventArgs) Handles Iniciar.Click
        Publica.Visible = False
        Iniciar.Visible = False
        GridUsers.Visible = False
        ' Seat names are locked so seats can no longer be dragged once the game starts.
        For i = 0 To 3
            Noms(i).Enabled = False
        Next
        iniciarP()
    End Sub

    Private Sub GridUsers_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridUsers.CellDoubleClick
        ' Row index -1 is the header row, so double-clicking it sends no invitation.
        If e.RowIndex >= 0 Then
            Dim id As String = GridUsers.Rows(e.RowIndex).Cells("Id").Value.ToString()
            Say($"CONVIT {IdPartida} {id}")
        End If
    End Sub

    Private Sub Ultima_On(sender As Object, e As EventArgs) Handles Taula_Pos2.MouseEnter, Taula_Pos3.MouseEnter
        ' x picks the row of lastBasa: 0 for Taula_Pos2, shown as "Nos", and 1 for Taula_Pos3,
        ' shown as "Ells".
        Dim x As Integer = 1
        If sender.name = "Taula_Pos2" Then x = 0
        For i = 0 To 3
            LastPic(i).Image = lastBasa(x, i)
        Next
        Last.Show()
        If sender.name = "Taula_Pos2" Then
            Last.Width = last_width
            ' "Nos" opens at full width against the right edge of this form. "Ells" opens at its
            ' left edge, narrowed by the widths of the Ells and Nos controls plus 20 pixels.
            Last.SetDesktopLocation(Me.Left + (Me.Width - last_width), Me.Top)
            Last.Text = "Nos"
        Else
            Last.SetDesktopLocation(Me.Left, Me.Top)
            Last.Width = last_width - Last.Ells.Width - Last.Nos.Width - 20
            Last.Text = "Ells"
        End If
    End Sub

    Private Sub Ultima_Off(sender As Object, e As EventArgs) Handles Taula_Pos2.MouseLeave, Taula_Pos3.MouseLeave
        Last.Hide()
    End Sub

    Private Sub AfegirRobot_Click(sender As Object, e As EventArgs) Handles AfegirRobot.Click
        Say($"ROBOT {IdPartida}")
    End Sub

    Private uiReady As Boolean = False ' Per resize.

    Private CW0 As Integer
    Private CH0 As Integer
    Private CL0 As Integer
    Private CT0 As Integer

    Private taula_pos_UI(3, 1) As Integer

    Private qui_es_mou As Integer

    Private Sub Partida_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Not uiReady Then Exit Sub

        ' Only the width sets the scale, which is clamped to 0.8–2.0. A window 1.5 times as wide
        ' gives 1.5, and one 3 times as wide gives 2.0.
        Dim scale As Double = Me.Width / OriginalFinestra.Width
        scale = Math.Min(Math.Max(scale, 0.8), 2.0)

        For i = 0 To 11
            MaPic(i).Width = CW0 * scale
            ' Height comes from the new width, so the card keeps its original aspect ratio.
            MaPic(i).Height = (MaPic(i).Width * CH0) / CW0
            ' Cards are spaced by the original width plus 1 pixel. Tops rise 10 pixels per card up
            ' to the middle and then fall back, forming an arc: i=0 sits at CT0, i=5 and i=6 at
            ' CT0-50, and i=11 at CT0 again.
            MaPic(i).Left = (CL0 + i * (CW0 + 1)) * scale
            If i <= 5 Then
                MaPic(i).Top = (CT0 - i * 10) * scale
            Else
                MaPic(i).Top = (CT0 - (11 - i) * 10) * scale
            End If
        Next

        For i = 0 To 3
            ' Table cards take the same size as the hand cards.
            Taula_Pos(i).Width = MaPic(0).Width
            Taula_Pos(i).Height = MaPic(0).Height
            Taula_Pos(i).Top = taula_pos_UI(i, 0) * scale
            Taula_Pos(i).Left = taula_pos_UI(i, 1) * scale
        Next

        For Each ctrl In controlsVoltants
            ' The first matching case wins. The chat controls keep their distance from the bottom
            ' edge, and the grid and buttons keep theirs from the right edge.
            Select Case True
                Case ctrl Is ParlarPartida, ctrl Is XatPartida
                    ctrl.Top = Me.Height - (OriginalFinestra.Height - posicionsOriginals(ctrl).Y)
                Case ctrl Is GridUsers, ctrl Is Iniciar, ctrl Is Publica, ctrl Is AfegirRobot
                    ctrl.Left = Me.Width - (OriginalFinestra.Width - posicionsOriginals(ctrl).X)
                Case ctrl Is Tapete
                    ctrl.Top = posicionsOriginals(ctrl).Y * scale
                    ctrl.Left = posicionsOriginals(ctrl).X * scale
                    ctrl.Width = originalTapete.Width * scale
                    ctrl.Height = originalTapete.Height * scale
                    ' Mono clips the repaint to the old rounded region, so it is dropped until Paint sets the new one.
                    Tapete.Region = Nothing
                    Tapete.Invalidate()
                ' Seat names and trump pictures only move; their size is left as it was.
                Case Else
                    Dim oldPos = posicionsOriginals(ctrl)
                    ctrl.Left = oldPos.X * scale
                    ctrl.Top = oldPos.Y * scale
            End Select
        Next
    End Sub

    Private originalTapete As Drawing.Size = Nothing

    Private Sub Nom_MouseDown(sender As Object, e As MouseEventArgs) Handles Nom2.MouseDown, Nom3.MouseDown, Nom4.MouseDown
        ' The name "NomN" gives seat N-1, which is kept for DragDrop. Only seats 1–3 can be
        ' dragged.
        qui_es_mou = sender.name.Substring(3) - 1
        DoDragDrop(sender, DragDropEffects.Move)
    End Sub

    Private Sub Nom_DragDrop(sender As Object, e As DragEventArgs) Handles Nom2.DragDrop, Nom3.DragDrop, Nom4.DragDrop, GridUsers.DragDrop
        If sender.name = "GridUsers" Then
            ' A drop on the grid sends -1 as the target seat.
            Say($"PM {IdPartida}:{qui_es_mou}:-1") ' Convidar per users.
        Else ' Moure de lloc.
            Dim nu As Integer = CDbl(sender.name.Substring(3)) - 1
            ' Dropping a name back on its own seat sends nothing.
            If qui_es_mou <> nu Then
                Say($"PM {IdPartida}:{qui_es_mou}:{nu}") ' Moure mà de lloc.
            End If
        End If
    End Sub

    Private Sub Nom_DragEnter(sender As Object, e As DragEventArgs) Handles Nom2.DragEnter, Nom3.DragEnter, Nom4.DragEnter, GridUsers.DragEnter
        ' Without setting an effect here, the drop would be refused and DragDrop would never fire.
        e.Effect = DragDropEffects.Move
    End Sub

    Private controlsVoltants As New List(Of Control)
    Private OriginalFinestra As Drawing.Size = Nothing
    Private posicionsOriginals As New Dictionary(Of Control, Point)
    Private last_width As Integer
    Private last_height As Integer

    Private Sub Tapete_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Tapete.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim rect As Rectangle = Tapete.ClientRectangle
        Dim radi As Integer = 30

        ' The path is a rounded rectangle with 30-pixel corner arcs; the -1 keeps the right and
        ' bottom arcs inside the client area.
        Using path As New Drawing2D.GraphicsPath()
            path.AddArc(rect.X, rect.Y, radi, radi, 180, 90)
            path.AddArc(rect.Width - radi - 1, rect.Y, radi, radi, 270, 90)
            path.AddArc(rect.Width - radi - 1, rect.Height - radi - 1, radi, radi, 0, 90)
            path.AddArc(rect.X, rect.Height - radi - 1, radi, radi, 90, 90)
            path.CloseAllFigures()

            ' The region is rebuilt on every paint, so the shape follows the new size after Resize
            ' cleared it.
            Tapete.Region = New Region(path)

            ' An angle of 90 makes the gradient run top to bottom, from ForestGreen to a dark
            ' green.
            Using brush As New Drawing2D.LinearGradientBrush(rect, Color.ForestGreen, Color.FromArgb(0, 50, 0), 90)
                e.Graphics.FillPath(brush, path)
            End Using

            Dim c = Color.White
            Dim w = 5
            Using pen As New Pen(c, w)
                ' The pen is centred on the same path as the region, so the outer half of the
                ' 5-pixel border is clipped.
                e.Graphics.DrawPath(pen, path)
            End Using
        End Using
    End Sub

    Private Sub Tapete_Click(sender As Object, e As EventArgs) Handles Tapete.Click, Taula_Pos0.Click
        ' The flag is cleared before Recollir, so further clicks do nothing until it is set again.
        ' Clicks on Taula_Pos0 count the same as clicks on the table.
        If sw_tapete Then
            sw_tapete = False
            Recollir()
        End If
    End Sub

End Class
