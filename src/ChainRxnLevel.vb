''' <summary>
''' Holds one level's fixed settings: its number, how many balls the game places (AantalBallen), and
''' how many must explode to pass (Aantal_Te_Ontploffen_Ballen). The values are set once in the
''' constructor and exposed read-only, so an instance never changes after creation.
''' </summary>
Public Class ChainRxnLevel
    Private _levelnummer As Integer
    Private _aantalteontploffenballen As Integer
    Private _aantalballen As Integer

    Public Sub New(ByVal levelnummer As Integer, ByVal aantalteontploffenballen As Integer, ByVal aantalballen As Integer)
        _levelnummer = levelnummer
        _aantalteontploffenballen = aantalteontploffenballen
        _aantalballen = aantalballen
    End Sub

    Public ReadOnly Property AantalBallen() As Integer
        Get
            Return _aantalballen
        End Get
    End Property

    Public ReadOnly Property Aantal_Te_Ontploffen_Ballen() As Integer
        Get
            Return _aantalteontploffenballen
        End Get
    End Property

    Public ReadOnly Property Levelnummer() As Integer
        Get
            Return _levelnummer
        End Get
    End Property
End Class
