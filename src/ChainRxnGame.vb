' Runs the chain-reaction game level by level. The constructor places the current level's balls
' without overlap. Once startGame starts the 30 ms timer, each Tick moves the balls, turns balls
' hit by explosions into new explosions, and ages the explosions. startReaction seeds the first
' explosion. When the reaction has started and no explosion remains, the tick stops the timer,
' advances or repeats the level through restart, and then has the form redraw.
Imports System.Windows.Forms

Public Class ChainRxnGame

    Private _Balls As ArrayList
    Private _timer1 As Timer
    Private _explosions As List(Of Explosion)
    Private _view As ChainRxnForm

    Private _reactiegestart As Boolean
    Private _totaalscore As Long
    Private _levelscore As Long
    Private _aantal_ontplofte_ballen As Integer
    Private _reactiegestopt As Boolean
    Private _huidiglevel As Integer

    Public Sub New(ByVal view As ChainRxnForm)

        _view = view

        _reactiegestart = False
        _reactiegestopt = False

        _timer1 = New Timer
        _timer1.Interval = 30

        _explosions = New List(Of Explosion)
        _Balls = New ArrayList
        _huidiglevel = 1


        _levelscore = 0
        _totaalscore = 0
        _aantal_ontplofte_ballen = 0

        createBalls()

        AddHandler _timer1.Tick, AddressOf Timer1_Tick
    End Sub

    ''' <summary>
    ''' Level numbers are 1-based, so level 1 reads CHN_RXN_LEVELS(0). A candidate that overlaps any
    ''' ball already placed is thrown away and redrawn, so i advances only when a ball is actually
    ''' added.
    ''' </summary>
    Private Sub createBalls()

        Dim i As Integer
        Dim random As Random = New Random
        Dim bal As Bal_t
        i = 0

        Do While i <= ChainRxnConstants.CHN_RXN_LEVELS(_huidiglevel - 1).AantalBallen - 1
            Randomize()

            Dim angle As Single
            ' Next(3, 27) yields 3 to 26, so the angle runs from about 3.62 rad (divisor 26) to
            ' 10π rad (divisor 3); the speed factors are 2 or 3, x falls in 10–479, y in 10–379
            ' and each colour channel in 128–254.
            angle = Math.PI * 30 / random.Next(3, 27)
            bal = New Bal_t(random.Next(10, 480), random.Next(10, 380), random.Next(2, 4) * Math.Cos(angle), random.Next(2, 4) * Math.Sin(angle), Color.FromArgb(128 + random.Next(0, 127), 128 + random.Next(0, 127), 128 + random.Next(0, 127)))

            Dim j As Integer = 0

            While j < _Balls.Count AndAlso Not bal.overlaptBal(_Balls(j))
                j += 1
            End While

            If j = _Balls.Count Then
                _Balls.Add(bal)
                i += 1
            End If
        Loop
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To _Balls.Count - 1

            Dim bal As Bal_t = _Balls(i)

            bal.verplaatsBal()
        Next

        removeCollidingBalls()
        Dim toBeDeleted As List(Of Explosion) = New List(Of Explosion)

        ' An explosion grows by 2 per tick while its TTL is above 20 and its radius is below
        ' STRAAL_EXPLOSIE. It then shrinks by 2 per tick over its last 20 ticks and is dropped
        ' once TTL reaches 0.
        For Each explosie As Explosion In _explosions

            If explosie.TTL = 0 Then
                toBeDeleted.Add(explosie)
            Else

                If explosie.TTL > 20 AndAlso explosie.Straal < ChainRxnConstants.STRAAL_EXPLOSIE Then
                    explosie.incrementeerStraal()
                End If

                If explosie.TTL <= 20 Then
                    explosie.decrementeerStraal()
                End If

                explosie.TTL -= 1
            End If
        Next

        ' Removal waits for this second loop because removing from _explosions inside its own For
        ' Each would throw.
        For Each explosie As Explosion In toBeDeleted
            _explosions.Remove(explosie)
        Next

        ' The started flag stops the empty explosion list that exists before the first click from
        ' ending the level.
        If ((_explosions.Count = 0) AndAlso (_reactiegestart = True)) Then
            _reactiegestopt = True
            _timer1.Stop()

            ' On success the level score joins the total, and new level numbers below 13 start the
            ' next level, so passing level 12 ends the game. On failure the level score is
            ' discarded by restart and the same level is replayed.
            If _aantal_ontplofte_ballen >= ChainRxnConstants.CHN_RXN_LEVELS(_huidiglevel - 1).Aantal_Te_Ontploffen_Ballen Then

                _huidiglevel += 1
                _totaalscore += _levelscore

                If _huidiglevel < 13 Then
                    View.toonDialoog(ChainRxnConstants.LEVEL_SUCCESS, _huidiglevel)
                    restart()
                Else
                    View.toonDialoog(ChainRxnConstants.GAME_FINISHED, _huidiglevel)
                    View.stopSpel()
                End If

            Else
                View.toonDialoog(ChainRxnConstants.LEVEL_FAILED, _huidiglevel)
                restart()

            End If

        End If

        _view.updateGUI()

    End Sub

    Public ReadOnly Property View() As ChainRxnForm
        Get
            Return _view
        End Get
    End Property


    Public ReadOnly Property Balls() As ArrayList
        Get
            Return _Balls
        End Get
    End Property

    Public ReadOnly Property Explosions() As List(Of Explosion)
        Get
            Return _explosions
        End Get
    End Property

    Public ReadOnly Property ReactieGestart() As Boolean
        Get
            Return _reactiegestart
        End Get
    End Property

    Public ReadOnly Property TotaalScore() As Long
        Get
            Return _totaalscore
        End Get
    End Property


    Public ReadOnly Property LevelScore() As Long
        Get
            Return _levelscore
        End Get
    End Property

    Public ReadOnly Property AantalOntplofteBallen() As Integer
        Get
            Return _aantal_ontplofte_ballen
        End Get
    End Property


    ''' <summary>
    ''' The seed explosion has multiplicator 0 and so scores 0 points. Balls it hits get
    ''' multiplicator 1 (100 points), their hits get 2 (800), then 3 (2700).
    ''' </summary>
    Public Sub startReaction(ByVal x As Single, ByVal y As Single)
        _reactiegestart = True
        Explosions.Add(New Explosion(x, y, Color.FromArgb(150, Color.White), 0))
    End Sub

    ''' <summary>
    ''' Tests each ball's centre against every live explosion. A ball already listed is skipped, so
    ''' a ball inside several explosions explodes once and takes the first matching explosion's
    ''' multiplicator plus one.
    ''' </summary>
    Private Sub removeCollidingBalls()
        Dim nieuweExplosies As List(Of Explosion) = New List(Of Explosion)
        Dim deleReeksVanBalletje As List(Of Bal_t) = New List(Of Bal_t)

        Dim nieuweExplosie As Explosion

        For i As Integer = 0 To _Balls.Count - 1
            Dim bal As Bal_t = _Balls(i)

            For Each explosie As Explosion In _explosions
                If hasCollided(bal.X, bal.Y, explosie.X, explosie.Y, explosie.Straal) AndAlso Not deleReeksVanBalletje.Contains(bal) Then
                    deleReeksVanBalletje.Add(bal)
                    nieuweExplosie = New Explosion(bal.X, bal.Y, Color.FromArgb(100, bal.Kleur), explosie.Multiplicator + 1)

                    If Not nieuweExplosies.Contains(nieuweExplosie) Then
                        nieuweExplosies.Add(nieuweExplosie)
                    End If

                End If
            Next
        Next

        For Each bal As Bal_t In deleReeksVanBalletje
            _Balls.Remove(bal)
            _aantal_ontplofte_ballen += 1
            _Balls.TrimToSize()
        Next

        ' New explosions are appended only after the scan and start at radius 0, so they can catch
        ' balls from the next tick on.
        For Each explosie As Explosion In nieuweExplosies
            _explosions.Add(explosie)

            _aantal_ontplofte_ballen += 1

            _levelscore += explosie.Punten
        Next

        ' The count is finally set from what is left: a level of 10 balls with 3 remaining reports
        ' 7.
        _aantal_ontplofte_ballen = ChainRxnConstants.CHN_RXN_LEVELS(_huidiglevel - 1).AantalBallen - Balls.Count
    End Sub

    ''' <summary>
    ''' Compares squared distance with squared radius. The test is strict, so a centre 5 away with
    ''' radius 5 (25 &lt; 25) misses, radius 6 (25 &lt; 36) hits, and radius 0 never hits.
    ''' </summary>
    Private Function hasCollided(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal straal As Integer) As Boolean
        Return ((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2)) < straal * straal
    End Function

    ''' <summary>
    ''' Keeps _huidiglevel and _totaalscore. The fresh lists replace the ones that the Balls and
    ''' Explosions properties return.
    ''' </summary>
    Public Sub restart()
        _reactiegestart = False
        _reactiegestopt = False
        _timer1.Interval = 30

        _explosions = New List(Of Explosion)()
        _Balls = New ArrayList()

        _levelscore = 0
        _aantal_ontplofte_ballen = 0
        createBalls()
        _timer1.Start()
    End Sub

    Public Sub startGame()
        _view.toonDialoog(ChainRxnConstants.LEVEL_SUCCESS, _huidiglevel)
        _timer1.Start()
    End Sub
End Class
