Imports ChainRxn.ChainRxnConstants

''' <summary>
''' Each test starts a real ChainRxnForm with its own ChainRxnGame and 30 ms timer; the sluiter timer
''' closes every dialog and records its caption, so the modal MessageBoxes let the run go on.
''' </summary>
Public Class ChainRxnTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run in declaration order, so the form must exist before its private
    ''' "model" game and its first control are read from it.
    ''' </summary>
    Private form As New ChainRxnForm
    Private spel As ChainRxnGame = Veld(form, "model")
    Private pb As PictureBox = form.Controls(0)
    Private dialogen As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks only while messages are pumped, which Wacht's DoEvents and each
    ''' modal MessageBox loop both do.
    ''' </summary>
    Private WithEvents sluiter As New Timer With {.Interval = 50}

    Public Sub New()
        sluiter.Start()
        form.Show()
        ' The constructor returns only after the opening "Info" dialog has been closed, so every
        ' test starts in a running level 1.
        Wacht(Function() dialogen.Count = 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        sluiter.Stop()
        ' The game's own timer is stopped before the form is disposed, so it does not tick against
        ' a disposed form.
        CType(Veld(spel, "_timer1"), Timer).Stop()
        form.Dispose()
    End Sub

    Private Sub sluiter_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles sluiter.Tick
        ' OpenForms is copied with ToList because closing a dialog removes it from the collection
        ' being enumerated.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f IsNot form Then
                dialogen.Add(f.Text)
                f.Close()
            End If
        Next
    End Sub

    Private Shared Function Veld(ByVal o As Object, ByVal naam As String) As Object
        ' If no such field exists, GetField returns Nothing and GetValue throws, which fails the
        ' test.
        Return o.GetType().GetField(naam, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Private Sub ZetLevel(ByVal level As Integer)
        ' The level is written straight into the game; restart or the next level end reads it.
        GetType(ChainRxnGame).GetField("_huidiglevel", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(spel, level)
    End Sub

    Private Sub Wacht(ByVal klaar As Func(Of Boolean))
        Dim eind As Date = Date.Now.AddSeconds(30)
        ' DoEvents lets both the game timer and sluiter tick while polling; after 30 seconds the
        ' final Assert turns the timeout into a failure.
        Do Until klaar() OrElse Date.Now > eind
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Assert.True(klaar())
    End Sub

    ' Raises pb's own event, so the form's handlers run as they do for the pointer.
    Private Sub Muis(ByVal gebeurtenis As String, Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
        ' Move and Down get a left-button, one-click MouseEventArgs at (x, y); Enter and Leave
        ' need only EventArgs.Empty.
        Dim args As EventArgs = If(gebeurtenis.EndsWith("Move") OrElse gebeurtenis.EndsWith("Down"), New MouseEventArgs(MouseButtons.Left, 1, x, y, 0), EventArgs.Empty)
        GetType(Control).GetMethod(gebeurtenis, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pb, {args})
    End Sub

    ' Replaces the level's balls with slow ones at the given places.
    Private Sub LegBallen(ByVal ParamArray plaatsen() As Point)
        spel.Balls.Clear()
        For Each p As Point In plaatsen
            ' A speed of 0.05 per tick keeps the balls close to their given places while a chain
            ' runs.
            spel.Balls.Add(New Bal_t(p.X, p.Y, 0.05, 0.05, Color.Red))
        Next
    End Sub

    <Fact>
    Public Sub Start_OpentVeldEnLevel1()
        Assert.Equal(New Size(600, 500), form.ClientSize)
        Assert.Equal(New Size(MAX_X, MAX_Y), pb.ClientSize)
        Assert.Equal({"Info"}, dialogen)
        Assert.Equal(5, spel.Balls.Count)
    End Sub

    <Fact>
    Public Sub Ballen_BewegenElkeTikEnStuitenTegenMuren()
        Dim bal As Bal_t = spel.Balls(0)
        Dim x As Single = bal.X
        Wacht(Function() bal.X <> x)

        ' With speed (3, -3) the first move crosses both the right and top edges; the assert
        ' expects both components reversed, so a second move returns to the start.
        Dim hoek As New Bal_t(MAX_X - 6, STRAAL_BAL + 1, 3, -3, Color.Red)
        hoek.verplaatsBal()
        hoek.verplaatsBal()
        Assert.Equal(New PointF(MAX_X - 6, STRAAL_BAL + 1), New PointF(hoek.X, hoek.Y))
    End Sub

    <Fact>
    Public Sub Ballen_WordenZonderOverlapGeplaatst()
        ZetLevel(12)
        spel.restart()
        Dim ballen As List(Of Bal_t) = spel.Balls.Cast(Of Bal_t).ToList()
        Assert.Equal(60, ballen.Count)
        ' At level 12 the game places 60 balls, and no pair may overlap by overlaptBal.
        Assert.DoesNotContain(ballen, Function(a) ballen.Any(Function(b) b IsNot a AndAlso a.overlaptBal(b)))
    End Sub

    <Fact>
    Public Sub Richten_MikpuntVolgtDeMuisOverHetVeld()
        ' The balls are cleared so none of them covers the sampled pixels.
        spel.Balls.Clear()
        Dim beeld As Bitmap = Veld(form, "_image")
        Muis("OnMouseEnter")
        Assert.Equal(Cursors.Hand, form.Cursor)
        Muis("OnMouseMove", 120, 80)
        ' The marker is red at the pointer, but 25 pixels above it is black, so the marker stays
        ' small.
        Wacht(Function() beeld.GetPixel(120, 80).R > 200 AndAlso beeld.GetPixel(120, 55).R = 0)
        Muis("OnMouseLeave")
        Assert.Equal(Cursors.Arrow, form.Cursor)
        Wacht(Function() beeld.GetPixel(120, 80).R = 0)
    End Sub

    <Fact>
    Public Sub Kettingreactie_ElkeSchakelIsDiepteTotDeDerdeKeer100Waard()
        LegBallen(New Point(110, 100), New Point(140, 100), New Point(170, 100))
        Muis("OnMouseDown", 100, 100)
        ' The second click adds no explosion, because only one reaction starts per level.
        Muis("OnMouseDown", 300, 300)
        Assert.Equal(1, spel.Explosions.Count)
        Wacht(Function() spel.Balls.Count = 0)
        Assert.Equal({0, 1, 2, 3}, spel.Explosions.Select(Function(e) e.Multiplicator))
        ' Each link scores 100 times the cube of its depth: depth 1 gives 100, depth 2 gives 800
        ' and depth 3 gives 2700.
        Assert.Equal(100 + 800 + 2700, spel.LevelScore)

        Dim formatScore As MethodInfo = GetType(ChainRxnForm).GetMethod("formatScore", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' formatScore puts a dot before every group of three digits, counted from the right.
        Assert.Equal("1.234.567", formatScore.Invoke(form, {"1234567"}))
        Assert.Equal("123.456", formatScore.Invoke(form, {"123456"}))
    End Sub

    <Fact>
    Public Sub LevelEinde_TeWeinigHerhaaltGenoegGaatDoor()
        Dim ver() As Point = {New Point(400, 300), New Point(420, 300), New Point(440, 300), New Point(460, 300)}
        ' All five balls lie far from (100, 100), so the click hits none.
        LegBallen(ver.Concat({New Point(380, 300)}).ToArray())
        Dim oud As Bal_t = spel.Balls(0)
        Muis("OnMouseDown", 100, 100)
        Wacht(Function() dialogen.Count = 2)
        Assert.Equal("Jammer", dialogen(1))
        Assert.Equal(5, spel.Balls.Count)
        Assert.DoesNotContain(oud, spel.Balls.Cast(Of Bal_t))
        Assert.Equal(0, spel.LevelScore)
        Assert.False(spel.ReactieGestart)

        ' Hitting one of five balls passes level 1; level 2 then lays out 10 balls.
        LegBallen(ver.Concat({New Point(110, 100)}).ToArray())
        Muis("OnMouseDown", 100, 100)
        Wacht(Function() dialogen.Count = 3)
        Assert.Equal("Info", dialogen(2))
        Assert.Equal(10, spel.Balls.Count)
        Assert.Equal(100, spel.TotaalScore)
        Assert.Equal(0, spel.LevelScore)
    End Sub

    <Fact>
    Public Sub SpelEinde_NaLevel12SluitHetVenster()
        ZetLevel(12)
        LegBallen(New Point(110, 100))
        ' After level 12, one hit ends the game with "Einde Spel" and disposes the form.
        Muis("OnMouseDown", 100, 100)
        Wacht(Function() dialogen.Count = 2)
        Assert.Equal("Einde Spel", dialogen(1))
        Assert.Equal(100, spel.TotaalScore)
        Assert.True(form.IsDisposed)
    End Sub
End Class
