''' <summary>The lobby, through Form1 as the program joins it.</summary>
Public Class LobbyTests

    <Fact>
    Public Sub Start_OpensForm1AndFillsTheDeck()
        ' Arrenca starts the client only once per test run, and later calls return at once, so any
        ' test may call it first.
        Arrenca()
        ' OpenForms(0) is the first form opened, so Form1 must be the form the application starts
        ' with.
        Assert.True(AlUi(Function() Application.OpenForms(0) Is Formes.Form1 AndAlso Formes.Form1.Visible))
        ' Form1 must already have filled the deck pictures when it loads, before any connection is
        ' made.
        Assert.All(Client.Module1.BarallaPic.Take(57), Sub(p) Assert.NotNull(p.Image))
        ' Equal compares in order, and the trick tests rely on LastPic holding one picture per
        ' seat in this order.
        Assert.Equal({"Last0", "Last1", "Last2", "Last3"}, Client.Module1.LastPic.Select(Function(p) p.Name))
    End Sub

    <Fact>
    Public Sub LogIn_AnswersThePasswordChallengeAndTakesTheUserName()
        ' The constructor clicks Connecta and reads the client's first line, so Hola already holds
        ' the greeting before the test sends anything.
        Using srv As New Servidor()
            ' The greeting gives the user name from the cfg, a 32-digit hex key and a version tag.
            Assert.Matches("^anna [0-9a-f]{32} v01\.01$", srv.Hola)
            srv.Envia("PWD sal")
            Assert.Equal("PWD b2b5a1eb9948b48d01a1fa5e2c4e3d47", srv.Rep()) ' md5(md5pwd & salt & ip)
            ' OK with the user id accepts the login, and the client then uses the user name as
            ' Form1's caption.
            srv.Envia("OK 7")
            Espera(Function() Formes.Form1.Text = "anna")
            Assert.Equal("Desconnecta", AlUi(Function() Formes.Form1.Button1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub LogIn_WrongPasswordSaysSoAndOffersConnectaAgain()
        Using srv As New Servidor()
            ' NO_OK rejects the login, and its reason is appended after "Usuari incorrecte: " in
            ' the general chat.
            srv.Envia("NO_OK clau errònia")
            Espera(Function() Formes.Form1.Button1.Text = "Connecta")
            Assert.Contains("Usuari incorrecte: clau errònia", AlUi(Function() Formes.Form1.XatGeneral.Text))
            ' A refused login also hides the chat box, just as the Desconnecta branch does.
            Assert.False(AlUi(Function() Formes.Form1.ParlarGeneral.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub LogIn_AtLocalAsksTheUserAndWritesTheCfg()
        ' With no cfg the client asks in three dialogs: the server, the user and the password.
        ' Servidor answers them in that order with OK.
        File.Delete("ButiNOU.cfg")
        Try
            Using srv As New Servidor("@local", "anna", "secret")
                Assert.StartsWith("anna ", srv.Hola)
                srv.Envia("OK 7")
                Espera(Function() File.Exists("ButiNOU.cfg"))
                ' ClauMd5 is the md5 of "secret", so the client stores the md5 of the password it
                ' was given, not the password itself.
                Assert.Contains($"Usuari=anna:{ClauMd5}", File.ReadAllText("ButiNOU.cfg"))
            End Using
        Finally
            ' Writes back the standard cfg, so that later tests still log in as anna through
            ' Entra.
            EscriuCfg()
        End Try
    End Sub

    <Fact>
    Public Sub Register_AnswersWithTheArgon2idOfTheForumKey()
        Using srv As New Servidor()
            srv.Envia("PWD 16:2:1:c2FsdHNhbHQ") ' m KiB, t, p and the salt "saltsalt" in unpadded base64url
            ' This form of PWD makes the client ask for the forum key in a dialog before it
            ' replies.
            Respon("OK", "clau")
            ' The reply holds the derived key first and the stored md5 key second.
            Assert.Equal($"PWD IejyhA8RwX4eVRaDQyd9sMLRNfmHt3zEBEqwnmx+YxA {ClauMd5}", srv.Rep())
        End Using
    End Sub

    <Fact>
    Public Sub Disconnect_SaysGoodbyeClearsTheUsersAndClosesTheSocket()
        Using srv = Entra()
            ' PerformClick through AlUi waits until the handler has run, so the goodbye line is
            ' already on its way.
            AlUi(Sub() Formes.Form1.Button1.PerformClick())
            Assert.Equal("O Desconnexió", srv.Rep())
            ' This line appears only when the client's reading ends; Servidor.Dispose counts the
            ' same text before it allows the next connection.
            Espera(Function() Formes.Form1.XatGeneral.Text.Contains("*** Connexió tancada"))
            Assert.Equal(0, AlUi(Function() Formes.Form1.GridUsers.Rows.Count))
            Assert.Equal("Connecta", AlUi(Function() Formes.Form1.Button1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub KeepAlive_PingsAtOnceAndAnswersTheServersPing()
        Using srv As New Servidor()
            ' pings must be True here, because Rep skips PING lines by default. The client pings
            ' as soon as it connects.
            Assert.Equal("PING", srv.Rep(pings:=True))
            srv.Envia("PING")
            ' The client answers a PING from the server with a PING of its own.
            Assert.Equal("PING", srv.Rep(pings:=True))
        End Using
    End Sub

    <Fact>
    Public Sub UsersOnline_ListsUsersWithTheirStateColours()
        Using srv = Entra()
            srv.Envia("I 11 rita 1400", "S 8", "O 9", "E 10", "S 10", "NOU_ELO 8:1460")
            Espera(Function() Formes.Form1.GridUsers.Rows.Count = 4 AndAlso Formes.Form1.GridUsers.Rows.Cast(Of DataGridViewRow).Any(Function(r) r.Cells("ELO").Value = 1460))
            Dim llista = Files(Function() Formes.Form1.GridUsers)
            ' The names are sorted because the test does not depend on the grid's row order.
            Assert.Equal({"anna", "marta", "pere", "rita"}, llista.Select(Function(f) f("Usuari")).OrderBy(Function(n) n))
            Dim pere = llista.First(Function(f) f("Usuari") = "pere")
            Assert.Equal(1460, pere("ELO"))
            ' ColorDeFila clears the selection and reads a pixel near the row's lower left corner,
            ' so the selection highlight cannot hide the state colour.
            Assert.Equal(Color.PaleGreen.ToArgb(), ColorDeFila(Function() Formes.Form1.GridUsers, llista.IndexOf(pere)).ToArgb())
            ' rita has received no state line, so her row stays White.
            Assert.Equal(Color.White.ToArgb(), ColorDeFila(Function() Formes.Form1.GridUsers, llista.FindIndex(Function(f) f("Usuari") = "rita")).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub GeneralChat_SendsWhatIsTypedAndShowsLinesAndMentions()
        Using srv = Entra()
            ' Escriu raises OnKeyDown with Enter, which runs ParlarGeneral_KeyDown just as a real
            ' key press would.
            Escriu(Function() Formes.Form1.ParlarGeneral, "bon dia")
            Assert.Equal("X bon dia", srv.Rep())
            Assert.Equal("", AlUi(Function() Formes.Form1.ParlarGeneral.Text))
            ' "X 8" is a line from user 8, shown under the name pere. "XS" is a server notice,
            ' shown under ButiNOU.
            srv.Envia("X 8 hola a tothom", "X 8 hola @anna", "XS servidor: parada a les deu")
            Espera(Function() Formes.Form1.XatGeneral.Text.Contains("parada a les deu"))
            Dim xat = AlUi(Function() Formes.Form1.XatGeneral.Text)
            Assert.Contains("<pere> hola a tothom", xat)
            Assert.Contains("<ButiNOU> servidor: parada a les deu", xat)
            ' ColorDelText selects one character and reads its colour: ordinary lines are black,
            ' while a mention of @anna and a server notice are red.
            Assert.Equal(Color.Black, ColorDelText(xat.IndexOf("hola a tothom")))
            Assert.Equal(Color.Red, ColorDelText(xat.IndexOf("hola @anna")))
            Assert.Equal(Color.Red, ColorDelText(xat.IndexOf("servidor:")))
        End Using
    End Sub

    Private Function ColorDelText(posicio As Integer) As Color
        Return AlUi(Function()
                        ' With a one-character selection, SelectionColor is that character's
                        ' colour. The selection is left where this puts it.
                        Formes.Form1.XatGeneral.Select(posicio, 1)
                        Return Formes.Form1.XatGeneral.SelectionColor
                    End Function)
    End Function

    <Fact>
    Public Sub GamesList_ShowsGamesInvitationsInVioletAndJoinsOnDoubleClick()
        Using srv = Entra()
            ' PARTIDES lists games 3 and 6, PP adds 4, PD 6 removes 6 and CONVIT adds 5 as an
            ' invitation, which leaves 3, 4 and 5.
            srv.Envia("PARTIDES 0 3:1:8:0:0:0:6:0:9:0:0:0", "PP 4:0:0:0:8:0:0:0", "PD 6", "CONVIT 5:1:0:10:0:0:0")
            Espera(Function() Formes.Form1.XatGeneral.Text.Contains("t'ha convidat"))
            Dim partides = Files(Function() Formes.Form1.GridGames)
            Assert.Equal({3, 4, 5}, partides.Select(Function(f) CInt(f("Id"))).OrderBy(Function(i) i))
            ' Game 3 has a 1 after its id, the same field that the Obligada checkbox sets in the
            ' create test.
            Assert.Equal("Obligada", partides.First(Function(f) f("Id") = 3)("Tipus"))
            Dim convit = partides.FindIndex(Function(f) f("Id") = 5)
            Assert.Equal(Color.PaleVioletRed.ToArgb(), ColorDeFila(Function() Formes.Form1.GridGames, convit).ToArgb())
            srv.Envia("PLENA 5")
            ' PLENA only reports a full game in the chat; the wait makes sure it has been handled
            ' before the double-click.
            Espera(Function() Formes.Form1.XatGeneral.Text.Contains("Partida plena 5"))
            Dim fila = partides.FindIndex(Function(f) f("Id") = 3)
            ' Column 0 is arbitrary, because the handler reads the Id cell of the clicked row.
            Dispara(Function() Formes.Form1.GridGames, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, fila))
            Assert.Equal("PI 3", srv.Rep())
            ' Seats 8, 7, 0, 0 place me in seat 1. The table names seats relative to mine, so the
            ' seat before mine (pere) goes to Nom4, and Nom2 and Nom3 stay empty.
            srv.Envia("PI 3:8:7:0:0")
            Espera(Function() Formes.Partida.Visible)
            Assert.Equal({"pere", "anna", "", ""}, AlUi(Function() {Formes.Partida.Nom4.Text, Formes.Partida.Nom1.Text, Formes.Partida.Nom2.Text, Formes.Partida.Nom3.Text}))
        End Using
    End Sub

    <Fact>
    Public Sub GamesList_AGameNotListedStillOpensTheTableWhenTheServerSeatsMe()
        Using srv = Entra()
            ' Game 20 was never listed, but a PI line on its own is enough to open the table.
            srv.Envia("PI 20:8:7:0:0")
            Espera(Function() Formes.Partida.Visible)
            Assert.Equal({"pere", "anna"}, AlUi(Function() {Formes.Partida.Nom4.Text, Formes.Partida.Nom1.Text}))
        End Using
    End Sub

    <Fact>
    Public Sub GamesList_AGameAlreadyListedIsReportedNotAddedTwice()
        Using srv = Entra()
            srv.Envia("PARTIDES 0 3:1:8:0:0:0", "PP 3:0:0:0:9:0:0:0")
            ' The error line quotes the whole PP line, and the grid keeps its single row for game
            ' 3.
            Espera(Function() Formes.Form1.XatGeneral.Text.Contains("Error partida ja existent: PP 3:0:0:0:9:0:0:0"))
            Assert.Equal(1, Files(Function() Formes.Form1.GridGames).Count)
        End Using
    End Sub

    <Fact>
    Public Sub CreateGame_AsksForAnObligadaGameAndOpensTheTable()
        Using srv = Entra()
            ' Checking Obligada turns the second field of PC into 1. The Finally clears it again,
            ' because TaulaTests expects "PC 0:0:0:0".
            AlUi(Sub() Formes.Form1.Obligada.Checked = True)
            Try
                AlUi(Sub() Formes.Form1.Crear.PerformClick())
                Assert.Equal("PC 0:1:0:0", srv.Rep())
                Assert.False(AlUi(Function() Formes.Form1.Crear.Visible))
                ' The server answers with the new game id, and the client then sits down at it
                ' with "PI 12".
                srv.Envia("PC 12:1:0:0")
                Assert.Equal("PI 12", srv.Rep())
                Assert.True(AlUi(Function() Formes.Partida.Visible))
            Finally
                AlUi(Sub() Formes.Form1.Obligada.Checked = False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Championship_InvitesAcceptsAndKeepsTheStandings()
        Using srv = Entra()
            ' C_INICI 1:3:2 gives the description "Obligada 3 rondes de 2 dats.", and C_CONVIT 8
            ' means that pere has invited me.
            srv.Envia("C_INICI 1:3:2", "C_CONVIT 8")
            Espera(Function() Formes.Form1.Campionat.Visible)
            Assert.Equal("Obligada 3 rondes de 2 dats.", AlUi(Function() Formes.Form1.C_desc.Text))
            ' The Finally unchecks Campionat again, so later tests find the ordinary user and game
            ' lists.
            AlUi(Sub() Formes.Form1.Campionat.Checked = True)
            Try
                Dim usuaris = Files(Function() Formes.Form1.GridUsers)
                Dim pere = usuaris.FindIndex(Function(f) f("Usuari") = "pere")
                Assert.Equal(Color.PaleVioletRed.ToArgb(), ColorDeFila(Function() Formes.Form1.GridUsers, pere).ToArgb())
                Dispara(Function() Formes.Form1.GridUsers, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, pere))
                Assert.Equal("C_PARELLA 7:8", srv.Rep())
                Dim joan = usuaris.FindIndex(Function(f) f("Usuari") = "joan")
                Dispara(Function() Formes.Form1.GridUsers, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, joan))
                Assert.Equal("C_CONVIT 9", srv.Rep())
                ' This pairs anna with pere and joan with marta, starts round 1 and reports a
                ' result. The standings then appear in GridGames.
                srv.Envia("C_PARELLA 1:7:8", "C_PARELLA 2:9:10", "C_RONDA 1", "C_FIPART 101:3:1:1:2")
                Espera(Function() Formes.Form1.GridGames.Rows.Count = 4)
                Dim taula = Files(Function() Formes.Form1.GridGames)
                Assert.Equal("anna - pere", taula(0)("Parella"))
                Assert.Equal(1.0, taula(0)("Punts"))
                Assert.Equal(2, taula(0)("GoalAv"))
                ' A draw's half point counts in the order too.
                srv.Envia("C_FIPART 102:2:2:1:2")
                Espera(Function() Formes.Form1.GridGames.Rows.Count = 5)
                Assert.Equal(10001.5, Files(Function() Formes.Form1.GridGames)(0)("PuntsDESC"))
                ' Paired users leave the list of those who can still be invited.
                Assert.Equal(0, AlUi(Function() Formes.Form1.GridUsers.Rows.Count))
                ' Users who leave once it is over, paired (marta) or not (11), leave the list.
                srv.Envia("C_FI", "O 11", "O 10")
                ' C_FI ends the championship, and the description goes back to its idle text.
                Espera(Function() Formes.Form1.C_desc.Text = "No hi ha campionat actiu.")
            Finally
                AlUi(Sub() Formes.Form1.Campionat.Checked = False)
            End Try
            ' O 10 removes marta, which leaves anna, pere and joan. pere stays even though he was
            ' paired.
            Espera(Function() Formes.Form1.GridUsers.Rows.Count = 3)
            Assert.Contains("pere", Files(Function() Formes.Form1.GridUsers).Select(Function(f) CStr(f("Usuari"))))
        End Using
    End Sub

End Class
