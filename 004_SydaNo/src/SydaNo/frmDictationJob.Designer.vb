Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDictationJob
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblJobNumber = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblAuthor = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDepartment = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.btnStartJob = New System.Windows.Forms.Button()
        Me.btnView = New System.Windows.Forms.Button()
        Me.btnReturnJob = New System.Windows.Forms.Button()
        Me.btnEmailHD = New System.Windows.Forms.Button()
        Me.btnWithdraw = New System.Windows.Forms.Button()
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.btnAddFiles = New System.Windows.Forms.Button()
        Me.btnRemoveFiles = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.Text = "Job Number:"
        '
        'lblJobNumber
        '
        Me.lblJobNumber.Location = New System.Drawing.Point(110, 12)
        Me.lblJobNumber.Name = "lblJobNumber"
        Me.lblJobNumber.Size = New System.Drawing.Size(150, 20)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 36)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 20)
        Me.Label4.Text = "Author:"
        '
        'lblAuthor
        '
        Me.lblAuthor.Location = New System.Drawing.Point(110, 36)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.Size = New System.Drawing.Size(150, 20)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 20)
        Me.Label2.Text = "Department:"
        '
        'lblDepartment
        '
        Me.lblDepartment.Location = New System.Drawing.Point(110, 60)
        Me.lblDepartment.Name = "lblDepartment"
        Me.lblDepartment.Size = New System.Drawing.Size(250, 20)
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 84)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 20)
        Me.Label10.Text = "Email:"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(110, 84)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(250, 20)
        '
        'btnStartJob
        '
        Me.btnStartJob.Location = New System.Drawing.Point(380, 10)
        Me.btnStartJob.Name = "btnStartJob"
        Me.btnStartJob.Size = New System.Drawing.Size(110, 28)
        Me.btnStartJob.Text = "Start Job"
        '
        'btnView
        '
        Me.btnView.Location = New System.Drawing.Point(380, 44)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(110, 28)
        Me.btnView.Text = "Instructions"
        '
        'btnReturnJob
        '
        Me.btnReturnJob.Location = New System.Drawing.Point(500, 10)
        Me.btnReturnJob.Name = "btnReturnJob"
        Me.btnReturnJob.Size = New System.Drawing.Size(110, 28)
        Me.btnReturnJob.Text = "Return Job"
        '
        'btnEmailHD
        '
        Me.btnEmailHD.Location = New System.Drawing.Point(500, 44)
        Me.btnEmailHD.Name = "btnEmailHD"
        Me.btnEmailHD.Size = New System.Drawing.Size(110, 28)
        Me.btnEmailHD.Text = "Email Helpdesk"
        '
        'btnWithdraw
        '
        Me.btnWithdraw.Location = New System.Drawing.Point(620, 10)
        Me.btnWithdraw.Name = "btnWithdraw"
        Me.btnWithdraw.Size = New System.Drawing.Size(110, 28)
        Me.btnWithdraw.Text = "Withdraw"
        '
        'lstFiles
        '
        Me.lstFiles.Location = New System.Drawing.Point(12, 120)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(480, 120)
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Location = New System.Drawing.Point(500, 120)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(110, 28)
        Me.btnAddFiles.Text = "Add Files"
        '
        'btnRemoveFiles
        '
        Me.btnRemoveFiles.Location = New System.Drawing.Point(500, 154)
        Me.btnRemoveFiles.Name = "btnRemoveFiles"
        Me.btnRemoveFiles.Size = New System.Drawing.Size(110, 28)
        Me.btnRemoveFiles.Text = "Remove File"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(500, 188)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(110, 28)
        Me.btnClear.Text = "Clear"
        '
        'DataGridView2
        '
        Me.DataGridView2.Location = New System.Drawing.Point(12, 250)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(600, 100)
        Me.DataGridView2.Columns.Add("File", "File")
        Me.OpenFileDialog1.Multiselect = True
        '
        'frmDictationJob
        '
        Me.ClientSize = New System.Drawing.Size(744, 362)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblJobNumber)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblAuthor)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblDepartment)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.btnStartJob)
        Me.Controls.Add(Me.btnView)
        Me.Controls.Add(Me.btnReturnJob)
        Me.Controls.Add(Me.btnEmailHD)
        Me.Controls.Add(Me.btnWithdraw)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.btnRemoveFiles)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.DataGridView2)
        Me.Name = "frmDictationJob"
        Me.Text = "SydaNo"
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents btnEmailHD As System.Windows.Forms.Button
    Friend WithEvents btnVideo As System.Windows.Forms.Button
    Friend WithEvents btnContrast As System.Windows.Forms.Button
    Friend WithEvents lblJobReference As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents lblDepartmentInstructions As TextBox
    Friend WithEvents lblAuthorInstructions As TextBox
    Friend WithEvents lblTypistID As Label
    Friend WithEvents txtCC As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btnView As Button
    Friend WithEvents btnWithdraw As Button
    Friend WithEvents lstFiles As ListBox
    Friend WithEvents btnClear As Button
    Friend WithEvents txtEmail As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents lblContactNumber As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents lblDepartment As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents btnRemoveFiles As Button
    Friend WithEvents btnAddFiles As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lblJobNumber As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblAuthor As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents btnReturnJob As Button
    Friend WithEvents FileSystemWatcher1 As IO.FileSystemWatcher
    Friend WithEvents btnStartJob As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label17 As Label
End Class
End Namespace
