' Holds one explosion circle: its centre, colour, radius, remaining lifetime in ticks and chain
' multiplicator. The game lowers TTL each tick and calls the radius methods to make the circle
' grow and then shrink.
Imports System
Imports System.Drawing

Public Class Explosion

    Private _x As Single
    Private _y As Single
    Private _ttl As Integer
    Private _kleur As Color
    Private _straal As Integer
    Private _punten As Long
    Private _multiplicator As Integer

    Public Sub New(ByVal x As Single, ByVal y As Single, ByVal kleur As Color, ByVal multiplicator As Integer)
        _ttl = ChainRxnConstants.DEFAULT_TTL
        _x = x
        _y = y
        _kleur = kleur
        _straal = 0
        _multiplicator = multiplicator
        ' Points grow with the cube of the chain depth: multiplicator 2 gives 2³ × 100 = 800. The
        ' Double from Math.Pow is converted to Long.
        _punten = Math.Pow(_multiplicator, 3) * 100
    End Sub

    Public ReadOnly Property X() As Single
        Get
            Return _x
        End Get
    End Property

    Public ReadOnly Property Y() As Single
        Get
            Return _y
        End Get
    End Property

    Public Property TTL() As Integer
        Get
            Return _ttl
        End Get
        Set(ByVal value As Integer)
            _ttl = value
        End Set
    End Property

    Public ReadOnly Property Kleur() As Color
        Get
            Return _kleur
        End Get
    End Property

    Public ReadOnly Property Straal() As Integer
        Get
            Return _straal
        End Get
    End Property

    ''' <summary>
    ''' The radius changes by 2 per call, and the game grows it only while it is below
    ''' STRAAL_EXPLOSIE.
    ''' </summary>
    Public Sub incrementeerStraal()
        _straal = _straal + 2
    End Sub

    Public Sub decrementeerStraal()
        _straal = _straal - 2
    End Sub

    Public ReadOnly Property Punten() As Long
        Get
            Return _punten
        End Get
    End Property

    Public ReadOnly Property Multiplicator() As Integer
        Get
            Return _multiplicator
        End Get
    End Property
End Class
