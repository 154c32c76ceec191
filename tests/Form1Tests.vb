' Drives Form1 as a user does: shows it, clicks its buttons, reads its log and the card file
' that the stand-in for casmcard.dll (stubs/) keeps as the card in the reader.
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly CardPath As String = Path.GetTempFileName()
    Private ReadOnly Window As New Form1()
    Private WithEvents Closer As New Timer With {.Interval = 100}

    Public Sub New()
        WriteCard(&HFF)
        Environment.SetEnvironmentVariable("CASMCARD_CARD", CardPath)
        Window.Show()
        Closer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Closer.Dispose()
        Window.Dispose()
        File.Delete(CardPath)
    End Sub

    ' Connect always shows a message box, and a failed Verify does: they are closed as a user
    ' closes them.
    Private Sub Closer_Tick(sender As Object, e As EventArgs) Handles Closer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If box IsNot Window Then box.Close()
        Next
    End Sub

    ' 256 bytes of main memory (bytes 80 to 96 are 0 to 16), then the error counter with its
    ' three tries and the PSC.
    Private Sub WriteCard(psc As Byte)
        Dim card(259) As Byte
        For i = 0 To 255
            card(i) = CByte(i Mod 80)
        Next
        card(256) = 7
        card(257) = psc : card(258) = psc : card(259) = psc
        File.WriteAllBytes(CardPath, card)
    End Sub

    Private Function Log() As String
        Return Window.ReturnData.Text
    End Function

    <Fact>
    Public Sub StartEstablishesContextAndNamesTheReader()
        Assert.Contains("Establish Context Success", Log())
        Assert.Equal("CASTLES EZ100PU 0", Window.ReaderBox.Text)
    End Sub

    <Fact>
    Public Sub ConnectFindsTheMemoryCard()
        Window.ConnectBtn.PerformClick()
        Assert.Contains("Connected to the card Success", Log())
        Assert.Contains("The card is a memory card", Log())
    End Sub

    <Fact>
    Public Sub ConnectToAnUnknownReaderLogsNothing()
        Window.ReaderBox.Text = "No such reader"
        Window.ConnectBtn.PerformClick()
        Assert.DoesNotContain("Connected", Log())
    End Sub

    <Fact>
    Public Sub DisconnectAfterConnect()
        Window.ConnectBtn.PerformClick()
        Window.DisconnectBtn.PerformClick()
        Assert.Contains("Disconnected to the card Success", Log())
    End Sub

    <Fact>
    Public Sub DisconnectWithoutConnectFails()
        Window.DisconnectBtn.PerformClick()
        Assert.Contains("Disconnected to the card Fail", Log())
    End Sub

    <Fact>
    Public Sub VerifyPresentsThePsc()
        Window.ConnectBtn.PerformClick()
        Window.SLE4442Verify.PerformClick()
        Assert.Contains("SLE4442Verify Success", Log())
    End Sub

    <Fact>
    Public Sub VerifyWithAnotherPscFailsAndCostsATry()
        WriteCard(&H12)
        Window.ConnectBtn.PerformClick()
        Window.SLE4442Verify.PerformClick()
        Assert.Contains("SLE4442Verify Fail", Log())
        Assert.Equal(6, File.ReadAllBytes(CardPath)(256))
    End Sub

    <Fact>
    Public Sub ReadThenWriteLowersEachByte()
        Window.ConnectBtn.PerformClick()
        Window.SLE4442Verify.PerformClick()
        Window.SLE4442ReadMainBtn.PerformClick()
        Window.SLE4442WriteMainBtn.PerformClick()
        Assert.Contains("SLE4442 Read Main Memory Success", Log())
        Assert.Contains("SLE4442 Write Main Memory Success", Log())
        Dim card = File.ReadAllBytes(CardPath)
        Assert.Equal(&HFF, card(80))
        For i = 81 To 95
            Assert.Equal(i - 81, card(i))
        Next
        Assert.Equal(16, card(96))
    End Sub

    <Fact>
    Public Sub WriteWithoutVerifyLeavesTheCard()
        Dim before = File.ReadAllBytes(CardPath)
        Window.ConnectBtn.PerformClick()
        Window.SLE4442ReadMainBtn.PerformClick()
        Window.SLE4442WriteMainBtn.PerformClick()
        Assert.Contains("SLE4442 Write Main Memory Fail", Log())
        Assert.Equal(before, File.ReadAllBytes(CardPath))
    End Sub

    ' End ends the process, so the program is started on its own and its Exit button clicked; the
    ' tests' own window is closed first, so that the program's is the one found.
    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim button = Window.ExitBtn
        Dim x = button.Left + button.Width \ 2, y = button.Top + button.Height \ 2
        Window.Close()
        Application.DoEvents()
        Dim program = Process.Start("mono", """" & GetType(Form1).Assembly.Location & """")
        Dim xdotool = Process.Start("xdotool", "search --sync --onlyvisible --name ^Form1$ " &
                                    "mousemove --window %1 " & x & " " & y & " click 1")
        Try
            Assert.True(program.WaitForExit(30000))
        Finally
            If Not program.HasExited Then program.Kill()
            If Not xdotool.HasExited Then xdotool.Kill()
        End Try
    End Sub
End Class
