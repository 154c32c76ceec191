Partial Public Class Form1

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SLE4442WriteMainBtn As System.Windows.Forms.Button
    Friend WithEvents ConnectBtn As System.Windows.Forms.Button
    Friend WithEvents DisconnectBtn As System.Windows.Forms.Button
    Friend WithEvents SLE4442Verify As System.Windows.Forms.Button
    Friend WithEvents ReaderBox As System.Windows.Forms.ComboBox
    Friend WithEvents ExitBtn As System.Windows.Forms.Button
    Friend WithEvents ReturnData As System.Windows.Forms.TextBox
    Friend WithEvents StatusLab As System.Windows.Forms.Label
    Friend WithEvents SLE4442ReadMainBtn As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ConnectBtn = New System.Windows.Forms.Button()
        Me.ReaderBox = New System.Windows.Forms.ComboBox()
        Me.DisconnectBtn = New System.Windows.Forms.Button()
        Me.ExitBtn = New System.Windows.Forms.Button()
        Me.ReturnData = New System.Windows.Forms.TextBox()
        Me.StatusLab = New System.Windows.Forms.Label()
        Me.SLE4442Verify = New System.Windows.Forms.Button()
        Me.SLE4442ReadMainBtn = New System.Windows.Forms.Button()
        Me.SLE4442WriteMainBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ConnectBtn
        '
        Me.ConnectBtn.Location = New System.Drawing.Point(24, 48)
        Me.ConnectBtn.Name = "ConnectBtn"
        Me.ConnectBtn.Size = New System.Drawing.Size(112, 40)
        Me.ConnectBtn.TabIndex = 0
        Me.ConnectBtn.Text = "Connect"
        '
        'ReaderBox
        '
        Me.ReaderBox.Location = New System.Drawing.Point(24, 16)
        Me.ReaderBox.Name = "ReaderBox"
        Me.ReaderBox.Size = New System.Drawing.Size(368, 20)
        Me.ReaderBox.TabIndex = 1
        '
        'DisconnectBtn
        '
        Me.DisconnectBtn.Location = New System.Drawing.Point(152, 48)
        Me.DisconnectBtn.Name = "DisconnectBtn"
        Me.DisconnectBtn.Size = New System.Drawing.Size(120, 40)
        Me.DisconnectBtn.TabIndex = 2
        Me.DisconnectBtn.Text = "Disconnect"
        '
        'ExitBtn
        '
        Me.ExitBtn.Location = New System.Drawing.Point(296, 48)
        Me.ExitBtn.Name = "ExitBtn"
        Me.ExitBtn.Size = New System.Drawing.Size(96, 40)
        Me.ExitBtn.TabIndex = 3
        Me.ExitBtn.Text = "Exit"
        '
        'ReturnData
        '
        Me.ReturnData.Location = New System.Drawing.Point(24, 224)
        Me.ReturnData.Multiline = True
        Me.ReturnData.Name = "ReturnData"
        Me.ReturnData.Size = New System.Drawing.Size(536, 120)
        Me.ReturnData.TabIndex = 4
        Me.ReturnData.Text = ""
        '
        'StatusLab
        '
        Me.StatusLab.Location = New System.Drawing.Point(24, 200)
        Me.StatusLab.Name = "StatusLab"
        Me.StatusLab.Size = New System.Drawing.Size(88, 24)
        Me.StatusLab.TabIndex = 5
        Me.StatusLab.Text = "Status : Unknown"
        '
        'SLE4442Verify
        '
        Me.SLE4442Verify.Location = New System.Drawing.Point(24, 104)
        Me.SLE4442Verify.Name = "SLE4442Verify"
        Me.SLE4442Verify.Size = New System.Drawing.Size(112, 40)
        Me.SLE4442Verify.TabIndex = 6
        Me.SLE4442Verify.Text = "SLE4442Verify"
        '
        'SLE4442ReadMainBtn
        '
        Me.SLE4442ReadMainBtn.Location = New System.Drawing.Point(144, 104)
        Me.SLE4442ReadMainBtn.Name = "SLE4442ReadMainBtn"
        Me.SLE4442ReadMainBtn.Size = New System.Drawing.Size(144, 40)
        Me.SLE4442ReadMainBtn.TabIndex = 7
        Me.SLE4442ReadMainBtn.Text = "SLE4442ReadMainBtn"
        '
        'SLE4442WriteMainBtn
        '
        Me.SLE4442WriteMainBtn.Location = New System.Drawing.Point(296, 104)
        Me.SLE4442WriteMainBtn.Name = "SLE4442WriteMainBtn"
        Me.SLE4442WriteMainBtn.Size = New System.Drawing.Size(144, 40)
        Me.SLE4442WriteMainBtn.TabIndex = 8
        Me.SLE4442WriteMainBtn.Text = "SLE4442WriteMain"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(608, 365)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SLE4442WriteMainBtn, Me.SLE4442ReadMainBtn, Me.SLE4442Verify, Me.StatusLab, Me.ReturnData, Me.ExitBtn, Me.DisconnectBtn, Me.ReaderBox, Me.ConnectBtn})
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
