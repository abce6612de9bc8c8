' Windows form that starts the UniDAQ driver on load and ends the program if that fails. Each of
' two buttons finds a board number from a card ID typed by the user, writes a fixed value to a
' digital output port, reads that port's digital input back, and shows it in hex along with the
' board number. wRtn holds the return code of the latest driver call. The exit button closes the
' driver before closing the form.
Imports UniDAQ

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim wRtn As UShort
    Public wTotalBoards As UShort

    Dim sGetCardInfo As IXUD_CARD_INFO
    Dim sGetDevInfo As IXUD_DEVICE_INFO
    Dim wBoardNo As UShort

    Dim wBoardNo_DA4U_A As Integer
    Dim wBoardNo_DA4U_B As Integer


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' wTotalBoards is passed by reference to receive the board count; any nonzero code stops
        ' the whole application through End.
        wRtn = Ixud_DriverInit(wTotalBoards)

        If wRtn <> 0 Then
            MsgBox("Driver Initial Error!!Error Code:" & Str(wRtn), , )
            End
        End If

    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        wRtn = Ixud_DriverClose()

        Me.Close()

    End Sub
    Private Sub btnActive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActive.Click
        Dim wGetVal As Long

        ' CInt throws if the text box does not hold a number.
        wRtn = Ixud_GetBoardNoByCardID(wBoardNo_DA4U_A, &H800400, CInt(tbxCardIDA.Text))


        If wRtn <> 0 Then
            MsgBox("GetBoardNoByCardID Error!!Error Code:" & wRtn, , )
            Exit Sub
        End If

        wRtn = Ixud_WriteDO(wBoardNo_DA4U_A, CInt(tbxAPort.Text), &HA)
        wRtn = Ixud_ReadDI(wBoardNo_DA4U_A, CInt(tbxAPort.Text), wGetVal)
        If wRtn <> 0 Then
            MsgBox("ReadDI Error!!Error Code:" & wRtn, , )
            Exit Sub
        End If
        ' Hex shows the value in hexadecimal, so 10 reads as "A".
        tbxAVal.Text = Hex(wGetVal)

        BoardNo1.Text = wBoardNo_DA4U_A
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim wGetVal As Long

        wRtn = Ixud_GetBoardNoByCardID(wBoardNo_DA4U_B, &H800400, CInt(tbxCardIDB.Text))

        If wRtn <> 0 Then
            MsgBox("GetBoardNoByCardID Error!!Error Code:" & wRtn, , )
            Exit Sub
        End If

        ' This repeats btnActive_Click for the second card, writing hex B (11) instead of hex A.
        wRtn = Ixud_WriteDO(wBoardNo_DA4U_B, CInt(tbxBPort.Text), &HB)
        wRtn = Ixud_ReadDI(wBoardNo_DA4U_B, CInt(tbxBPort.Text), wGetVal)
        If wRtn <> 0 Then
            MsgBox("ReadDI Error!!Error Code:" & wRtn, , )
            Exit Sub
        End If
        tbxBVal.Text = Hex(wGetVal)

        BoardNo2.Text = wBoardNo_DA4U_B
    End Sub
End Class
