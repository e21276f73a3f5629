Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmailHelpdesk
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmailHelpdesk))
        rdQuery = New RadioButton()
        rdCheck = New RadioButton()
        lnkPoorAudio = New LinkLabel()
        lnkOther = New LinkLabel()
        lnkUnclears = New LinkLabel()
        Label3 = New Label()
        lnkDDInstruction = New LinkLabel()
        lblAuthor = New Label()
        lblJobNumber = New Label()
        Label2 = New Label()
        Label1 = New Label()
        txtQuery = New TextBox()
        btnClose = New Button()
        btnSend = New Button()
        FileSystemWatcher1 = New IO.FileSystemWatcher()
        OpenFileDialog1 = New OpenFileDialog()
        lstFiles = New ListBox()
        btnClear = New Button()
        btnRemoveFiles = New Button()
        btnAddFiles = New Button()
        CType(FileSystemWatcher1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' rdQuery
        ' 
        rdQuery.AutoSize = True
        rdQuery.Location = New Point(677, 56)
        rdQuery.Margin = New Padding(3, 4, 3, 4)
        rdQuery.Name = "rdQuery"
        rdQuery.Size = New Size(69, 24)
        rdQuery.TabIndex = 28
        rdQuery.Text = "Query"
        rdQuery.UseVisualStyleBackColor = True
        ' 
        ' rdCheck
        ' 
        rdCheck.AutoSize = True
        rdCheck.Location = New Point(677, 16)
        rdCheck.Margin = New Padding(3, 4, 3, 4)
        rdCheck.Name = "rdCheck"
        rdCheck.Size = New Size(90, 24)
        rdCheck.TabIndex = 27
        rdCheck.Text = "Checking"
        rdCheck.UseVisualStyleBackColor = True
        ' 
        ' lnkPoorAudio
        ' 
        lnkPoorAudio.AutoSize = True
        lnkPoorAudio.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        lnkPoorAudio.Location = New Point(366, 127)
        lnkPoorAudio.Name = "lnkPoorAudio"
        lnkPoorAudio.Size = New Size(215, 28)
        lnkPoorAudio.TabIndex = 26
        lnkPoorAudio.TabStop = True
        lnkPoorAudio.Text = "Poor Quality Recording"
        ' 
        ' lnkOther
        ' 
        lnkOther.AutoSize = True
        lnkOther.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        lnkOther.Location = New Point(677, 127)
        lnkOther.Name = "lnkOther"
        lnkOther.Size = New Size(62, 28)
        lnkOther.TabIndex = 25
        lnkOther.TabStop = True
        lnkOther.Text = "Other"
        ' 
        ' lnkUnclears
        ' 
        lnkUnclears.AutoSize = True
        lnkUnclears.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        lnkUnclears.Location = New Point(234, 127)
        lnkUnclears.Name = "lnkUnclears"
        lnkUnclears.Size = New Size(86, 28)
        lnkUnclears.TabIndex = 24
        lnkUnclears.TabStop = True
        lnkUnclears.Text = "Unclears"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold, GraphicsUnit.Point)
        Label3.Location = New Point(40, 89)
        Label3.Name = "Label3"
        Label3.Size = New Size(83, 28)
        Label3.TabIndex = 23
        Label3.Text = "Presets:"
        ' 
        ' lnkDDInstruction
        ' 
        lnkDDInstruction.AutoSize = True
        lnkDDInstruction.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        lnkDDInstruction.Location = New Point(40, 127)
        lnkDDInstruction.Name = "lnkDDInstruction"
        lnkDDInstruction.Size = New Size(152, 28)
        lnkDDInstruction.TabIndex = 22
        lnkDDInstruction.TabStop = True
        lnkDDInstruction.Text = "DD+ Instruction"
        ' 
        ' lblAuthor
        ' 
        lblAuthor.AutoSize = True
        lblAuthor.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold, GraphicsUnit.Point)
        lblAuthor.Location = New Point(234, 49)
        lblAuthor.Name = "lblAuthor"
        lblAuthor.Size = New Size(20, 28)
        lblAuthor.TabIndex = 21
        lblAuthor.Text = "-"
        ' 
        ' lblJobNumber
        ' 
        lblJobNumber.AutoSize = True
        lblJobNumber.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold, GraphicsUnit.Point)
        lblJobNumber.Location = New Point(234, 9)
        lblJobNumber.Name = "lblJobNumber"
        lblJobNumber.Size = New Size(20, 28)
        lblJobNumber.TabIndex = 20
        lblJobNumber.Text = "-"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold, GraphicsUnit.Point)
        Label2.Location = New Point(40, 49)
        Label2.Name = "Label2"
        Label2.Size = New Size(81, 28)
        Label2.TabIndex = 19
        Label2.Text = "Author:"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold, GraphicsUnit.Point)
        Label1.Location = New Point(40, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(131, 28)
        Label1.TabIndex = 18
        Label1.Text = "Job Number:"
        ' 
        ' txtQuery
        ' 
        txtQuery.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        txtQuery.Location = New Point(24, 172)
        txtQuery.Margin = New Padding(3, 4, 3, 4)
        txtQuery.Multiline = True
        txtQuery.Name = "txtQuery"
        txtQuery.Size = New Size(851, 345)
        txtQuery.TabIndex = 17
        ' 
        ' btnClose
        ' 
        btnClose.BackColor = Color.LightSteelBlue
        btnClose.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        btnClose.Location = New Point(738, 676)
        btnClose.Margin = New Padding(3, 4, 3, 4)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(137, 59)
        btnClose.TabIndex = 16
        btnClose.Text = "Close"
        btnClose.UseVisualStyleBackColor = False
        ' 
        ' btnSend
        ' 
        btnSend.BackColor = Color.LightSteelBlue
        btnSend.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        btnSend.Location = New Point(24, 676)
        btnSend.Margin = New Padding(3, 4, 3, 4)
        btnSend.Name = "btnSend"
        btnSend.Size = New Size(198, 59)
        btnSend.TabIndex = 15
        btnSend.Text = "Send"
        btnSend.UseVisualStyleBackColor = False
        ' 
        ' FileSystemWatcher1
        ' 
        FileSystemWatcher1.EnableRaisingEvents = True
        FileSystemWatcher1.SynchronizingObject = Me
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        OpenFileDialog1.Multiselect = True
        ' 
        ' lstFiles
        ' 
        lstFiles.BackColor = SystemColors.GradientActiveCaption
        lstFiles.BorderStyle = BorderStyle.FixedSingle
        lstFiles.Font = New Font("Segoe UI", 11.25F, FontStyle.Regular, GraphicsUnit.Point)
        lstFiles.FormattingEnabled = True
        lstFiles.ItemHeight = 25
        lstFiles.Location = New Point(24, 542)
        lstFiles.Margin = New Padding(5)
        lstFiles.Name = "lstFiles"
        lstFiles.Size = New Size(851, 102)
        lstFiles.TabIndex = 91
        ' 
        ' btnClear
        ' 
        btnClear.BackColor = SystemColors.GradientActiveCaption
        btnClear.FlatStyle = FlatStyle.Popup
        btnClear.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        btnClear.Location = New Point(546, 676)
        btnClear.Margin = New Padding(5)
        btnClear.Name = "btnClear"
        btnClear.Size = New Size(184, 59)
        btnClear.TabIndex = 19
        btnClear.Text = "Re&move All Files"
        btnClear.UseVisualStyleBackColor = False
        btnClear.Visible = False
        ' 
        ' btnRemoveFiles
        ' 
        btnRemoveFiles.BackColor = SystemColors.GradientActiveCaption
        btnRemoveFiles.FlatStyle = FlatStyle.Popup
        btnRemoveFiles.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        btnRemoveFiles.Location = New Point(383, 676)
        btnRemoveFiles.Margin = New Padding(5)
        btnRemoveFiles.Name = "btnRemoveFiles"
        btnRemoveFiles.Size = New Size(153, 59)
        btnRemoveFiles.TabIndex = 18
        btnRemoveFiles.Text = "R&emove File"
        btnRemoveFiles.UseVisualStyleBackColor = False
        btnRemoveFiles.Visible = False
        ' 
        ' btnAddFiles
        ' 
        btnAddFiles.BackColor = SystemColors.GradientActiveCaption
        btnAddFiles.FlatStyle = FlatStyle.Popup
        btnAddFiles.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        btnAddFiles.Location = New Point(230, 676)
        btnAddFiles.Margin = New Padding(5)
        btnAddFiles.Name = "btnAddFiles"
        btnAddFiles.Size = New Size(143, 59)
        btnAddFiles.TabIndex = 17
        btnAddFiles.Text = "&Add Files"
        btnAddFiles.UseVisualStyleBackColor = False
        btnAddFiles.Visible = False
        ' 
        ' frmEmailHelpdesk
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        ClientSize = New Size(914, 775)
        Controls.Add(btnClear)
        Controls.Add(btnRemoveFiles)
        Controls.Add(btnAddFiles)
        Controls.Add(lstFiles)
        Controls.Add(rdQuery)
        Controls.Add(rdCheck)
        Controls.Add(lnkPoorAudio)
        Controls.Add(lnkOther)
        Controls.Add(lnkUnclears)
        Controls.Add(Label3)
        Controls.Add(lnkDDInstruction)
        Controls.Add(lblAuthor)
        Controls.Add(lblJobNumber)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Controls.Add(txtQuery)
        Controls.Add(btnClose)
        Controls.Add(btnSend)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Margin = New Padding(3, 4, 3, 4)
        Name = "frmEmailHelpdesk"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Send  job to Helpdesk"
        CType(FileSystemWatcher1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents rdQuery As RadioButton
    Friend WithEvents rdCheck As RadioButton
    Friend WithEvents lnkPoorAudio As LinkLabel
    Friend WithEvents lnkOther As LinkLabel
    Friend WithEvents lnkUnclears As LinkLabel
    Friend WithEvents Label3 As Label
    Friend WithEvents lnkDDInstruction As LinkLabel
    Friend WithEvents lblAuthor As Label
    Friend WithEvents lblJobNumber As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtQuery As TextBox
    Friend WithEvents btnClose As Button
    Friend WithEvents btnSend As Button
    Friend WithEvents FileSystemWatcher1 As IO.FileSystemWatcher
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents lstFiles As ListBox
    Friend WithEvents btnClear As Button
    Friend WithEvents btnRemoveFiles As Button
    Friend WithEvents btnAddFiles As Button
End Class
End Namespace
