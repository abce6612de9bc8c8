' Stand-in for the card driver imported as UniDAQ and for the digital I/O cards it drives,
' which cannot be had here. Written from Form1's calls alone. Each card's DO is taken as
' wired to its DI, as the form's setting notes ask, so a DI port reads back what was
' last written to the same board's DO port.
' The installed cards come from DAQ_BOARDS, for example "800400:2,800400:1": per board
' the model number in hex and the card ID; the boards are numbered 0, 1, ... in that order.

Public Module UniDAQ

    Public Structure IXUD_CARD_INFO
        Public Reserved As Integer
    End Structure

    Public Structure IXUD_DEVICE_INFO
        Public Reserved As Integer
    End Structure

    Private Const NoDriver As UShort = 1
    Private Const NoSuchBoard As UShort = 2

    Private ReadOnly Boards As New List(Of KeyValuePair(Of Integer, Integer))
    Private ReadOnly Outputs As New Dictionary(Of KeyValuePair(Of Integer, Integer), Long)

    Public Function Ixud_DriverInit(ByRef totalBoards As UShort) As UShort
        Dim setting As String = Environment.GetEnvironmentVariable("DAQ_BOARDS")
        If String.IsNullOrEmpty(setting) Then Return NoDriver

        Boards.Clear()
        Outputs.Clear()
        For Each board As String In setting.Split(","c)
            Dim parts() As String = board.Split(":"c)
            Boards.Add(New KeyValuePair(Of Integer, Integer)(Convert.ToInt32(parts(0), 16), CInt(parts(1))))
        Next
        totalBoards = CUShort(Boards.Count)
        Return 0
    End Function

    Public Function Ixud_DriverClose() As UShort
        Return 0
    End Function

    Public Function Ixud_GetBoardNoByCardID(ByRef boardNo As Integer, ByVal modelNo As Integer, ByVal cardID As Integer) As UShort
        Dim index As Integer = Boards.IndexOf(New KeyValuePair(Of Integer, Integer)(modelNo, cardID))
        If index < 0 Then Return NoSuchBoard
        boardNo = index
        Return 0
    End Function

    Public Function Ixud_WriteDO(ByVal boardNo As Integer, ByVal port As Integer, ByVal value As Long) As UShort
        If boardNo < 0 OrElse boardNo >= Boards.Count Then Return NoSuchBoard
        Outputs(New KeyValuePair(Of Integer, Integer)(boardNo, port)) = value
        Return 0
    End Function

    Public Function Ixud_ReadDI(ByVal boardNo As Integer, ByVal port As Integer, ByRef value As Long) As UShort
        If boardNo < 0 OrElse boardNo >= Boards.Count Then Return NoSuchBoard
        Outputs.TryGetValue(New KeyValuePair(Of Integer, Integer)(boardNo, port), value)
        Return 0
    End Function

End Module
