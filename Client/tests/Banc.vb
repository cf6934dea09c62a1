Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The test bench: the client runs as its users run it, My.Application on a thread of its own
''' with Form1 as main form, and a TcpListener on 127.0.0.1:5000 plays the game server.
''' </summary>
Friend Module Banc

    Public Const ClauMd5 As String = "5ebe2294ecd0e0f08eab7690d2a6ee69" ' md5 of "secret"
    Public Const Usuaris As String = "USERS 0 7:anna:1:1500:8:pere:0:1450:9:joan:0:1400:10:marta:0:1300"
    Private finestra As Form

    ' The program's forms as it reaches them (My.Forms); only valid on its UI thread.
    Friend ReadOnly Property Formes As Client.My.MyProject.MyForms
        Get
            Return Client.My.MyProject.Forms
        End Get
    End Property

    Public Sub EscriuCfg(Optional extra As String = "")
        File.WriteAllText("ButiNOU.cfg", $"Servidor=127.0.0.1{vbCrLf}Usuari=anna:{ClauMd5}{vbCrLf}{extra}")
    End Sub

    Public Sub Arrenca()
        If finestra IsNot Nothing Then Return
        EscriuCfg()
        Dim fil As New Thread(Sub() Client.My.MyApplication.Main({}))
        fil.SetApartmentState(ApartmentState.STA)
        fil.IsBackground = True
        fil.Start()
        ' Mono's finalizer would dispose the owned Trumfar after the window system is gone, and fail.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Thread.CurrentThread IsNot fil Then AlUi(Sub() Formes.Trumfar.Dispose())
        ' Form1 is listed among the open forms before its window exists, and Mono runs an Invoke
        ' on the calling thread; BeginInvoke on the window reaches the UI thread.
        Dim limit = Date.Now.AddSeconds(20)
        Do Until Application.OpenForms("Form1")?.IsHandleCreated
            If Date.Now > limit Then Throw New TimeoutException("Form1 no s'obre")
            Thread.Sleep(50)
        Loop
        finestra = Application.OpenForms("Form1")
    End Sub

    ' Runs f on the client's UI thread and waits for it.
    Public Function AlUi(Of T)(f As Func(Of T)) As T
        Arrenca()
        Return finestra.EndInvoke(finestra.BeginInvoke(f))
    End Function

    Public Sub AlUi(a As Action)
        Arrenca()
        finestra.EndInvoke(finestra.BeginInvoke(a))
    End Sub

    ' Does what a user does, without waiting: it may open a dialog that the test answers.
    Public Sub Fes(a As Action)
        Arrenca()
        finestra.BeginInvoke(a)
    End Sub

    ' Raises a control's event as the mouse or keyboard would, through its On... method.
    Public Sub Dispara(control As Func(Of Control), metode As String, e As EventArgs)
        Fes(Sub()
                Dim c = control()
                c.GetType().GetMethod(metode, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
            End Sub)
    End Sub

    ' Types a line and presses Enter.
    Public Sub Escriu(caixa As Func(Of TextBox), text As String)
        Fes(Sub() caixa().Text = text)
        Dispara(caixa, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    Public Sub Espera(condicio As Func(Of Boolean), Optional que As String = "")
        Dim limit = Date.Now.AddSeconds(10)
        Do Until AlUi(condicio)
            If Date.Now > limit Then Throw New TimeoutException(que)
            Thread.Sleep(20)
        Loop
    End Sub

    ' Answers the open dialog (MsgBox, InputBox) as a user would: types the text, if any, and
    ' clicks the button. Returns the dialog's title.
    Public Function Respon(boto As String, Optional text As String = Nothing) As String
        Dim titol As String = Nothing
        Espera(Function()
                   For Each f As Form In Application.OpenForms
                       If f.Modal Then
                           titol = f.Text
                           If text IsNot Nothing Then Descendents(f).OfType(Of TextBox).First().Text = text
                           Descendents(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = boto).PerformClick()
                           Return True
                       End If
                   Next
                   Return False
               End Function, "cap diàleg per a " & boto)
        Return titol
    End Function

    Public Iterator Function Descendents(c As Control) As IEnumerable(Of Control)
        For Each fill As Control In c.Controls
            Yield fill
            For Each descendent In Descendents(fill)
                Yield descendent
            Next
        Next
    End Function

    ' The rows a grid shows, as the program's tables hold them.
    Public Function Files(grid As Func(Of DataGridView)) As List(Of Data.DataRowView)
        Return AlUi(Function() grid().Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, Data.DataRowView)).ToList())
    End Function

    ' The colour that a grid paints behind its row.
    Public Function ColorDeFila(grid As Func(Of DataGridView), fila As Integer) As Color
        Return AlUi(Function()
                        Dim g = grid()
                        g.ClearSelection()
                        Using bmp As New Bitmap(g.Width, g.Height)
                            g.DrawToBitmap(bmp, New Rectangle(0, 0, g.Width, g.Height))
                            Dim rect = g.GetRowDisplayRectangle(fila, False)
                            Return bmp.GetPixel(rect.Left + 3, rect.Bottom - 3)
                        End Using
                    End Function)
    End Function

    ' Logs in as anna (id 7) with a clean list of users and games.
    Public Function Entra() As Servidor
        Dim srv As New Servidor()
        Try
            srv.Envia("PWD sal")
            srv.Rep()
            srv.Envia("OK 7", "PARTIDES 0", Usuaris)
            Espera(Function() Formes.Form1.Text = "anna" AndAlso Formes.Form1.GridUsers.Rows.Count = 4)
            Return srv
        Catch
            srv.Dispose()
            Throw
        End Try
    End Function

End Module

''' <summary>The game server's side of one connection.</summary>
Public Class Servidor
    Implements IDisposable

    Private ReadOnly escolta As New TcpListener(IPAddress.Loopback, 5000)
    Private ReadOnly connexio As TcpClient
    Private ReadOnly lector As StreamReader
    Private ReadOnly escriptor As StreamWriter
    Public ReadOnly Hola As String

    ' Listens, clicks Connecta, answers the dialogs it opens, and reads the client's first line.
    Public Sub New(ParamArray respostes() As String)
        escolta.Start()
        Fes(Sub() Formes.Form1.Button1.PerformClick())
        For Each resposta In respostes
            Respon("OK", resposta)
        Next
        connexio = escolta.AcceptTcpClient()
        connexio.ReceiveTimeout = 10000
        lector = New StreamReader(connexio.GetStream())
        escriptor = New StreamWriter(connexio.GetStream()) With {.AutoFlush = True, .NewLine = vbLf}
        Hola = Rep()
    End Sub

    Public Sub Envia(ParamArray linies() As String)
        For Each linia In linies
            escriptor.WriteLine(linia)
        Next
    End Sub

    ' The next line the client sends; keep-alive PINGs are passed over unless asked for.
    Public Function Rep(Optional pings As Boolean = False) As String
        Dim linia As String
        Do
            linia = lector.ReadLine()
        Loop While linia = "PING" AndAlso Not pings
        Return linia
    End Function

    ' Ends any game at the table and leaves it, then disconnects as a user would, so that the
    ' next test finds the client as a new user does.
    Public Sub Dispose() Implements IDisposable.Dispose
        If AlUi(Function() Formes.Partida.Visible) Then
            Envia("FIPART 0:3", "RENUNCI 0:0:0:2")
            Espera(Function() Formes.Partida.XatPartida.Text.Contains("Renunci denunciat"))
            AlUi(Sub() Formes.Partida.Close())
        End If
        If AlUi(Function() Formes.Form1.Button1.Text) = "Desconnecta" Then
            ' The next connection may start only once this one's reading has ended.
            Dim tancades = Function() Formes.Form1.XatGeneral.Text.Split({"*** Connexió tancada"}, StringSplitOptions.None).Length
            Dim abans = AlUi(tancades)
            AlUi(Sub() Formes.Form1.Button1.PerformClick())
            Do Until Rep().StartsWith("O ")
            Loop
            Espera(Function() tancades() > abans)
        End If
        connexio.Close()
        escolta.Stop()
    End Sub

End Class
