' A Windows form that shows a ChainRxnGame, which receives the form itself when it is built. Each
' frame, updateGUI draws balls, explosions, the aiming circle and the score into the off-screen
' bitmap _image, then invalidates the picture box, whose Paint handler only copies that bitmap.
' Mouse handlers record where the pointer is and whether it is over the playfield. The first click
' starts the reaction. The game starts once the form is shown, and toonDialoog and stopSpel are
' public so the game can report results and close the form.
Imports ChainRxn.ChainRxnConstants

Public Class ChainRxnForm
    Private model As ChainRxnGame
    Private mouselocation As Point
    Private mouseincontrol As Boolean
    Private _image As Bitmap

    Sub New()

        ' Deze aanroep is vereist door de Windows Form Designer.
        InitializeComponent()

        ' Voeg alle initialisaties toe na de InitializeComponent() aanroep.
        Me.model = New ChainRxnGame(Me)
        Me.pb.ClientSize = New Size(MAX_X, MAX_Y)
        Me.Text = "ChainRxn"
        Me.DoubleBuffered = True
        Me.mouseincontrol = False
        ' Leaves a margin on every side; with no border on pb this gives 600 by 500.
        Me.ClientSize = New System.Drawing.Size(pb.Size.Width + 2 * TUSSENRUIMTE, pb.Size.Height + 2 * TUSSENRUIMTE)
        Me.pb.Location = New Point(TUSSENRUIMTE, TUSSENRUIMTE)
        Me.pb.BackColor = Color.Black
        Me.BackColor = Color.White
        ' The bitmap matches the playfield's client area, so the mouse coordinates used below line
        ' up with the drawing coordinates.
        Me._image = New Bitmap(Me.pb.ClientSize.Width, Me.pb.ClientSize.Height)

        AddHandler pb.MouseMove, AddressOf Pb_MouseMove
    End Sub

    Private Sub Pb_Paint(ByVal sender As Object, ByVal pe As PaintEventArgs) Handles pb.Paint
        ' Nothing is drawn here; this only copies the frame that updateGUI last built.
        pe.Graphics.DrawImage(Me._image, New PointF(0.0!, 0.0!))
    End Sub

    Private Sub Pb_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb.MouseDown
        ' Clicks count only until the reaction has started, so a player gets one click per level.
        If Not Me.model.ReactieGestart Then
            Me.model.startReaction(e.X, e.Y)
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        End If
    End Sub

    Private Sub Pb_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Stored so the next updateGUI can draw the aiming circle at this point.
        Me.mouselocation = e.Location
    End Sub

    Private Sub Pb_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb.MouseEnter
        Me.mouseincontrol = True
        If Not Me.model.ReactieGestart Then
            Me.Cursor = Cursors.Hand
        End If
    End Sub

    Private Sub Pb_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb.MouseLeave
        Me.mouseincontrol = False
        If Not Me.model.ReactieGestart Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub
    ''' <summary>
    ''' Inserts dots from right to left, so each insert moves only the characters after it and the
    ''' smaller indexes still to come stay valid. For example, "1234567" gets a dot at 4 and then at
    ''' 1, giving "1.234.567". Strings of three characters or fewer are returned unchanged.
    ''' </summary>
    Private Function formatScore(ByVal score As String) As String
        'plaats stuktjes per drie tellende van rechts naar links puntjes
        'om tot 1000-tallen e.d. voor betere leesbaarheid te komen
        For i As Integer = score.Length - 3 To 1 Step -3
            score = score.Insert(i, ".")
        Next
        Return score
    End Function

    Public Sub stopSpel()
        ' Clears the picture box surface directly, not the bitmap, before the form closes.
        Using g As Graphics = Me.pb.CreateGraphics
            g.Clear(Color.Black)
        End Using
        Me.Close()
    End Sub
    ''' <summary>
    ''' Any toestand other than the three result constants shows no message.
    ''' </summary>
    Public Sub toonDialoog(ByVal toestand As Integer, ByVal level As Integer)
        Using g As Graphics = Me.pb.CreateGraphics
            g.Clear(Color.Black)
        End Using
        If (toestand = LEVEL_FAILED) Then
            ' Levels are 1-based here, and the shortfall is the required count minus the balls
            ' already exploded.
            MessageBox.Show(Me, "U hebt " & CHN_RXN_LEVELS(level - 1).Aantal_Te_Ontploffen_Ballen - Me.model.AantalOntplofteBallen & " bal(len) te weinig laten ontploffen!", "Jammer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        If (toestand = LEVEL_SUCCESS) Then
            MessageBox.Show(Me, "Level " & level & ": " & CHN_RXN_LEVELS(level - 1).Aantal_Te_Ontploffen_Ballen & " uit " & CHN_RXN_LEVELS(level - 1).AantalBallen & " ballen", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If (toestand = GAME_FINISHED) Then
            MessageBox.Show(Me, "De totaalscore is " & formatScore(Me.model.TotaalScore.ToString) & " !", "Einde Spel", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Public Sub updateGUI()
        Using g As Graphics = Graphics.FromImage(Me._image)
            ' Clears the whole previous frame, because every frame is redrawn from scratch.
            g.FillRectangle(Brushes.Black, 0, 0, pb.Width, pb.Height)
            'teken ballen
            Dim ballen As ArrayList = Me.model.Balls
            For i As Integer = 0 To ballen.Count - 1
                Dim bal As Bal_t = ballen(i)
                Using brush As New SolidBrush(bal.Kleur)
                    ' The bounding box is the centre minus the radius; a ball at (100,50) gets the
                    ' rectangle (95,45,10,10).
                    g.FillEllipse(brush, bal.X - STRAAL_BAL, bal.Y - STRAAL_BAL, STRAAL_BAL * 2, STRAAL_BAL * 2)
                End Using
            Next

            'teken explosies en puntenexplosies
            For Each explosie As Explosion In Me.model.Explosions
                Using brush As New SolidBrush(explosie.Kleur)
                    g.FillEllipse(brush, explosie.X - explosie.Straal, explosie.Y - explosie.Straal, explosie.Straal * 2, explosie.Straal * 2)
                End Using
                'print "+"+aantal behaalde punten
                If explosie.Punten <> 0 Then
                    Dim s As String = "+" + formatScore(explosie.Punten.ToString)
                    Using lettertype As New Font("Arial", 8, FontStyle.Regular)
                        Dim m As SizeF = g.MeasureString(s, lettertype)
                        g.DrawString(s, lettertype, Brushes.White, (explosie.X) - (m.Width / 2), (explosie.Y) - (m.Height / 2))
                    End Using
                End If
            Next

            ' teken muis-ellips als de reactie niet gestart is!
            If Not Me.model.ReactieGestart And Me.mouseincontrol Then
                Using brush As New SolidBrush(Color.FromArgb(220, Color.White))
                    g.FillEllipse(brush, mouselocation.X - 20, mouselocation.Y - 20, 40, 40)
                End Using
            End If

            'print score
            Using lettertype As New Font("Arial", 12, FontStyle.Regular)
                ' Drawn 20 pixels above the bottom edge of the playfield.
                g.DrawString("Score: " & formatScore(Me.model.LevelScore.ToString), lettertype, Brushes.White, 5, Me.pb.ClientSize.Height - 20)
            End Using

            g.Dispose()
        End Using
        ' Requests a repaint, so Pb_Paint copies the new frame to the screen.
        Me.pb.Invalidate()
    End Sub

    Private Sub ChainRxnForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The game starts only when the form is visible, so drawing and dialogs have a window to
        ' appear on.
        Me.model.startGame()
    End Sub
End Class
