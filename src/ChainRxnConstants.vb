''' <summary>
''' Shared read-only game settings: a 500 by 400 playfield, ball and explosion radii, the margin
''' around the playfield, a default TTL, and three result codes that the form's dialog checks. The
''' twelve-entry level table is indexed by level number minus one, so level 1 reads element 0.
''' </summary>
Public Class ChainRxnConstants
    Public Shared ReadOnly MAX_X As Integer = 500
    Public Shared ReadOnly MAX_Y As Integer = 400
    Public Shared ReadOnly STRAAL_BAL As Integer = 5
    Public Shared ReadOnly STRAAL_EXPLOSIE As Integer = 40
    Public Shared ReadOnly TUSSENRUIMTE As Integer = 50
    Public Shared ReadOnly DEFAULT_TTL As Integer = 80
    Public Shared ReadOnly CHN_RXN_LEVELS() As ChainRxnLevel = {
        New ChainRxnLevel(1, 1, 5),
        New ChainRxnLevel(2, 2, 10),
        New ChainRxnLevel(3, 4, 15),
        New ChainRxnLevel(4, 6, 20),
        New ChainRxnLevel(5, 10, 25),
        New ChainRxnLevel(6, 15, 30),
        New ChainRxnLevel(7, 18, 35),
        New ChainRxnLevel(8, 22, 40),
        New ChainRxnLevel(9, 30, 45),
        New ChainRxnLevel(10, 37, 50),
        New ChainRxnLevel(11, 48, 55),
        New ChainRxnLevel(12, 54, 60)
    }
    Public Shared ReadOnly LEVEL_SUCCESS As Integer = 0
    Public Shared ReadOnly LEVEL_FAILED As Integer = 1
    Public Shared ReadOnly GAME_FINISHED As Integer = 2
End Class
