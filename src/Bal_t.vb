Imports ChainRxn.ChainRxnConstants

''' <summary>
''' Holds a ball's position, per-step velocity and colour; position and velocity change only through
''' verplaatsBal, and callers read position and colour through the read-only properties.
''' </summary>
Public Class Bal_t
    Private _x As Single
    Private _y As Single
    Private _vx As Single
    Private _vy As Single
    Private _kleur As Color

    Public Sub New(ByVal x As Single, ByVal y As Single, ByVal vx As Single, ByVal vy As Single, ByVal kleur As Color)
        Me._x = x
        Me._y = y
        Me._vx = vx
        Me._vy = vy
        ' A speed under 0.05 on an axis gets 1 added so the ball never stalls there, e.g. vx 0.02
        ' becomes 1.02.
        If (Math.Abs(vx) < 0.05) Then
            ' The nudge also applies to small negative speeds and can flip the direction, e.g. vx
            ' -0.03 becomes 0.97.
            Me._vx = vx + 1
        End If
        If (Math.Abs(vy) < 0.05) Then
            Me._vy = vy + 1
        End If
        Me._kleur = kleur
    End Sub
    Public ReadOnly Property X() As Single
        Get
            Return Me._x
        End Get
    End Property

    Public ReadOnly Property Y() As Single
        Get
            Return Me._y
        End Get
    End Property

    Public ReadOnly Property Kleur() As Color
        Get
            Return Me._kleur
        End Get
    End Property

    Public Sub verplaatsBal()
        ' Moves first and checks the walls afterwards, so a reflected ball can already sit past an
        ' edge by up to one step.
        Me._x = Me._x + Me._vx
        Me._y = Me._y + Me._vy

        ' Stuit bal tegen muren
        If (Me._y + STRAAL_BAL >= MAX_Y) Then
            Me._vy = -Me._vy
        ElseIf (Me._y - STRAAL_BAL <= 0) Then
            Me._vy = -Me._vy
        End If
        If (Me._x - STRAAL_BAL < 0) Then
            Me._vx = -Me._vx
        ElseIf (Me._x + STRAAL_BAL >= MAX_X) Then
            Me._vx = -Me._vx
        End If
    End Sub

    Public Function overlaptBal(ByVal bal As Bal_t) As Boolean
        ' Compares squared distances, with 5*5*5=125, so centres closer than about 11.2 pixels
        ' overlap.
        Return (bal.X - Me._x) * (bal.X - Me._x) + (bal.Y - Me._y) * (bal.Y - Me._y) < (STRAAL_BAL) * (STRAAL_BAL) * 5
    End Function
End Class
