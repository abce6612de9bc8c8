' Drives the real Form1 as a user does, on the stand-in driver with card ID 1 installed second.
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly form As DIO_By_CardID_SameCard.Form1

    Public Sub New()
        Environment.SetEnvironmentVariable("DAQ_BOARDS", "800400:2,800400:1")
        form = New DIO_By_CardID_SameCard.Form1()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Find(name As String) As Control
        ' Searches nested containers too and takes the first match, so a missing name throws
        ' rather than returning Nothing.
        Return form.Controls.Find(name, True)(0)
    End Function

    <Fact>
    Public Sub StartOpensTheWindowWithTheInstalledCards()
        Assert.True(form.Visible)
        Assert.Equal(2US, form.wTotalBoards)
    End Sub

    <Fact>
    Public Sub CardAReadsBackAOnItsBoard()
        CType(Find("btnActive"), Button).PerformClick()
        Assert.Equal("A", Find("tbxAVal").Text)
        ' Card ID 1 is listed second in DAQ_BOARDS, hence board 1.
        Assert.Equal("1", Find("BoardNo1").Text)
    End Sub

    <Fact>
    Public Sub CardBReadsBackBOnItsBoard()
        CType(Find("Button1"), Button).PerformClick()
        Assert.Equal("B", Find("tbxBVal").Text)
        Assert.Equal("0", Find("BoardNo2").Text)
    End Sub

    <Theory>
    <InlineData("btnActive", "tbxCardIDA", "tbxAVal", "BoardNo1")>
    <InlineData("Button1", "tbxCardIDB", "tbxBVal", "BoardNo2")>
    Public Sub UnknownCardIDBringsAnErrorBoxAndDrivesNoBoard(button As String, cardID As String, value As String, boardNo As String)
        ' Card ID 5 is not installed, so the driver's board lookup fails.
        Find(cardID).Text = "5"
        Dim boxes As Integer = 0
        ' The click blocks inside a modal message box, whose message loop still fires this
        ' WinForms timer; each tick closes the first window other than the form and counts it.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms
                                        If box IsNot form Then boxes += 1 : box.Close() : Exit For
                                    Next
                                End Sub
        closer.Start()
        CType(Find(button), Button).PerformClick()
        closer.Dispose()
        Assert.Equal(1, boxes)
        Assert.Equal("0", Find(value).Text)
        Assert.Equal("", Find(boardNo).Text)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        CType(Find("btnExit"), Button).PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class
