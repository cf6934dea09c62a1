Imports System.Runtime.CompilerServices
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.IO
Imports System.Text
Imports Joc.Regles
Imports Joc

Module Module1

    ''' <summary>
    ''' Shared random source: it picks the card or trump for automatic play when un_de_sol is set
    ''' and this seat is not 0, and it builds the suffix of the fallback local user name.
    ''' </summary>
    Public ReadOnly rnd As New Random
    ''' <summary>
    ''' Sent as the third field of the login line, after the user name and the machine hash.
    ''' </summary>
    Private Const versio As String = "v01.01"

    ''' <summary>
    ''' Noms is indexed by relative seat: index 0 is always this client, and 1 to 3 follow in seat
    ''' order, using (absolute - on_soc + 4) Mod 4.
    ''' </summary>
    Public Noms(3) As Control
    ''' <summary>
    ''' Twelve hand slots; Pinta centres the current hand in them and hides the rest.
    ''' </summary>
    Public MaPic(11) As PictureBox
    ''' <summary>
    ''' One picture per relative seat, showing the card that seat put on the table in the current
    ''' trick.
    ''' </summary>
    Public Taula_Pos(3) As PictureBox
    ''' <summary>
    ''' Three bands of four relative seats: 0-3 show the trump caller's suit and the contra mark,
    ''' 4-7 show the delegated mark and the Sant Vicenç mark, and 8-11 show the recontra mark.
    ''' </summary>
    Public TrumfoPic(11) As PictureBox
    Public LastPic(3) As PictureBox
    ''' <summary>
    ''' Indexed by card key for card faces. Indices 48 to 52 hold the suit images picked by
    ''' palTrumfo, and 53 to 56 hold the bidding marks.
    ''' </summary>
    Public BarallaPic(59) As PictureBox

    Public sw_log As Boolean = True

    ''' <summary>
    ''' Indexed by palTrumfo. Index 4 is the case FIDAT tags with "B".
    ''' </summary>
    Private pals() As String = {"oro", "copa", "espasa", "basto", "botifarra"}
    ''' <summary>
    ''' -1 means not seated in a game. Most checks test &lt; 0, but CONVIT tests &lt; 1.
    ''' </summary>
    Public IdPartida As Integer = -1
    ''' <summary>
    ''' Absolute seat 0-3 sent by the server. For example, with on_soc = 2, absolute seat 1 maps to
    ''' relative (1 - 2 + 4) Mod 4 = 3.
    ''' </summary>
    Private on_soc As Integer = -1         'index del MEU usuari

    Public myUser As String
    Private myuserID As Integer
    Public sw_partida_activa As Boolean
    Public sw_tapete As Boolean

    Private TaulaUsuaris As New DataTable
    Private TaulaPartides As New DataTable
    Private TaulaCampionats As New DataTable
    Public UsuarisLliures As DataView       ' usuaris amb Estat = 0, que la taula pot convidar

    ''' <summary>
    ''' Indexed by card key: every Baralla(CInt(arg)) lookup below assumes that CrearBaralla fills
    ''' the slot for each key the server sends.
    ''' </summary>
    Private Baralla(48) As Carta
    Private hand As New List(Of Carta)

    ''' <summary>
    ''' Cards of the trick in progress. basa_ple holds the index of the last filled slot, and -1
    ''' means the trick is empty.
    ''' </summary>
    Private basa(3) As Carta

    Private sw_campi_actiu As Boolean = False

    ''' <summary>
    ''' Row 0 holds the last trick taken by our side, row 1 the last trick taken by the other side,
    ''' and row 2 is scratch space that Recollir fills before RECULL files it.
    ''' </summary>
    Public lastBasa(2, 3) As Image

    ''' <summary>
    ''' Absolute seats, or -1 for none. FIDAT reads them to build the doubling tag of the result
    ''' line.
    ''' </summary>
    Private trumfador As Integer = -1
    Private palTrumfo As Integer = -1
    Private contrador As Integer = -1
    Private recontrador As Integer = -1
    Private santador As Integer = -1
    Private directe As Boolean

    ' Memoria temporal de jugadors (users)
    Private Dic_User As New Dictionary(Of Integer, User)
    Private clientTcp As TcpClient
    Private stream As NetworkStream
    Private writer As StreamWriter
    Private reader As StreamReader


    ''' <summary>
    ''' Indexes into hand that may be played legally now. Jugar asks for confirmation before sending
    ''' any other index.
    ''' </summary>
    Private valides() As Integer
    ''' <summary>
    ''' When true, every seat except 0 plays automatically with random choices instead of waiting
    ''' for clicks.
    ''' </summary>
    Private un_de_sol As Boolean
    Private sw_propietari As Boolean
    Private sw_obligada As Boolean
    Private sw_usuari As Boolean
    ''' <summary>
    ''' Index of the last filled slot in basa. Jugar increments it before storing the played card.
    ''' </summary>
    Private basa_ple As Integer
    Private url As String
    Private pwd As String
    Private port As Integer
    Private ipReal As String

    Private sessionId = Guid.NewGuid()
    ''' <summary>
    ''' Lowercase hex MD5 of the Windows MachineGuid registry value. It is sent at login and sliced
    ''' into the licence token when OK writes the config file.
    ''' </summary>
    Private t_guid As String = getMd5Hash(CType(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Cryptography", "MachineGuid", ""), String))
    ''' <summary>
    ''' Set by Desconnecta before disposing the socket, so that LlegeixAsync reports the resulting
    ''' read exception as an orderly close.
    ''' </summary>
    Private sw_tancar_ordenat As Boolean

    ''' <summary>
    ''' Must run before Connecta: Processar looks rows up with Rows.Find, and that needs the primary
    ''' keys set here, the card array and the picture arrays.
    ''' </summary>
    Public Sub Inicialitzar()

        TaulaUsuaris.Columns.Add("Id", GetType(Integer))
        TaulaUsuaris.Columns.Add("Usuari", GetType(String))
        TaulaUsuaris.Columns.Add("ELO", GetType(Integer))
        TaulaUsuaris.Columns.Add("Color", GetType(Color))
        TaulaUsuaris.Columns.Add("Estat", GetType(Integer))
        TaulaUsuaris.Columns.Add("MhaInvitat", GetType(Integer))
        TaulaUsuaris.Columns.Add("C_Estat", GetType(Integer))

        TaulaUsuaris.DefaultView.Sort = "Color DESC, Usuari ASC"
        ' The primary key on Id is what lets Rows.Find(arg(1)) locate users by the id the server
        ' sends.
        TaulaUsuaris.PrimaryKey = {TaulaUsuaris.Columns("Id")}

        TaulaPartides.Columns.Add("Id", GetType(Integer))
        TaulaPartides.Columns.Add("tipus_p", GetType(String))
        TaulaPartides.Columns.Add("Jugadors", GetType(String))
        TaulaPartides.Columns.Add("mínim", GetType(Integer))
        TaulaPartides.Columns.Add("ELO", GetType(Color))
        ' A computed column: tipus_p "1" shows as Obligada and anything else as Lliure, so the
        ' grid needs no code to label game types.
        TaulaPartides.Columns.Add("Tipus", GetType(String), "IIF(tipus_p = 1, 'Obligada', 'Lliure')")


        TaulaPartides.PrimaryKey = {TaulaPartides.Columns("Id")}

        TaulaCampionats.Columns.Add("Id", GetType(Integer))
        TaulaCampionats.Columns.Add("PuntsDESC", GetType(Double))
        TaulaCampionats.Columns.Add("Parella", GetType(String))
        TaulaCampionats.Columns.Add("P_G", GetType(Integer))
        TaulaCampionats.Columns.Add("P_E", GetType(Integer))
        TaulaCampionats.Columns.Add("P_P", GetType(Integer))
        TaulaCampionats.Columns.Add("Punts", GetType(Double))
        TaulaCampionats.Columns.Add("GoalAv", GetType(Integer))
        TaulaCampionats.Columns.Add("P_Favor", GetType(Integer))
        TaulaCampionats.Columns.Add("P_Contra", GetType(Integer))
        TaulaCampionats.Columns.Add("Jg0", GetType(Integer))
        TaulaCampionats.Columns.Add("Jg1", GetType(Integer))

        ' Pair rows start at PuntsDESC 10000 and round headers use round*100+99, so a descending
        ' sort keeps the standings above the round and match rows.
        TaulaCampionats.DefaultView.Sort = "PuntsDESC DESC, GoalAv ASC, P_Favor ASC"
        TaulaCampionats.PrimaryKey = {TaulaCampionats.Columns("Id")}

        ' The same view is bound to the game window's user grid and published as UsuarisLliures,
        ' so the grid shows only free users.
        Dim dv As New DataView(TaulaUsuaris)

        dv.RowFilter = "Estat = 0"
        Partida.GridUsers.DataSource = dv
        UsuarisLliures = dv

        ' Hide every generated column, then show only the name.
        For Each it In Partida.GridUsers.Columns
            CType(it, DataGridViewColumn).Visible = False
        Next
        Partida.GridUsers.Columns("Usuari").Visible = True

        Joc.Regles.CrearBaralla(Baralla)

        ' The controls are found by name: PictureBox0 to PictureBox59 on FormBmp, and Last0 to
        ' Last3 on Last.
        For i = 0 To 59
            BarallaPic(i) = FormBmp.Controls("PictureBox" & i)
        Next
        For i = 0 To 3
            LastPic(i) = Last.Controls("Last" & i)
        Next

        Partida.Hide()

    End Sub

#Region "Connexio-Desconnexio"

    ''' <summary>
    ''' Order matters: encodings are registered before GetUsuari reads code page 1252; the endpoint
    ''' address is kept for the PWD hash; the writer exists before the login line; and only then do
    ''' the read loop and the keep-alive start.
    ''' </summary>
    Public Sub Connecta()

        ' Code page 1252 is available on .NET Core only after this provider is registered, and
        ' GetUsuari and the OK handler both read or write the config in that encoding.
        Text.Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        GetUsuari()

        clientTcp = New TcpClient()
        clientTcp.Connect(url, port)
        Dim endpoint = CType(clientTcp.Client.RemoteEndPoint, Net.IPEndPoint)
        ' Canviar a IPv4 normal si es IPv4-mapped
        Dim ipv4 = endpoint.Address
        ' A dual-stack socket can report an IPv4 server as ::ffff:a.b.c.d. Mapping it back gives
        ' the plain dotted form that goes into the PWD challenge hash.
        If ipv4.IsIPv4MappedToIPv6 Then
            ipv4 = ipv4.MapToIPv4()
        End If
        ipReal = ipv4.ToString()

        stream = clientTcp.GetStream()
        Dim utf8NoBom = New Text.UTF8Encoding(False) ' sense BOM

        ' UTF-8 without a byte order mark, so the first line the server receives starts directly
        ' with the user name.
        writer = New StreamWriter(stream, utf8NoBom)
        reader = New StreamReader(stream, Text.Encoding.UTF8)

        ' Each WriteLine is pushed to the socket at once. Say and Ping both depend on this,
        ' because neither flushes.
        writer.AutoFlush = True
        Form1.ParlarGeneral.Visible = True

        ' 10 * 60 * 1000 = 600000 ms for receive and 60000 ms for send.
        clientTcp.ReceiveTimeout = 10 * 60 * 1000 ' 10 minuts
        clientTcp.SendTimeout = 60 * 1000 ' 1 minut

        ' Login line: user name, machine hash and version, separated by spaces. The server then
        ' answers with PWD, OK or NO_OK.
        Say(String.Format("{0} {1} {2}", myUser, t_guid, versio))

        ' Neither task is awaited. The read loop runs until the connection ends, and Ping keeps
        ' writing every 20 seconds.
        LlegeixAsync()
        Ping()

    End Sub

    ''' <summary>
    ''' Sends the reason as an O line, clears the user list, and sets the orderly-close flag before
    ''' Dispose so the read loop's exception is treated as expected.
    ''' </summary>
    Public Sub Desconnecta(motiu As String)
        Say("O " & motiu)
        TaulaUsuaris.Clear()
        sw_tancar_ordenat = True
        clientTcp.Dispose()


    End Sub

    ''' <summary>
    ''' The loop has no exit of its own. It stops only when WriteLine throws, and that exception
    ''' goes into the returned task, which Connecta does not await.
    ''' </summary>
    Public Async Function Ping() As Task

        Do While True
            writer.WriteLine("PING")
            Await Task.Delay(20000)
        Loop

    End Function

#End Region


#Region "Protocol"

    ''' <summary>
    ''' Handles one server line. It splits on space, colon and semicolon, so "PI 12:0:5:7:9" gives
    ''' arg = {"PI","12","0","5","7","9"}. Messages that carry free text are split again on spaces
    ''' only, with a count limit, so the text keeps its spaces.
    ''' </summary>
    Public Sub Processar(protocol As String)
        ' Indexed by the game type flag: 0 is Lliure and 1 is Obligada.
        Dim Tipus() As String = {"Lliure", "Obligada"}
        Dim arg = protocol.Split(" :;".ToCharArray)

        Select Case arg(0)

            ' Echoes the server's keep-alive.
            Case "PING"
                Say("PING")
            Case "PWD"
                ' If the argument count matches neither form, this error text is sent back after
                ' the PWD prefix.
                Dim txt As String = "PWD Error de sintaxi " & arg.Length
                ' Challenge form: the reply is MD5 of the stored password hash, the server nonce
                ' and the connected IP concatenated. Both ends must therefore see the same IP
                ' string.
                If arg.Length = 2 Then
                    txt = getMd5Hash(pwd & arg(1) & ipReal)
                ElseIf arg.Length = 5 Then
                    Dim sortidaArgon2id As String = CalcularArgon2id(InputBox("Alta d'usuari, cal validar clau de pas del FORUMSi et plau, introdueix la CLAU DE PAS DEL FORUM.", "", ""), CStr(arg(4)), arg(1), arg(2), arg(3))
                    txt = $"{sortidaArgon2id} {pwd}"
                End If
                Say($"PWD {txt}")

            Case "OK"
                Form1.Text = myUser
                ' Our numeric id. PI, C_PARELLA and C_Convit compare server fields against it to
                ' recognise this user.
                myuserID = arg(1)
                sw_partida_activa = False

                ' Runs only when no Usuari line was read at startup. It appends the typed user and
                ' password hash, plus a token made from three 4-character slices of the
                ' 32-character machine hash, so the next GetUsuari finds them.
                If Not sw_usuari Then
                    Dim Token As String = ""
                    Token = t_guid.Substring(3, 4) & "-" & t_guid.Substring(9, 4) & "-" & t_guid.Substring(15, 4)

                    Try
                        Using sw As New StreamWriter("ButiNOU.cfg", True, System.Text.Encoding.GetEncoding(1252))
                            sw.WriteLine($"Usuari={myUser}:{pwd}")
                            sw.WriteLine($"llicencia={Token}")
                        End Using
                    Catch ex As Exception
                        MsgBox(ex.ToString,, Nothing)
                    End Try

                End If
            Case "NO_OK"
                ' Split again on spaces with a limit of 2, so the whole rejection reason stays in
                ' arg(1).
                arg = protocol.Split({" "c}, 2)
                Parla(0, "Usuari incorrecte: " & arg(1), Color.DarkRed)
                ' The streams are closed here, but the read loop still exits cleanly: its Do Until
                ' test sees the NO_OK prefix before it tries another read.
                writer.Close()
                reader.Close()
                clientTcp.Close()
                Form1.Button1.Text = "Connecta"
                Form1.ParlarGeneral.Visible = False

            Case "O"    '###Usuari OFFLINE###
                ' Rows.Find is given the id string, and the DataTable converts it to the Integer
                ' key.
                Dim dr = TaulaUsuaris.Rows.Find(arg(1))
                If dr IsNot Nothing Then
                    dr.Delete()
                End If
                ' esborrem l'usuari de Taula_Campi
                If sw_campi_actiu = False Then
                    For Each drc As DataRow In TaulaCampionats.Rows
                        If drc("Jg0").ToString = arg(1) Or drc("Jg1").ToString = arg(1) Then
                            drc.Delete()
                            Exit For
                        End If
                    Next
                End If

            ' arg(1) is the id, arg(2) the name and arg(3) the ELO. A user already known keeps the
            ' stored name and only has ELO, colour and state refreshed.
            Case "I"    '###Usuari ONLINE###
                Dim u = New User With {
                    .Id = arg(1),
                    .Name = arg(2),
                    .Elo = CDbl(arg(3)),
                    .color = Color.White,
                    .estat = 0
                }
                If Not Dic_User.TryAdd(CInt(arg(1)), u) Then
                    Dic_User(u.Id).Elo = u.Elo
                    Dic_User(u.Id).color = u.color
                    Dic_User(u.Id).estat = u.estat
                End If
                ' An existing row is reset to free with no pending invitations, which puts it back
                ' in the UsuarisLliures view.
                Dim dr = TaulaUsuaris.Rows.Find(arg(1))
                If dr Is Nothing Then
                    TaulaUsuaris.Rows.Add(u.Id, u.Name, u.Elo, u.color, u.estat, 0, 0)
                Else
                    dr("Elo") = u.Elo
                    dr("Color") = u.color
                    dr("Estat") = 0
                    dr("MhaInvitat") = 0
                    dr("C_estat") = 0
                End If

            Case "X"    ' Xat general
                ' arg(1) is the sender id, shown as "___" when it is not in Dic_User.
                arg = protocol.Split({" "c}, 3)
                Parla(0, $"[{Date.Now.ToString("HH:mm:ss")}] <{GetNom(arg(1))}> {arg(2)}")
            Case "XS"   ' Missatge del servidor
                arg = protocol.Split({" "c}, 2)
                ParlaServer(0, arg(1))
            Case "XP"   ' ID_Partida
                arg = protocol.Split({" "c}, 3)
                Try
                    ' GetNom takes an Integer, so a sender field that is not numeric throws the
                    ' conversion error. The Catch then shows the message with a placeholder name.
                    Parla(1, "<" & GetNom(arg(1)) & "> " & arg(2))
                Catch ex As Exception
                    Parla(1, "<_____> " & arg(2))
                End Try

            Case "XPS"   ' Xat de les partides
                ' Re-entry notice: in the full split, arg(1) is the player name and arg(7) is the
                ' absolute seat. The name replaces only the "------" placeholder that REC_INFO
                ' puts on empty seats.
                If protocol.Contains(" ha re-entrat a la partida. ") Then
                    Dim Pos As Integer = arg(7)
                    ' Canviem el nom del jugador de la posició Pos al meu Tauler
                    If Noms((Pos - on_soc + 4) Mod 4).Text = "------" Then
                        Noms((Pos - on_soc + 4) Mod 4).Text = arg(1)
                    End If

                    ' The last character is dropped before the text is shown.
                    protocol = protocol.Substring(0, protocol.Length - 1)
                End If
                arg = protocol.Split({" "c}, 2)
                ParlaServer(1, arg(1))

            ' Reply to our own CrearPartida: arg(1) is the new id, arg(2) the type and arg(3) the
            ' minimum. Seats 1 to 3 accept drops so users can be dragged in. The closing PI joins
            ' this client to the game.
            Case "PC"   ' Partida creada. $"PC ID_PARTIDA:obligada/lliure:min_elo:max_elo"
                Partida.Show()
                Dim i As Integer = 1
                Do While i < 4
                    Noms(i).Enabled = True
                    Noms(i).AllowDrop = True
                    i = i + 1
                Loop
                IdPartida = arg(1)

                Dim row As DataRow = TaulaPartides.Rows.Find(IdPartida)
                If row IsNot Nothing Then
                    Parla(0, "Error partida ja existent: " & protocol)
                    Return
                End If

                TaulaPartides.Rows.Add(IdPartida, arg(2), DBNull.Value, arg(3), Color.White)
                Say("PI " & arg(1))

            ' arg(1) is the id, arg(2) the type, arg(3) the minimum and arg(5) to arg(8) the seat
            ' ids used for the player summary. A row for our own game is not treated as a
            ' duplicate.
            Case "PP"   ' PP ID_PARTIDA:tipus(1/0=obligada/lliure):min_elo:max_elo:"
                Dim PartidaId As Integer = arg(1)
                Dim row As DataRow = TaulaPartides.Rows.Find(PartidaId)
                If row Is Nothing Then
                    TaulaPartides.Rows.Add(PartidaId, arg(2), StringJugadors(arg, 5), arg(3), Color.White)
                Else
                    If IdPartida <> PartidaId Then
                        Parla(0, "Error partida ja existent: " & protocol)
                    End If
                End If

                ' Reached only when we already sit in a different game. The row is still added,
                ' but the return ends handling here.
                If IdPartida >= 0 And IdPartida <> PartidaId Then
                    Parla(0, "Jo ja sóc a la partida " & IdPartida)
                    Return
                End If

            Case "PX"   ' PX ID_PARTIDA:jugador_abandonat / Partida abandonada pel jugador.
                ' arg(2) is the id of the player who left, and it must be present in Dic_User.
                ParlaServer(1, Dic_User(CInt(arg(2))).Name & " ha abandonat la partida. Espereu uns moments, tot abandonament serà penalitzat.")

            ' arg(2) to arg(5) are the player ids in absolute seats 0 to 3, and a value not
            ' greater than 0 is an empty seat. The game row is refreshed even when this client is
            ' not one of the players.
            Case "PI"   ' PI ID_PARTIDA:ELO:Jug1:Jug2:Jug3:Jug4
                Dim posJugador As Integer = -1
                Dim partidaId As Integer = arg(1)
                Dim row As DataRow = TaulaPartides.Rows.Find(partidaId)
                If row Is Nothing Then
                    Parla(1, "PI sense PP previ ... estic convidat")
                Else
                    row.Item("Jugadors") = StringJugadors(arg, 2)
                    row.Item("ELO") = Color.White
                End If

                For i As Integer = 2 To 5
                    ' A string field is compared with an Integer id, so this relies on late-bound
                    ' numeric comparison.
                    If arg(i) = myuserID Then
                        posJugador = i - 2 'VAR ID = arg(n + 2), quan arg(n + 2) = myID
                        Exit For
                    End If
                Next
                ' Not seated in this game: only the listing was updated.
                If posJugador < 0 Then Return

                ' Absolute seat 0 is the owner and gets the publish, invite, robot and start
                ' controls.
                sw_propietari = (posJugador = 0)

                ' Owner controls and score lists are reset only between deals, so a PI during a
                ' deal leaves the running scores alone.
                If Not sw_partida_activa Then
                    Partida.Publica.Visible = sw_propietari     ' pintarem nostro publicar o despublicar
                    Partida.GridUsers.Visible = sw_propietari   ' pintarem nostro publicar o despublicar

                    Last.Nos.Items.Clear()
                    Last.Nos.Items.Add("Nos")
                    Last.Ells.Items.Clear()
                    Last.Ells.Items.Add("Ells")
                End If

                IdPartida = partidaId
                ' With no listing row, the game is treated as not obligatory.
                sw_obligada = row IsNot Nothing AndAlso row.Item("tipus_p") = "1"
                on_soc = posJugador
                Partida.Text = myUser & ":Partida" & arg(1) & " " & If(row Is Nothing, "", Tipus(row.Item("tipus_p"))) & " " & sw_propietari.ToString

                ' Activem els noms dels jugadors que ja hi son a la partida
                Partida.Show()
                Dim seient As Integer = 0
                Dim ocupats As Integer = 0
                Dim comptador As Integer = 0
                ' Maps each relative seat to an absolute seat. For example, with on_soc = 2,
                ' relative seats 0, 1, 2 and 3 read arg(4), arg(5), arg(2) and arg(3).
                Do While comptador < 4
                    seient = (comptador + on_soc) Mod 4
                    If arg(seient + 2) > 0 Then
                        Noms(comptador).Text = Dic_User(arg(seient + 2)).Name    '  arg comença desde el 2 amb els jugadors. Per això posem seient + 2
                        ocupats += 1
                    Else
                        Noms(comptador).Text = ""
                    End If
                    comptador += 1
                Loop

                ' During a deal, PI only refreshes the names.
                If sw_partida_activa Then Return

                ' The robot button appears while seats are free, and the start button only when
                ' all four are taken.
                Partida.AfegirRobot.Visible = sw_propietari AndAlso ocupats < 4         ' hi posem el botons esborrar?
                Partida.Iniciar.Visible = sw_propietari AndAlso ocupats = 4          'Mostrem el botó iniciar.



            Case "FORA"   ' Expulsión de la partida
                IdPartida = -1
                Partida.Close()
                ParlaServer(0, "T'han fet fora de la partida.")

            Case "PD"   'PD ID_PARTIDA:ELO:jug1:jug2:jug3:jug4
                Dim partidaId As Integer = arg(1)
                ' Our own game is never removed from the listing by PD.
                If IdPartida = partidaId Then Return
                Dim row As DataRow = TaulaPartides.Rows.Find(partidaId)
                If row Is Nothing Then Return

                row.Delete()

            Case "PLENA"   'PLENA ID_PARTIDA:
                Parla(0, "Partida plena " & arg(1))
                Form1.Crear.Visible = True
                IdPartida = -1

            ' The user is free again: white and Estat 0, so the row is back in UsuarisLliures.
            Case "E"

                Dim u As User
                If Dic_User.TryGetValue(CInt(arg(1)), u) Then
                    u.color = Color.White
                    u.estat = 0
                End If

                Dim r = TaulaUsuaris.Rows.Find(arg(1))
                If r Is Nothing Then Return
                r("Color") = Color.White
                r("Estat") = 0

            ' The user is busy: green and Estat 1, so the row drops out of UsuarisLliures.
            Case "S"  'Sortir
                Dim u As User
                If Dic_User.TryGetValue(CInt(arg(1)), u) Then
                    u.color = Color.PaleGreen    ' 0-Blanc=No connectat, 1-verd=Connectat, 2=groc=desconectat
                    u.estat = 1
                End If
                Dim r = TaulaUsuaris.Rows.Find(arg(1))
                If r Is Nothing Then Return
                r("Color") = Color.PaleGreen
                r("Estat") = 1

            Case "USERS"
                ' Indexed by the state field: 0 white, 1 green, 2 pale goldenrod.
                Dim Col_User() As Color = {Color.White, Color.PaleGreen, Color.PaleGoldenrod}

                ' arg(1) = "0" marks the first page, and both stores are cleared. Later pages
                ' append, and Dic_User.Add throws if an id appears twice.
                If arg(1) = "0" Then
                    TaulaUsuaris.Clear()
                    Dic_User.Clear()
                End If


                Dim fin = arg.Length - 1
                ' Groups of four: id, name, state and ELO. For example, "USERS 0 7:nom:1:1500"
                ' stores id 7 as green with state 1 and adds a row.
                For i = 2 To fin Step 4
                    Dim u As New User
                    u.Id = arg(i)
                    u.Name = arg(i + 1)
                    u.estat = arg(i + 2)
                    u.color = Col_User(arg(i + 2))
                    u.Elo = CDbl(arg(i + 3))

                    Dic_User.Add(CInt(arg(i)), u)
                    ' This is a string comparison, so only states "0" and "1" get a grid row.
                    ' State 2 users are kept in Dic_User only, so their names still resolve.
                    If arg(i + 2) < "2" Then
                        TaulaUsuaris.Rows.Add(u.Id, u.Name, u.Elo, u.color, u.estat, 0, 0)
                    End If
                Next

                SetGridUsers()


            Case "PARTIDES"    'PARTIDES ID:TIPUS:DADES:RONDA:ID:TIPUS...
                ' A first page clears the listing. Each game then takes six fields: id, type and
                ' four seat ids. The minimum column is always filled with 5000.
                If arg(1) = "0" Then TaulaPartides.Clear()
                Dim fin As Integer = arg.Length - 1
                For i As Integer = 2 To fin Step 6

                    TaulaPartides.Rows.Add(CInt(arg(i)), arg(i + 1), StringJugadors(arg, i + 2), 5000, Color.White)
                Next

            Case "CONVIT"
                ' Invitations are recorded only when no game is joined. arg(1) is the id, arg(2)
                ' the type, arg(3) the minimum and arg(4) to arg(7) the seats. The seat 0 player
                ' is announced as the inviter.
                If IdPartida < 1 Then
                    Dim dr As DataRow = TaulaPartides.Rows.Find(CInt(arg(1)))
                    If dr Is Nothing Then
                        dr = TaulaPartides.Rows.Add(CInt(arg(1)), arg(2), StringJugadors(arg, 4), arg(3), Color.PaleVioletRed)
                    End If
                    dr("ELO") = Color.PaleVioletRed
                End If
                ParlaServer(0, GetNom(arg(4)) & " t'ha convidat a una partida (color violeta),")

            ' State restore after re-entering a game. arg(3) to arg(8) are the trump and doubling
            ' state, arg(11) is our seat, and arg(12) to arg(15) are the player ids by absolute
            ' seat, with -1 for an empty seat. arg(9) and arg(10) are not read.
            Case "REC_INFO"     'REC_INFO verificació de visió de les cartes.

                Partida.Show()      ' torna a carregar si cal la partida.
                Partida.AfegirRobot.Visible = False         ' hi posem el botons esborrar?
                Partida.Publica.Visible = False       ' hi posem el botons esborrar?
                Partida.GridUsers.Visible = False

                ' agafem el número de la partida 
                IdPartida = arg(1)

                sw_obligada = (arg(2) = "1")

                trumfador = CInt(arg(3))
                directe = (arg(4) = "1")
                palTrumfo = CInt(arg(5))
                contrador = CInt(arg(6))
                recontrador = CInt(arg(7))
                santador = CInt(arg(8))
                on_soc = CInt(arg(11))
                sw_partida_activa = True
                ' Pintem els noms dels jugadors a les seves posicions.
                Dim qui As Integer = 12
                Do While qui <= 15

                    ' Empty seats get "------", the placeholder that the XPS re-entry notice later
                    ' replaces with a name.
                    If arg(qui) = -1 Then
                        Noms((qui - 12 - on_soc + 4) Mod 4).Text = "------"
                    Else
                        Noms((qui - 12 - on_soc + 4) Mod 4).Text = Dic_User(CInt(arg(qui))).Name
                    End If
                    qui += 1
                Loop
                Partida.Text = myUser & " " & Tipus(arg(2))

            Case "REC_CARTES"
                ' arg(1) is the card count n, and the keys are arg(2) to arg(n+1). They are
                ' appended to hand, which is not cleared first.
                Dim fin As Integer = CInt(arg(1)) + 1
                Dim i As Integer = 2
                Do While i <= fin
                    hand.Add(Baralla(CInt(arg(i))))
                    i += 1
                Loop
                Pinta()

            Case "REC_BASA"
                ' arg(1) is the absolute seat of the first card, and each following card belongs
                ' to the next seat. For example, with arg(1) = 3 and on_soc = 1, arg(2) goes to
                ' relative seat 2 and arg(3) to relative seat 3.
                Dim fin As Integer = arg.Length - 1
                For i As Integer = 2 To fin
                    Juga_Pic(arg(i), ((CDbl(arg(1)) + i - 2 - on_soc + 4) Mod 4))
                Next

            ' arg(2) is the trump chooser and arg(3) to arg(14) are the twelve card keys of the
            ' new hand. The last-trick images, the stored tricks and all twelve trump markers are
            ' cleared for the new deal.
            Case "CARTES" ' CARTES id_jugador:tipus_repartiment(0=màquina, 1-n i espectativa, n=pals):carta_trumfo(if n=pals):jugador_trumfar:  /*Inici del torn*/
                If hand.Count <> 0 Then
                    Parla(1, "Òndia encara tinc cartes!")
                End If

                sw_partida_activa = True
                Dim i As Integer = 3
                Do While i <= 14
                    hand.Add(Baralla(CInt(arg(i))))
                    i = i + 1
                Loop

                For j As Integer = 0 To 3
                    LastPic(j).Image = Nothing
                    For k As Integer = 0 To 2
                        lastBasa(k, j) = Nothing
                    Next
                Next

                For j As Integer = 0 To 11
                    TrumfoPic(j).Image = Nothing
                Next

                Pinta()
                trumfador = CInt(arg(2))

            Case "TRUMFAR" 'TRUMFAR Protocol enviat per informar a un jugador que ha pogut trumfar
                ' A manual seat gets the trump dialog centred on the table. arg(1) = 1 shows one
                ' extra choice. The automatic seat picks with rnd.Next(0, 5 + arg(1)), which is 0
                ' to 4, or 0 to 5 when arg(1) is 1.
                If Not un_de_sol OrElse on_soc = 0 Then
                    Trumfar.CardPicture5.Visible = (CDbl(arg(1)) = 1)
                    Trumfar.Top = Partida.Tapete.Top + (Partida.Tapete.Height - Trumfar.Height) / 2
                    Trumfar.Left = Partida.Tapete.Left + (Partida.Tapete.Width - Trumfar.Width) / 2
                    Trumfar.Show()

                Else
                    Say("TRUMFO " & IdPartida & ":" & on_soc & ":" & rnd.Next(0, 5 + CDbl(arg(1))))

                End If

            Case "TRUMFO" 'Protocol enviat per informar als jugadors de qui ha trumfat. 

                ' arg(2) is the chooser, arg(3) the suit index and arg(4) = "1" for a direct
                ' choice. Only markers 0 to 7 are cleared here.
                trumfador = CInt(arg(2))
                palTrumfo = CInt(arg(3))
                For i As Integer = 0 To 7
                    TrumfoPic(i).Image = Nothing
                Next

                directe = (arg(4) = "1")

                TrumfoPic((trumfador - on_soc + 4) Mod 4).Image = BarallaPic(48 + palTrumfo).Image

                If Not directe Then
                    ' Mod binds tighter than +, so this is 4 plus the relative seat: the delegated
                    ' mark goes in the second band.
                    TrumfoPic(4 + (trumfador - on_soc + 4) Mod 4).Image = BarallaPic(53).Image

                End If

                ' The next trick starts empty.
                basa_ple = -1

            Case "DOBLAR" 'DOBLAR ID_PARTIDA:obligat(1/0)
                ' The prompt names the chooser, whether the choice was direct or delegated, and
                ' the suit.
                Dim prg As String = Noms((trumfador - on_soc + 4) Mod 4).Text
                If directe Then
                    prg = $"{prg} directe: "
                Else
                    prg = $"{prg} delegat: "
                End If
                prg = prg & pals(palTrumfo) & vbCrLf
                ' arg(2) is the doubling stage. Stages 1 and 2 carry the absolute seats of the
                ' contra player in arg(3) and the recontra player in arg(4); here they are stored
                ' as relative seats so they can index Noms.
                Select Case arg(2)
                    Case "0"
                        prg = $"{prg}Contres?"

                    Case "1"
                        contrador = ((arg(3)) - on_soc + 4) Mod 4
                        prg = $"{prg}{Noms(contrador).Text} ha contrat.{vbCrLf}Recontres?"

                    Case "2"
                        contrador = ((arg(3)) - on_soc + 4) Mod 4
                        recontrador = ((arg(4)) - on_soc + 4) Mod 4
                        prg = $"{prg}{Noms(contrador).Text} ha contrat.{vbCrLf}{Noms(recontrador).Text} ha recontrat.{vbCrLf}Fas Sant Vicenç?"

                End Select
                ' Answer DOBLO id:stage:seat:1 for yes or 0 for no. The stage is echoed unchanged.
                If MsgBox(prg, MsgBoxStyle.YesNo, $"{Noms(0).Text}. Dobles.") = MsgBoxResult.Yes Then
                    Say("DOBLO " & IdPartida & ":" & arg(2) & ":" & on_soc & ":1")
                Else
                    Say("DOBLO " & IdPartida & ":" & arg(2) & ":" & on_soc & ":0")
                End If

            Case "INFO_DOBLES" 'INFO_DOBLES obligat(1/0):jugador_contrador:juadpr_recontrador:jugador_santador
                ' arg(2) to arg(4) are stored as absolute seats here, and negative means no
                ' double. Each present double puts image 52+f at its relative seat, in band 0 for
                ' contra, 4 for Sant Vicenç and 8 for recontra.
                contrador = arg(2)
                recontrador = arg(3)
                santador = arg(4)
                Dim x As Integer

                For f As Integer = 2 To 4

                    If arg(f) >= 0 Then
                        x = ((arg(f)) - on_soc + 4) Mod 4

                        If f = 3 Then x += 8
                        If f = 4 Then x += 4
                        TrumfoPic(x).Image = BarallaPic(52 + f).Image
                    End If
                Next

                ' Opening lead: the seat after the chooser when the choice was direct, otherwise
                ' the seat before it. With trumfador = 1 that is seat 2 or seat 0. A lead is
                ' always free, so every card is valid.
                If (directe AndAlso on_soc = (trumfador + 1) Mod 4) OrElse
                        (Not directe AndAlso on_soc = (trumfador + 3) Mod 4) Then
                    valides = Enumerable.ToArray(Enumerable.Range(0, hand.Count))

                    If Not un_de_sol OrElse on_soc = 0 Then
                        Activar()
                    Else
                        Jugar(rnd.Next(0, hand.Count))
                    End If
                End If

            ' arg(2) is the seat that just played, and arg(3) onward are the trick's cards in play
            ' order, the last being the newest.
            Case "BASA"
                Dim jugador As Integer = arg(2)
                Juga_Pic(arg(arg.Length - 1), (jugador - on_soc + 4) Mod 4)
                Dim la_carta As Carta = Nothing
                ' Our own card leaves the hand only when the server echoes it, not when Jugar
                ' sends it.
                If on_soc = jugador Then
                    la_carta = hand.FirstOrDefault(Function(c) c.KeyCarta = CDbl(arg(arg.Length - 1)))

                    If la_carta IsNot Nothing Then
                        hand.Remove(la_carta)
                    End If
                    Pinta()

                ElseIf arg.Length < 7 AndAlso on_soc = (jugador + 1) Mod 4 Then                        'Tanquem si jo sóc el jugador propietari d'aquesta basa.

                    Dim cartesBasa As New List(Of Carta)
                    basa_ple = arg.Length - 4
                    For i As Integer = 0 To basa_ple                     'arg = "BASA", id_partida, jugador, carta1, carta2...
                        basa(i) = Baralla(arg(i + 3))
                        cartesBasa.Add(Baralla(arg(i + 3)))
                    Next

                    ' The current winner and the trump suit decide which hand indexes
                    ' CartesValides allows for our reply.
                    Dim Guanya As Integer = Joc.Regles.Guanya(cartesBasa, palTrumfo)
                    valides = Joc.Regles.CartesValides(hand, cartesBasa, Guanya, palTrumfo, sw_obligada)

                    If Not un_de_sol OrElse on_soc = 0 Then
                        Activar()

                    Else
                        'Efectuem estratègia d'un jugador de pas de merda.
                        Dim RndValide As Integer = rnd.Next(0, valides.Count)
                        Jugar(valides(RndValide))

                    End If
                End If

                ' Seven fields means all four cards are down. A manual seat flags the table so the
                ' user can collect, and an automatic seat collects at once.
                If arg.Length = 7 Then    '##### Ens reben la recepció de les cartes per part del primer jugador.
                    If un_de_sol = False OrElse on_soc = 0 Then
                        sw_tapete = True
                    Else
                        Recollir()
                    End If
                End If

            Case "RECULL"
                ' arg(2) is the seat that collected, and only that client files the trick. arg(3)
                ' is the winner: with on_soc = 1 and winner 3, (3 - 1 + 4) Mod 2 = 0 files it as
                ' ours.
                If CDbl(arg(2)) <> on_soc Then Return
                Dim J As Integer = 0
                Do While J <= 3
                    lastBasa(((CDbl(arg(3))) - on_soc + 4) Mod 2, J) = lastBasa(2, J)
                    J += 1
                Loop

            Case "JUGAR" 'JUGAR id_jugador_torn:
                ' arg(1) is the seat to lead. Only that client acts, with an empty trick and every
                ' card valid.
                If CDbl(arg(1)) <> on_soc Then Return
                basa_ple = -1
                valides = Enumerable.ToArray(Enumerable.Range(0, hand.Count))

                If Not un_de_sol OrElse on_soc = 0 Then
                    Activar()
                Else
                    Jugar(rnd.Next(0, hand.Count))
                End If
            Case "FIDAT"  'FIDAT  ID_PARTIDA:result_j0:result_j1:result_j2:result_j3
                ' Result tag: B when trump index is 4, D when the choice was delegated, and then
                ' the strongest double only: x8, x4 or x2.
                Dim mod_guanyar As String = ""
                If palTrumfo = 4 Then mod_guanyar = "B"
                If directe = False Then mod_guanyar &= "D"
                If santador >= 0 Then
                    mod_guanyar &= "x8"
                ElseIf recontrador >= 0 Then
                    mod_guanyar &= "x4"
                ElseIf contrador >= 0 Then
                    mod_guanyar &= "x2"
                End If
                Dim resultat As Double

                ' Even seats win when arg(2) > arg(3), odd seats when it is smaller. Both branches
                ' show |arg(2) - 36|, so 50 shows as 14. The running total comes from arg(4) for
                ' even seats or arg(5) for odd seats.
                If (on_soc Mod 2 = 0) = (CInt(arg(2)) > CInt(arg(3))) Then
                    'Guanyem en aquests ianets, els segon i tercer parámetre.
                    resultat = Math.Abs((CDbl(arg(2)) - 36))
                    Last.Nos.Items.Add(resultat.ToString.PadLeft(4) & "-" & arg(4 + on_soc Mod 2).ToString)
                    Last.Ells.Items.Add(mod_guanyar.PadLeft(6))
                Else
                    resultat = Math.Abs((CDbl(arg(2)) - 36))
                    Last.Ells.Items.Add(resultat.ToString.PadLeft(2) & "-" & arg(5 - on_soc Mod 2).ToString)
                    Last.Nos.Items.Add(mod_guanyar)
                End If

                ' Keep both score lists scrolled to the newest line.
                Last.Nos.TopIndex = Last.Nos.Items.Count - 1
                Last.Ells.TopIndex = Last.Ells.Items.Count - 1

            Case "FIPART"

                ' arg(2) = 2 is a draw and 3 an abandoned game. Any other value is compared by
                ' parity with our seat to decide the winning side.
                Select Case arg(2)
                    Case "2"
                        Parla(1, "Empat! ")
                    Case "3"
                        Parla(1, "Partida abandonada")
                    Case Else
                        If (arg(2) Mod 2) = (on_soc Mod 2) Then
                            Parla(1, ":) Hem guanyat!")
                        Else
                            Parla(1, ":( Hem perdut")
                        End If
                End Select
                sw_partida_activa = False
                ' Only the owner gets the publish, start and invite controls back for the next
                ' game.
                If Not sw_propietari Then Return

                Partida.Publica.Checked = False
                Partida.Publica.Visible = True
                Partida.Iniciar.Visible = True
                Partida.GridUsers.Visible = True

            Case "C_INICI"
                'C_INICI tipo:vueltas:dies
                Form1.Campionat.Visible = True
                TaulaCampionats.Clear()

                ' arg(1) indexes Tipus, arg(2) is the number of rounds and arg(3) the days.
                Form1.C_desc.Text = Tipus(CInt(arg(1))) & " " & arg(2) & " rondes de " & arg(3) & " dats."

            Case "C_FI"

                sw_campi_actiu = False
                Form1.C_desc.Text = "No hi ha campionat actiu."

            Case "C_CONVIT"
                Dim dr As DataRow = TaulaUsuaris.Rows.Find(arg(1))
                If dr Is Nothing Then Return

                ' Flags the inviter's row as having asked us to pair.
                dr("MhaInvitat") = 1
                Form1.GridUsers.Refresh()
                ParlaServer(0, "Et demanen fer parella. (Color violeta)")

            Case "PARELLES"
                ' Groups of three: pair id and two player ids. Pairs start at 10000 so they sort
                ' above the round rows. Both players get C_Estat 1, which removes them from the
                ' pairing view that SetGridCampi builds.
                If (arg(1) = "0") Then TaulaCampionats.Clear()
                Dim i As Integer
                Dim fin = arg.Length - 1
                For i = 2 To fin Step 3
                    TaulaCampionats.Rows.Add(arg(i), 10000, Dic_User(arg(i + 1)).Name & "-" & Dic_User(arg(i + 2)).Name, 0, 0, 0, 0, 0, 0, 0, arg(i + 1), arg(i + 2))
                    For f As Integer = i + 1 To i + 2
                        Dim r = TaulaUsuaris.Rows.Find(arg(f))
                        If r IsNot Nothing Then
                            r("C_Estat") = 1         ' i li canviem "No estora obligat a jugar"
                            r("MhaInvitat") = 0
                        End If
                    Next
                Next

            Case "C_PARELLA"

                For nou As Integer = 2 To 3
                    Dim r = TaulaUsuaris.Rows.Find(arg(nou))
                    If r IsNot Nothing Then
                        r("C_Estat") = 1         ' i li canviem "No estora obligat a jugar"
                        r("MhaInvitat") = 0
                    End If
                Next

                ' Announced only when this user is one of the two players.
                If arg(2) = myuserID OrElse arg(3) = myuserID Then
                    Parla(0, Dic_User(arg(2)).Name & " i " & Dic_User(arg(3)).Name & " apuntats al campionat.")
                End If


                TaulaCampionats.Rows.Add(arg(1), 10000, Dic_User(arg(2)).Name & " - " & Dic_User(arg(3)).Name, 0, 0, 0, 0, 0, 0, 0, arg(2), arg(3))

            ' arg(1) is the match id, which also serves as its sort value, arg(2) and arg(3) are
            ' the scores and arg(4) and arg(5) the pair ids. For example, 5-3 gives pair 0 +1
            ' point, GoalAv +2 and Fav +5, and pair 1 GoalAv -2 and Fav +3. A tie gives 0.5 to
            ' each.
            Case "C_FIPART"

                Dim row0 As DataRow = TaulaCampionats.Rows.Find(CInt(arg(4)))
                Dim row1 As DataRow = TaulaCampionats.Rows.Find(CInt(arg(5)))
                TaulaCampionats.Rows.Add(arg(1), arg(1), row0("Parella") & Environment.NewLine & "     " & row1("Parella"), 0, 0, 0, DBNull.Value, arg(2), arg(3), DBNull.Value, DBNull.Value)

                If CInt(arg(2)) > CInt(arg(3)) Then
                    row0("PuntsDESC") += 1
                    row0("Punts") += 1

                ElseIf CInt(arg(2)) < CInt(arg(3)) Then
                    row1("PuntsDESC") += 1
                    row1("Punts") += 1

                Else
                    row0("PuntsDESC") += 0.5
                    row0("Punts") += 0.5
                    row1("PuntsDESC") += 0.5
                    row1("Punts") += 0.5

                End If

                row0("GoalAv") += (arg(2) - arg(3))
                row0("P_Favor") += arg(2)
                row1("GoalAv") += (arg(3) - arg(2))
                row1("P_Favor") += arg(3)

                Partida.Publica.Visible = False
                Partida.Iniciar.Visible = False
                Partida.GridUsers.Visible = False
                Partida.Iniciar.Visible = False

            Case "TANCAR"

                sw_partida_activa = False
                Partida.Close()
                ParlaServer(0, "La partida s'ha cancel·lat perquè un jugador és en campionat.")

            Case "C_RONDA"
                sw_campi_actiu = True
                ' Round header row. Round 3 gets id and sort value 399, so it sorts below the
                ' pairs.
                TaulaCampionats.Rows.Add(CDbl(arg(1)) * 100 + 99, CDbl(arg(1)) * 100 + 99, Environment.NewLine & "--- Ronda " & arg(1) & " ---")

            Case "NOU_ELO"

                ' Id and ELO pairs. The grid row is optional, but the id must be present in
                ' Dic_User.
                For j As Integer = 1 To arg.Length - 1 Step 2
                    Dim r = TaulaUsuaris.Rows.Find(arg(j))
                    If r IsNot Nothing Then r("ELO") = arg(j + 1)
                    Dic_User(arg(j)).Elo = arg(j + 1)
                Next

            Case "RENUNCI"
                ' arg(4) is the verdict and arg(2) the accused absolute seat. A verified revoke
                ' also empties our hand.
                Select Case arg(4)
                    Case "0"
                        ParlaServer(1, "Renunci no acceptat. Potser t'has confós?")
                    Case "1"
                        ParlaServer(1, "Renunci acceptat.")
                    Case "2"
                        ParlaServer(1, "Renunci denunciat i verificat de " & Noms((arg(2) - on_soc + 4) Mod 4).Text)
                        hand.Clear()
                End Select

            Case "ROBOT" ' ID:Nom. Alta d'un nou robot

                ' Robots go only into Dic_User, so seat names resolve, and never into the user
                ' grid. A known id is left unchanged.
                Dim u = New User With {
                    .Id = arg(1),
                    .Name = arg(2),
                    .Elo = 0
                }
                Dic_User.TryAdd(CInt(arg(1)), u)

            Case Else
                Parla(0, "Protocol desconegut " & protocol)
        End Select
    End Sub

    Public Sub iniciarP()
        ' The embedded vbCrLf makes this one write two server lines: unpublish the game, then
        ' deal.
        Say("PD " & IdPartida & vbCrLf & "REPARTEIX " & IdPartida & ":" & 1)
        Last.Nos.Items.Clear()
        Last.Nos.Items.Add("Nos")
        Last.Ells.Items.Clear()
        Last.Ells.Items.Add("Ells")
    End Sub

#End Region

    ''' <summary>
    ''' Reads the optional config before falling back to prompts. The alternative file wins when it
    ''' exists, and any read error is swallowed so the prompts take over.
    ''' </summary>
    Public Sub GetUsuari()
        un_de_sol = False

        port = 5000
        myUser = "****"
        sw_usuari = False

        Try
            Dim fitxer As String = "ButiNOU.cfg"
            If File.Exists("IxtaLor.cfg") Then fitxer = "IxtaLor.cfg"

            Using sr = New StreamReader(fitxer, Text.Encoding.GetEncoding(1252))

                Do While Not sr.EndOfStream
                    ' Splitting on space, '=' and ':' turns "Usuari=nom:hash" into name and stored
                    ' hash, and "Servidor=host" into the host.
                    Dim camp = sr.ReadLine.Split(" =:".ToArray)
                    Select Case camp(0).ToUpper
                        Case "SERVIDOR"
                            url = camp(1)
                        Case "USUARI"
                            myUser = camp(1)
                            pwd = camp(2)
                            sw_usuari = True
                        Case "UN_DE_SOL"
                            un_de_sol = (camp(1).ToUpper = "TRUE")
                    End Select
                Loop

            End Using
        Catch ex As Exception
        End Try

        If myUser = "****" Then
            myUser = InputBox("Nom d'usuari: ")
            If myUser = "@local" Then
                url = "127.0.0.1"
                myUser = InputBox("Nom d'usuari LOCAL: ")
                If myUser = "" Then myUser = "Tordalix" & rnd.Next(0, 106)
            End If
            pwd = InputBox("Clau de pas: ")
            ' Only the hex hash is kept, matching what OK writes to the config and what the PWD
            ' challenge hashes again.
            pwd = getMd5Hash(pwd)
        End If

    End Sub

    ''' <summary>
    ''' Returns 32 lowercase hex characters. Encoding.Default is the ANSI code page on .NET
    ''' Framework and UTF-8 on .NET Core, which changes the hash of non-ASCII input.
    ''' </summary>
    Public Function getMd5Hash(input As String) As String

        ' Create a new Stringbuilder to collect the bytes
        ' and create a string.
        Dim sBuilder As New StringBuilder()

        ' Create a new instance of the MD5 object.
        Dim md5Hasher As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()

        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hasher.ComputeHash(System.Text.Encoding.Default.GetBytes(input))

        ' Loop through each byte of the hashed data 
        ' and format each one as a hexadecimal string.
        For i As Integer = 0 To data.Length - 1
            sBuilder.Append(data(i).ToString("x2"))
        Next

        ' Return the hexadecimal string.
        Return sBuilder.ToString()
    End Function

    Public Sub Activar()
        For A As Integer = 0 To 11
            ' Only visible slots become clickable, so hidden empty slots never start a play.
            MaPic(A).Enabled = MaPic(A).Visible
        Next
    End Sub

    Public Sub Recollir()
        ' Images are copied to the scratch row before the table is cleared, so the RECULL handler
        ' can file them for the winning side.
        Say("RECULL " & IdPartida & ":" & on_soc)
        For A As Integer = 0 To 3
            lastBasa(2, A) = Taula_Pos(A).Image
            Taula_Pos(A).Image = Nothing
        Next

    End Sub

    Public Sub HemTrunfat(trf As Integer)
        Say("TRUMFO " & IdPartida & ":" & on_soc & ":" & trf)
    End Sub

    ''' <summary>
    ''' pos indexes hand. An index outside valides counts as a revoke and needs confirmation, and
    ''' cancelling re-enables the hand.
    ''' </summary>
    Public Sub Jugar(pos As Integer)
        'PROTOCOLJugar: BASA  IdPartida:on_so/=jugador
        Dim rd As Integer = -1
        For i As Integer = 0 To valides.Length - 1
            If pos = valides(i) Then
                rd = pos
            End If
        Next

        If rd = -1 Then
            If MsgBox("Renunci. Estas segur?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                Activar()
                Return
            End If
            MsgBox("Has fet un renunci, després no diguis 'ui! no sé que passa ???'", MsgBoxStyle.Exclamation)
        End If

        Dim prt = "BASA " & IdPartida & ":" & on_soc

        ' At a lead basa_ple is -1 and becomes 0, giving "BASA id:seat:key". Each later player
        ' resends every card of the trick so far.
        basa_ple += 1
        basa(basa_ple) = hand(pos)
        For i As Integer = 0 To basa_ple
            prt = $"{prt}:{basa(i).KeyCarta}"
        Next

        Say(prt)

    End Sub

    Public Sub Juga_Pic(c As Integer, t_p As Integer)
        ' c is a card key and indexes the face images, while t_p is a relative seat.
        Taula_Pos(t_p).Image = BarallaPic(c).Image
    End Sub

    Public Sub Pinta()
        ' VB / gives a Double, and the assignment rounds half to even: 11 cards give 0, 9 cards
        ' give 2 and 7 cards give 2. With 9 cards, slots 0-1 and 11 are hidden.
        Dim Primer As Integer = (12 - hand.Count) / 2
        Dim i As Integer = 0
        Do While i <= Primer - 1
            MaPic(i).Visible = False
            i = i + 1
        Loop


        For i = 0 To hand.Count - 1
            MaPic(i + Primer).Image = BarallaPic(hand(i).KeyCarta).Image
            MaPic(i + Primer).Visible = True
        Next
        For i = (Primer + hand.Count) To 11
            MaPic(i).Visible = False
        Next

    End Sub

    ''' <summary>
    ''' Four seat ids starting at pos give two lines of partners: seats 0 and 2, then seats 1 and 3,
    ''' each name followed by its ELO in parentheses.
    ''' </summary>
    Public Function StringJugadors(detall() As String, pos As Integer) As String
        Return $"{GetNom(detall(pos))}{GetElo(detall(pos))}-{GetNom(detall(pos + 2))}{GetElo(detall(pos + 2))}{Environment.NewLine}{GetNom(detall(pos + 1))}{GetElo(detall(pos + 1))}-{GetNom(detall(pos + 3))}{GetElo(detall(pos + 3))}"
    End Function

    Public Function GetNom(id As Integer) As String
        Dim u As User
        If Dic_User.TryGetValue(id, u) Then
            Return u.Name
        Else
            ' Unknown ids, such as unlisted players or empty seats, show as "___".
            Return "___"
        End If
    End Function

    ' Dictionary.TryAdd arrived after .NET Framework 4.8.
    <Extension()>
    Public Function TryAdd(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), key As TKey, value As TValue) As Boolean
        ' Returns False and leaves the stored value unchanged when the key already exists.
        If dic.ContainsKey(key) Then Return False
        dic.Add(key, value)
        Return True
    End Function

    Public Function GetElo(id As Integer) As String
        Dim u As User
        If Dic_User.TryGetValue(id, u) Then
            Return "(" & u.Elo & ")"
        Else
            ' Unknown ids show no ELO.
            Return ""
        End If
    End Function

    Public Sub CrearPartida()
        If Form1.Obligada.Checked = True Then
            ' Id 0 asks the server to allocate one. The second field carries the obligatory flag,
            ' and the PC reply brings the real id.
            Say("PC 0:1:0:0")
        Else
            Say("PC 0:0:0:0")
        End If

    End Sub

    Public Sub Publicar()

        ' Publishes only when the checkbox is checked.
        If Partida.Publica.Checked Then ' ja és publicada
            Say("PP " & IdPartida)
        End If
    End Sub

    Public Sub Despublicar()
        Say("PD " & IdPartida)
    End Sub

    Public Sub Apuntarse(partida As Integer)
        ' Joining is blocked while already seated in a game.
        If IdPartida < 0 Then Say("PI " & partida)
    End Sub

    Public Sub Say(t As String)
        ' AutoFlush sends each line at once. The writer exists only after Connecta.
        writer.WriteLine(t)
    End Sub

    Public Sub ParlaServer(ByVal x As Integer, ByVal t As String)

        Parla(x, $"[{Date.Now.ToString("HH:mm:ss")}] <ButiNOU> {t}", Color.Red)

    End Sub
    ''' <summary>
    ''' x = 0 writes to the general chat and any other value to the game chat. A colour argument
    ''' left at its default (Color.Empty) keeps the current colour.
    ''' </summary>
    Public Sub Parla(ByVal x As Integer, ByVal t As String, ByVal Optional color_x As Color = Nothing)
        Dim Xat As RichTextBox

        If x = 0 Then
            Xat = Form1.XatGeneral
        Else
            Xat = Partida.XatPartida ' àrea de xat de la partida.
        End If
        If color_x <> Nothing Then Xat.SelectionColor = color_x

        ' Lines that mention @ plus our user name are shown in red.
        If t.Contains("@" & myUser) Then
            Xat.SelectionColor = Color.Red
        End If

        ' Verifica si el usuario se encuentra cerca de la parte inferior del TextBox
        ' Establece el cursor al final del texto y realiza un desplazamiento automático hacia abajo 'Atención: si volviesemos a establecer el cursor al principio, el usuario pierde el desplazamiento automático
        Dim userNearBottom As Boolean = Xat.GetLineFromCharIndex(Xat.SelectionStart) >= Xat.GetLineFromCharIndex(Xat.TextLength - 1)


        Xat.AppendText(Environment.NewLine & t)
        If userNearBottom Then
            Xat.SelectionStart = Xat.TextLength
            Xat.ScrollToCaret()
        End If

        ' Reset so that later typed or appended text is black.
        Xat.SelectionColor = Color.Black

    End Sub

    ''' <summary>
    ''' Switches the main window to championship mode: the user grid lists only users not yet in a
    ''' pair, and the games grid shows standings and results.
    ''' </summary>
    Public Sub SetGridCampi()
        With Form1
            .Crear.Visible = False
            Dim dv As New DataView(TaulaUsuaris)

            dv.RowFilter = "C_Estat = 0"
            With .GridUsers
                .DataSource = dv
                For Each it In .Columns
                    CType(it, DataGridViewColumn).Visible = False
                Next
                .Columns("Usuari").Visible = True
                .Columns("ELO").Visible = True
                .Columns("ELO").DefaultCellStyle.Format = "N0"
                .Columns("ELO").Width = 50
                .Columns("ELO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            End With

            With .GridGames

                .DataSource = TaulaCampionats
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCellsExceptHeader
                .Columns("Id").Visible = False
                .Columns("PuntsDESC").Visible = False
                .Columns("Parella").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                .Columns("P_G").Visible = False
                .Columns("P_E").Visible = False
                .Columns("P_P").Visible = False
                .Columns("Punts").HeaderText = "P"
                .Columns("Punts").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("GoalAv").HeaderText = "GA"
                .Columns("GoalAv").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("P_Favor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("P_Favor").HeaderText = "Fav"
                .Columns("P_Contra").Visible = False

                .Columns("Jg0").Visible = False
                .Columns("Jg1").Visible = False

            End With
        End With
    End Sub
    ''' <summary>
    ''' Restores lobby mode: all users by name, and the game listing with its type column moved next
    ''' to the players.
    ''' </summary>
    Public Sub SetGridUsers()
        With Form1
            .Crear.Visible = True

            With .GridUsers
                .DataSource = TaulaUsuaris
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCellsExceptHeader
                For Each it In .Columns
                    CType(it, DataGridViewColumn).Visible = True
                Next
                .Columns("Id").Visible = False
                .Columns("ELO").Visible = False
                .Columns("Color").Visible = False
                .Columns("Estat").Visible = False
                .Columns("MhaInvitat").Visible = False
                .Columns("C_Estat").Visible = False
            End With

            With .GridGames
                .DataSource = TaulaPartides
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCellsExceptHeader
                .Columns("Id").Visible = False
                .Columns("tipus_p").Visible = False
                .Columns("Jugadors").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                .Columns("mínim").Visible = False
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                .Columns("ELO").Visible = False
                .Columns("Tipus").DisplayIndex = 1

            End With
        End With

    End Sub

    Public Sub C_Apuntarse(j2 As Integer)
        Say("C_PARELLA " & myuserID & ":" & j2)
    End Sub

    ''' <summary>
    ''' Ignores ourselves, unknown ids and users already in a pair (C_Estat 1).
    ''' </summary>
    Public Sub C_Convit(qui As Integer)

        If qui <> myuserID Then
            Dim dr As DataRow = TaulaUsuaris.Rows.Find(qui)
            If dr Is Nothing Then Return
            'Si l'usuari ja ha participat Estora obligat a jugar

            If dr("C_Estat") = 0 Then
                Say("C_CONVIT " & qui)
            End If
        End If
    End Sub

    ''' <summary>
    ''' salt arrives as base64url without padding. After swapping - and _, the length is padded to a
    ''' multiple of 4: length 22 has remainder 2 and gets "==".
    ''' </summary>
    Public Function CalcularArgon2id(password As String, saltBase64 As String, m As Integer, t As Integer, p As Integer) As String
        Dim passwordBytes = System.Text.Encoding.UTF8.GetBytes(password)
        ' Reemplaçar caràcters de Base64URL per Base64 estàndard
        Dim saltStandard = saltBase64.Replace("-", "+").Replace("_", "/")
        ' Afegir padding si falta
        Dim mod4 = saltStandard.Length Mod 4
        If mod4 > 0 Then
            saltStandard &= New String("="c, 4 - mod4)
        End If

        Dim saltBytes = Convert.FromBase64String(saltStandard)

        Dim Args As New Org.BouncyCastle.Crypto.Parameters.Argon2Parameters.Builder(Org.BouncyCastle.Crypto.Parameters.Argon2Parameters.Argon2id)
        Args.WithIterations(t)
        Args.WithMemoryAsKB(m)
        Args.WithParallelism(p)
        Args.WithSalt(saltBytes)

        Dim params = Args.Build()
        Dim generator As New Org.BouncyCastle.Crypto.Generators.Argon2BytesGenerator()
        generator.Init(params)

        ' 32 output bytes encode to 44 base64 characters ending in one '=', which is trimmed to
        ' 43.
        Dim salida = New Byte(31) {}
        generator.GenerateBytes(passwordBytes, salida, 0, salida.Length)
        Return Convert.ToBase64String(salida).TrimEnd("="c)
    End Function

    ' Mètode de recepció
    Public Async Function LlegeixAsync() As Task

        Dim msg As String = "DoIt"
        ' Reset on each start, so only a Desconnecta during this loop marks the close as orderly.
        sw_tancar_ordenat = False

        Try

            Do Until msg.StartsWith("NO_OK") ' Exemple de condició de sortida
                ' Llegim la línia del servidor a través del fil del fil de xat
                msg = Await reader.ReadLineAsync() ' Usa ReadLineAsync para no bloquear
                ' ReadLineAsync returns Nothing when the server ends the stream.
                If msg Is Nothing Then
                    ParlaServer(0, "ERROR de lectura: Connexió tancada.")
                    Exit Do ' Si el servidor tanca la connexió
                Else
                    Processar(msg)
                End If
            Loop

        Catch ex As Exception
            ' Desconnecta disposed the socket, so the pending read fails as expected.
            If sw_tancar_ordenat Then
                ParlaServer(0, "*** Connexió tancada")
                Return
            Else
                Parla(0, "Error de lectura: connexio tancada.")
                ' Detailed error text is shown only for two specific user names. For everyone
                ' else, the End below terminates the whole application.
                If myUser = "IxtaLor" OrElse myUser = "prova_b" Then MsgBox(msg & Environment.NewLine & ex.ToString,, Nothing)
                End
            End If

        End Try

    End Function

End Module
