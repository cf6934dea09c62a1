''' <summary>The table, through Partida, Trumfar and Last.</summary>
Public Class TaulaTests

    ' A hand of 12: oro 0-3, copa 12-14, espasa 24-25, basto 36-37 and 47.
    Private Const Ma As String = "0:1:2:3:12:13:14:24:25:36:37:47"

    ' Creates game 12 with Crear and sits the players the server names, me (7) first.
    Private Sub ObreTaula(srv As Servidor, Optional seients As String = "7:8:9:10")
        ' Expects Obligada to be unchecked, which the create test takes care of in its Finally.
        AlUi(Sub() Formes.Form1.Crear.PerformClick())
        Assert.Equal("PC 0:0:0:0", srv.Rep())
        srv.Envia("PC 12:0:0:0")
        Assert.Equal("PI 12", srv.Rep())
        srv.Envia("PI 12:" & seients)
        ' Waiting for Nom1 to show anna makes sure the seats have been drawn, not just that the
        ' form is open.
        Espera(Function() Formes.Partida.Visible AndAlso Formes.Partida.Nom1.Text = "anna")
    End Sub

    Private Function Cartes() As IEnumerable(Of Image)
        ' Only visible pictures that hold an image count as cards in hand. ToList runs inside
        ' AlUi, so the enumeration happens on the UI thread.
        Return AlUi(Function() MaPic.Where(Function(p) p.Visible AndAlso p.Image IsNot Nothing).Select(Function(p) p.Image).ToList())
    End Function

    Private Sub DobleClic(carta As Integer)
        Dispara(Function() MaPic(carta), "OnDoubleClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub OwnerSetup_PublishesInvitesAddsARobotAndStarts()
        Using srv = Entra()
            ' With only me seated, the owner's controls are shown.
            ObreTaula(srv, "7:0:0:0")
            AlUi(Sub() Formes.Partida.Publica.Checked = True)
            Assert.Equal("PP 12", srv.Rep())
            AlUi(Sub() Formes.Partida.Publica.Checked = False)
            Assert.Equal("PD 12", srv.Rep())
            ' Only free users are offered: anna (7) is connected but not free.
            Dim lliures = Files(Function() Formes.Partida.GridUsers)
            ' anna is missing from the list even though the USERS line lists her.
            Assert.Equal({"joan", "marta", "pere"}, lliures.Select(Function(f) CStr(f("Usuari"))).OrderBy(Function(n) n))
            Dim pere = lliures.FindIndex(Function(f) f("Usuari") = "pere")
            Dispara(Function() Formes.Partida.GridUsers, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, pere))
            ' The invitation carries the game id and then the invited user's id.
            Assert.Equal("CONVIT 12 8", srv.Rep())
            AlUi(Sub() Formes.Partida.AfegirRobot.PerformClick())
            Assert.Equal("ROBOT 12", srv.Rep())
            ' ROBOT names the robot with id 100. After the PI line the table is full, so Iniciar
            ' appears and AfegirRobot is hidden.
            srv.Envia("ROBOT 100:Robot1", "PI 12:7:100:8:9")
            Espera(Function() Formes.Partida.Iniciar.Visible)
            Assert.Equal({"Robot1", "pere", "joan"}, AlUi(Function() {Formes.Partida.Nom2.Text, Formes.Partida.Nom3.Text, Formes.Partida.Nom4.Text}))
            Assert.False(AlUi(Function() Formes.Partida.AfegirRobot.Visible))
            AlUi(Sub() Formes.Partida.Iniciar.PerformClick())
            ' Starting first withdraws the game from the public list and only then asks for the
            ' deal.
            Assert.Equal("PD 12", srv.Rep())
            Assert.Equal("REPARTEIX 12:1", srv.Rep())
        End Using
    End Sub

    <Fact>
    Public Sub OwnerSetup_DragsASeatElsewhereAndIsSentAwayByFora()
        Using srv = Entra()
            ObreTaula(srv, "7:8:0:0")
            ' Dropping Nom2 onto Nom3 moves seat 1 to seat 2. Dropping it on the user grid sends
            ' -1 and takes the player off the table.
            Arrossega(Function() Formes.Partida.Nom2, Function() Formes.Partida.Nom3)
            Assert.Equal("PM 12:1:2", srv.Rep())
            Arrossega(Function() Formes.Partida.Nom2, Function() Formes.Partida.GridUsers)
            Assert.Equal("PM 12:1:-1", srv.Rep())
            ' FORA closes the table and says so in the general chat.
            srv.Envia("FORA")
            Espera(Function() Not Formes.Partida.Visible)
            Assert.Contains("T'han fet fora", AlUi(Function() Formes.Form1.XatGeneral.Text))
        End Using
    End Sub

    ' Drags with the mouse, through the X server, from the middle of one control to another.
    Private Sub Arrossega(origen As Func(Of Control), desti As Func(Of Control))
        ' Returns the screen point at a control's centre, worked out on the UI thread.
        Dim punt = Function(c As Func(Of Control)) AlUi(Function() c().PointToScreen(New Point(c().Width \ 2, c().Height \ 2)))
        Dim a = punt(origen), b = punt(desti)
        ' The 5-pixel move after the press starts a drag before the pointer jumps to the target.
        ' The one-pixel move there comes before the button is released.
        For Each pas In {$"mousemove {a.X} {a.Y}", "mousedown 1", $"mousemove {a.X + 5} {a.Y + 5}", $"mousemove {b.X} {b.Y}", $"mousemove {b.X + 1} {b.Y}", "mouseup 1"}
            ' Moves the real pointer with the external xdotool tool, which needs an X display.
            Process.Start("xdotool", pas).WaitForExit()
            ' The pause gives the client time to handle each mouse event before the next one.
            Threading.Thread.Sleep(150)
        Next
    End Sub

    <Fact>
    Public Sub TableChat_SendsToTheTableAndShowsItsLines()
        Using srv = Entra()
            ObreTaula(srv)
            Escriu(Function() Formes.Partida.ParlarPartida, "som-hi")
            ' Table chat lines carry the game id after "XP".
            Assert.Equal("XP 12 som-hi", srv.Rep())
            srv.Envia("XP 8 bona sort", "XPS la partida comença")
            Espera(Function() Formes.Partida.XatPartida.Text.Contains("la partida comença"))
            Assert.Contains("<pere> bona sort", AlUi(Function() Formes.Partida.XatPartida.Text))
        End Using
    End Sub

    <Fact>
    Public Sub LeaveTable_IsRefusedWhilePlayingAndSendsPOAfter()
        Using srv = Entra()
            ObreTaula(srv)
            ' The wait on the last card makes sure the whole hand is in place before closing is
            ' tried.
            srv.Envia("CARTES 12:0:" & Ma)
            Espera(Function() MaPic(11).Image IsNot Nothing)
            ' Close is refused while cards are in hand: the table stays open and the reason
            ' appears in its chat.
            AlUi(Sub() Formes.Partida.Close())
            Assert.True(AlUi(Function() Formes.Partida.Visible))
            Assert.Contains("Quan funcioni Rodalies", AlUi(Function() Formes.Partida.XatPartida.Text))
            srv.Envia("FIPART 12:1", "RENUNCI 12:0:0:2")
            Espera(Function() Formes.Partida.XatPartida.Text.Contains("Renunci denunciat"))
            AlUi(Sub() Formes.Partida.Close())
            ' Once the game has ended and the renounce has been reported, closing leaves the table
            ' with PO.
            Assert.Equal("PO 12", srv.Rep())
            Assert.True(AlUi(Function() Formes.Form1.Crear.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub DealAndTrump_ShowsTheHandAndSendsThePickedSuit()
        Using srv = Entra()
            ObreTaula(srv)
            srv.Envia("CARTES 12:0:" & Ma, "TRUMFAR 1")
            Espera(Function() Formes.Trumfar.Visible)
            ' The hand shows the deck's picture for each card number, in the order the numbers
            ' were dealt.
            Assert.Equal(Ma.Split(":"c).Select(Function(k) BarallaPic(k).Image), Cartes())
            Assert.True(AlUi(Function() Formes.Trumfar.CardPicture5.Visible))
            ' Clicking the third choice sends its index, 2, with my seat.
            Dispara(Function() Formes.Trumfar.CardPicture2, "OnClick", EventArgs.Empty)
            Assert.Equal("TRUMFO 12:0:2", srv.Rep())
            srv.Envia("TRUMFO 12:0:2:1")
            Espera(Function() TrumfoPic(0).Image IsNot Nothing)
            ' After the server confirms choice 2, the first trump picture shows deck picture 50,
            ' and the fifth stays empty.
            Assert.Same(BarallaPic(50).Image, TrumfoPic(0).Image)
            Assert.Null(TrumfoPic(4).Image)
        End Using
    End Sub

    <Fact>
    Public Sub Doubles_AsksThenShowsTheMarkersAndLetsTheFirstPlayerPlay()
        Using srv = Entra()
            ObreTaula(srv)
            srv.Envia("CARTES 12:3:" & Ma, "TRUMFO 12:3:1:1", "DOBLAR 12:1:1")
            ' DOBLAR asks me in a Yes/No dialog whose title starts with my name, and Yes sends
            ' DOBLO.
            Assert.Equal("anna. Dobles.", Respon("Yes"))
            Assert.Equal("DOBLO 12:1:0:1", srv.Rep())
            ' The cards stay disabled until INFO_DOBLES arrives.
            Assert.False(AlUi(Function() MaPic(0).Enabled))
            srv.Envia("INFO_DOBLES 0:1:0:-1")
            Espera(Function() MaPic(0).Enabled)
            ' The markers from INFO_DOBLES 0:1:0:-1 appear in trump pictures 1 and 8.
            Assert.Same(BarallaPic(54).Image, TrumfoPic(1).Image)
            Assert.Same(BarallaPic(55).Image, TrumfoPic(8).Image)
        End Using
    End Sub

    <Fact>
    Public Sub PlayTricks_FollowsSuitCollectsAndShowsTheLastTrick()
        Using srv = Entra()
            ObreTaula(srv)
            ' Seat 3 leads card 15, a copa, and enables my hand.
            srv.Envia("CARTES 12:0:" & Ma, "TRUMFO 12:0:2:1", "BASA 12:3:15")
            Espera(Function() MaPic(0).Enabled)
            ' Oro does not follow the copa led: a renounce that the user takes back.
            DobleClic(0)
            Respon("Cancel")
            Espera(Function() MaPic(0).Enabled)
            DobleClic(4)
            ' Card 12 follows suit, and the message lists the trick so far followed by my card.
            Assert.Equal("BASA 12:0:15:12", srv.Rep())
            srv.Envia("BASA 12:0:15:12", "BASA 12:1:15:12:16", "BASA 12:2:15:12:16:17")
            Espera(Function() Taula_Pos(2).Image IsNot Nothing)
            Assert.Equal(11, Cartes().Count)
            ' After the third echo the trick is complete, and clicking the cloth collects it and
            ' clears it at once.
            Dispara(Function() Formes.Partida.Tapete, "OnClick", EventArgs.Empty)
            Assert.Equal("RECULL 12:0", srv.Rep())
            Assert.Null(AlUi(Function() Taula_Pos(0).Image))
            srv.Envia("RECULL 12:0:1", "RENUNCI 12:1:0:1")
            Espera(Function() Formes.Partida.XatPartida.Text.Contains("Renunci acceptat."))
            Dispara(Function() Formes.Partida.Taula_Pos3, "OnMouseEnter", EventArgs.Empty)
            Espera(Function() Formes.Last.Visible)
            Assert.Equal("Ells", AlUi(Function() Formes.Last.Text))
            ' The last trick is shown in seat order: seat 0's 12, seat 1's 16, seat 2's 17, and
            ' last the lead 15 from seat 3.
            Assert.Equal({12, 16, 17, 15}.Select(Function(k) BarallaPic(k).Image), AlUi(Function() LastPic.Select(Function(p) p.Image).ToList()))
            Dispara(Function() Formes.Partida.Taula_Pos3, "OnMouseLeave", EventArgs.Empty)
            Espera(Function() Not Formes.Last.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PlayTricks_TheLeadMayBeAnyCardAndARenounceCanBeConfirmed()
        Using srv = Entra()
            ObreTaula(srv)
            ' JUGAR 0 lets me lead, so any card is enabled and card 47 goes out with no dialog.
            srv.Envia("CARTES 12:0:" & Ma, "TRUMFO 12:0:2:1", "JUGAR 0")
            Espera(Function() MaPic(11).Enabled)
            DobleClic(11)
            Assert.Equal("BASA 12:0:47", srv.Rep())
            srv.Envia("BASA 12:0:47", "BASA 12:1:47:40", "BASA 12:2:47:40:41", "BASA 12:3:36")
            Espera(Function() MaPic(0).Enabled)
            DobleClic(0)
            Respon("OK")
            Respon("OK")
            Assert.Equal("BASA 12:0:36:0", srv.Rep())
        End Using
    End Sub

    <Fact>
    Public Sub Results_GoToNosAndEllsAndTheOwnerGetsItsControlsBack()
        Using srv = Entra()
            ObreTaula(srv)
            ' The two FIDAT lines fill Nos and Ells, FIPART reports a win, and PX tells me that
            ' pere has left. His leaving gives the owner's controls back.
            srv.Envia("CARTES 12:0:" & Ma, "TRUMFO 12:0:4:0", "INFO_DOBLES 0:1:-1:-1", "FIDAT 12:40:32:40:32", "FIDAT 12:30:42:70:74", "FIPART 12:0", "PX 12:8")
            Espera(Function() Formes.Partida.XatPartida.Text.Contains("pere ha abandonat la partida"))
            Assert.Equal({"Nos", "   4-40", "BDx2"}, AlUi(Function() Formes.Last.Nos.Items.Cast(Of String).ToList()))
            Assert.Equal({"Ells", "  BDx2", " 6-74"}, AlUi(Function() Formes.Last.Ells.Items.Cast(Of String).ToList()))
            Assert.Contains(":) Hem guanyat!", AlUi(Function() Formes.Partida.XatPartida.Text))
            Assert.True(AlUi(Function() Formes.Partida.Iniciar.Visible AndAlso Formes.Partida.Publica.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub Rejoin_ReopensTheTableWithNamesHandAndCloth()
        Using srv = Entra()
            ' REC_INFO rejoins game 12 with players 7 to 10. REC_CARTES gives 2 cards, 5 and 7,
            ' and REC_BASA puts 13 in seat 1's place on the cloth.
            srv.Envia("REC_INFO 12:0:0:1:2:-1:-1:-1:0:0:0:7:8:9:10", "REC_CARTES 2:5:7", "REC_BASA 1:13")
            Espera(Function() Formes.Partida.Visible AndAlso Taula_Pos(1).Image IsNot Nothing)
            Assert.Equal({"anna", "pere", "joan", "marta"}, AlUi(Function() Noms.Select(Function(n) n.Text).ToList()))
            Assert.Equal({BarallaPic(5).Image, BarallaPic(7).Image}, Cartes())
            Assert.Same(BarallaPic(13).Image, AlUi(Function() Taula_Pos(1).Image))
        End Using
    End Sub

    <Fact>
    Public Sub UnattendedSeat_PicksTrumpCardsAndCollectsByItself()
        ' UN_DE_SOL makes the client act by itself. The Finally writes back the standard cfg.
        EscriuCfg("UN_DE_SOL=true" & vbCrLf)
        Try
            Using srv = Entra()
                ' PI 3:8:7 places me in seat 1, so every reply the client makes on its own names
                ' seat 1.
                srv.Envia("PARTIDES 0 3:0:8:0:0:0", "PI 3:8:7:0:0", "CARTES 3:0:" & Ma, "TRUMFAR 1")
                Assert.Matches("^TRUMFO 3:1:[0-5]$", srv.Rep())
                srv.Envia("TRUMFO 3:0:2:1", "INFO_DOBLES 0:-1:-1:-1")
                Assert.Matches($"^BASA 3:1:({Ma.Replace(":", "|")})$", srv.Rep())
                srv.Envia("BASA 3:0:15")
                ' To follow the copa 15 the client plays one of its copas: 12, 13 or 14.
                Assert.Matches("^BASA 3:1:15:(12|13|14)$", srv.Rep())
                srv.Envia("BASA 3:0:15:12:16:17")
                Assert.Equal("RECULL 3:1", srv.Rep())
                ' Trumfar was never shown, because the client picked the trump itself.
                Assert.False(AlUi(Function() Formes.Trumfar.Visible))
            End Using
        Finally
            EscriuCfg()
        End Try
    End Sub

    <Fact>
    Public Sub Resize_ScalesCardsAndClothBetween08And20OfTheWidth()
        Using srv = Entra()
            ObreTaula(srv)
            Dim amplada = AlUi(Function() Formes.Partida.Width)
            Dim carta = AlUi(Function() MaPic(0).Width)
            Dim drap = AlUi(Function() Formes.Partida.Tapete.Width)
            For Each factor In {1.5, 3.0, 0.5}
                AlUi(Sub() Formes.Partida.Width = amplada * factor)
                ' 1.5 scales by 1.5, 3.0 is held to 2.0 and 0.5 is raised to 0.8. The range allows
                ' 2 pixels for rounding.
                Dim escala = Math.Min(Math.Max(factor, 0.8), 2.0)
                Assert.InRange(AlUi(Function() MaPic(0).Width), carta * escala - 2, carta * escala + 2)
                Assert.InRange(AlUi(Function() Formes.Partida.Tapete.Width), drap * escala - 2, drap * escala + 2)
            Next
        End Using
    End Sub

End Class
