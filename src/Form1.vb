Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Form1())
    End Sub

    Private Const BUFFERSIZE = 2048
    Private Const NOREADERS = "no readers found"
    Private ReadersName As String
    Private ReadersNameLength As Long
    Private ReadersNameArray As Object
    Private ReaderCount As Integer
    Private SCARDCONTEXT As Long
    Private ReaderState As CasAPI.SCARD_READERSTATEA
    Private CurrentReaderName As String
    Private CurrentProtocol As Long
    Private CardHandle As Long
    Private CurrentCardState As Long
    Private ioRequest As CasAPI.SCARD_IO_REQUEST
    Dim Data(20) As Byte
    Private DataRead As Boolean
    '---Description : Connect to the card in the reader named in the reader box.
    '---Input parameters : None
    '---Return Value : None
    '-----------------------
    Private Sub ConnectBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectBtn.Click

        CurrentReaderName = ReaderBox.Text
        ReaderState.szReader = CurrentReaderName & Chr(0)
        ReaderState.dwCurrentState = 0
        ' Setting this to SCARD_ABSENT makes the connect branch run on every click, whatever the
        ' card's state.
        CurrentCardState = SCARD_ABSENT
        If (CurrentCardState = SCARD_ABSENT) Then
            ' the card isn't present, connect
            CurrentProtocol = 0
            If (CardHandle <> 0) Then CasDisconnect(CardHandle, SCARD_EJECT_CARD)
            CardHandle = 0
            Dim lRet As Integer
            lRet = CasConnectA(SCARDCONTEXT, CurrentReaderName, SCARD_SHARE_SHARED, SCARD_PROTOCOL_Tx, CardHandle, CurrentProtocol)
            ' Shows the raw return code in hex on every attempt, success or failure.
            MsgBox(Hex(lRet))
            If (lRet = 0) Then
                Output("Connected to the card Success")
                ' A protocol value with the &H10 bit set is logged as a memory card.
                If ((CurrentProtocol And SCARD_PROTOCOL_SYNC) <> 0) Then
                    Output("The card is a memory card")
                End If
            End If
        End If

    End Sub

    '---Description : Exit the application
    Private Sub ExitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBtn.Click
        End
    End Sub

    '---Description : Output to screen
    '       Parameters : String to display on screen
    Private Sub Output(ByVal strs As String)
        ' Appends a line each time, so the log keeps growing until the form closes.
        ReturnData.Text += strs & vbCrLf
    End Sub

    '---Description : Form is loaded.
    '   Establish context and list the card readers.
    '       Parameters : - None
    '       Returned Value : - None
    '---------------------------------------

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lRet As Integer
        SCARDCONTEXT = SCARD_SCOPE_USER
        lRet = CasEstablishContext(SCARD_SCOPE_SYSTEM, 0, 0, SCARDCONTEXT)
        If (lRet = 0) Then
            Output("Establish Context Success")
        Else
            Output("Establish Context Fail")
        End If
        ReadersName = ""
        ReadersNameLength = Len(ReadersName)


        lRet = CasListReadersA(SCARDCONTEXT, vbNullString, ReadersName, ReadersNameLength)
        ' The reader name is fixed here, not taken from the list result, so Connect uses this name
        ' unless the user edits the box.
        ReaderBox.Text = "CASTLES EZ100PU 0"


        CurrentCardState = SCARD_UNKNOWN


    End Sub

    '---Description : Not used    
    '       Parameters : -None
    '       Returned Value : -None
    '-----------------------------
    Private Sub ReaderBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReaderBox.SelectedIndexChanged

    End Sub

    '---Description : Disconnect from the card
    '       Parameters : -None
    '       Returned Value : -None
    '   Note : Close the card handle
    Private Sub DisconnectBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisconnectBtn.Click
        Dim lRet As Integer
        ' Uses the handle from the last connect. It is 0 if Connect has not yet been clicked.
        lRet = CasDisconnect(CardHandle, SCARD_EJECT_CARD)
        If (lRet = 0) Then
            Output("Disconnected to the card Success")
        Else
            Output("Disconnected to the card Fail")
        End If
    End Sub


    '---Description : SLE4442Verify---
    Private Sub SLE4442Verify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLE4442Verify.Click
        Dim lRet As Long
        Dim DataIn, DataIn1, DataIn2 As Byte

        DataIn = &HFF
        DataIn1 = &HFF
        DataIn2 = &HFF
        lRet = SLE4442_Compare_Verification_Data(CardHandle, DataIn, DataIn1, DataIn2)
        If (lRet = 0) Then
            Output("SLE4442Verify Success")
        Else
            Output("SLE4442Verify Fail")
            MsgBox(Hex(lRet))
        End If
    End Sub


    '---Description : SLE4442ReadMainBtn---
    Private Sub SLE4442ReadMainBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLE4442ReadMainBtn.Click

        Dim lRet As Long
        Dim address, length As Long
        Dim i As Integer


        ' 21 bytes, which leaves room for the 16-byte read.
        Dim Data1(20) As Byte


        length = 16
        address = 80
        lRet = SLE4442_Read_Main_Memory(CardHandle, Data1(0), address, length)
        ' The loop below uses the count from after the call, so it copies only as many bytes as
        ' the read reports.
        If (lRet = 0) Then
            Output("SLE4442 Read Main Memory Success")

            For i = 0 To length - 1
                ' Each byte read is stored one lower for the next write, so a read value of &H41
                ' is written back as &H40, and a read byte of 0 as &HFF.
                Data(i) = (Data1(i) - 1) And &HFF
            Next i
            DataRead = True
        Else
            Output("SLE4442 Read Main Memory Fail")
        End If

    End Sub

    '---Description : SLE4442WriteMain---

    Private Sub SLE4442WriteMainBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLE4442WriteMainBtn.Click

        Dim lRet As Long
        Dim address, length As Long

        length = 16
        address = 80

        ' Writes the 16 bytes left in Data by the last successful read. If no read has run, it
        ' writes nothing.
        If (Not DataRead) Then
            Output("SLE4442 Write Main Memory Fail")
            Exit Sub
        End If
        lRet = SLE4442_Update_Main_Memory(CardHandle, Data(0), address, length)
        If (lRet = 0) Then
            Output("SLE4442 Write Main Memory Success")
        Else
            Output("SLE4442 Write Main Memory Fail")
        End If
    End Sub

End Class
