Namespace RalteTia_Plus
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReturnJob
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReturnJob))
        Me.lblCheck = New System.Windows.Forms.Label()
        Me.btnClarify = New System.Windows.Forms.Button()
        Me.lblAttachCount = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkSignNoReturn = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chkChangeEmail = New System.Windows.Forms.CheckBox()
        Me.lblReturnNotification = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.txtBody = New System.Windows.Forms.TextBox()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.txtCC = New System.Windows.Forms.TextBox()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkSpire = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCheck
        '
        Me.lblCheck.AutoSize = True
        Me.lblCheck.BackColor = System.Drawing.Color.Pink
        Me.lblCheck.Location = New System.Drawing.Point(449, 58)
        Me.lblCheck.Name = "lblCheck"
        Me.lblCheck.Size = New System.Drawing.Size(350, 15)
        Me.lblCheck.TabIndex = 47
        Me.lblCheck.Text = "Your jobs are currently being forwarded to Helpdesk for checking"
        Me.lblCheck.Visible = False
        '
        'btnClarify
        '
        Me.btnClarify.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.btnClarify.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.btnClarify.Location = New System.Drawing.Point(713, 317)
        Me.btnClarify.Name = "btnClarify"
        Me.btnClarify.Size = New System.Drawing.Size(75, 72)
        Me.btnClarify.TabIndex = 45
        Me.btnClarify.Text = "Add Clarify Text"
        Me.btnClarify.UseVisualStyleBackColor = False
        '
        'lblAttachCount
        '
        Me.lblAttachCount.AutoSize = True
        Me.lblAttachCount.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.lblAttachCount.Location = New System.Drawing.Point(198, 274)
        Me.lblAttachCount.Name = "lblAttachCount"
        Me.lblAttachCount.Size = New System.Drawing.Size(136, 21)
        Me.lblAttachCount.TabIndex = 44
        Me.lblAttachCount.Text = "Attachment Count"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 2)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(440, 84)
        Me.PictureBox1.TabIndex = 43
        Me.PictureBox1.TabStop = False
        '
        'chkSignNoReturn
        '
        Me.chkSignNoReturn.AutoSize = True
        Me.chkSignNoReturn.Location = New System.Drawing.Point(198, 222)
        Me.chkSignNoReturn.Name = "chkSignNoReturn"
        Me.chkSignNoReturn.Size = New System.Drawing.Size(338, 19)
        Me.chkSignNoReturn.TabIndex = 42
        Me.chkSignNoReturn.Text = "Sign off the workflow but DONT send an email to the client"
        Me.chkSignNoReturn.UseVisualStyleBackColor = True
        '
        'chkChangeEmail
        '
        Me.chkChangeEmail.AutoSize = True
        Me.chkChangeEmail.Location = New System.Drawing.Point(198, 197)
        Me.chkChangeEmail.Name = "chkChangeEmail"
        Me.chkChangeEmail.Size = New System.Drawing.Size(185, 19)
        Me.chkChangeEmail.TabIndex = 46
        Me.chkChangeEmail.Text = "Change Default Email Address"
        Me.chkChangeEmail.UseVisualStyleBackColor = True
        '
        'lblReturnNotification
        '
        Me.lblReturnNotification.AutoSize = True
        Me.lblReturnNotification.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.lblReturnNotification.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblReturnNotification.Location = New System.Drawing.Point(229, 529)
        Me.lblReturnNotification.Name = "lblReturnNotification"
        Me.lblReturnNotification.Size = New System.Drawing.Size(152, 25)
        Me.lblReturnNotification.TabIndex = 41
        Me.lblReturnNotification.Text = "                            "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Label5.Location = New System.Drawing.Point(54, 317)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 25)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "Body"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Label4.Location = New System.Drawing.Point(54, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 25)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "Subject:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Label3.Location = New System.Drawing.Point(54, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 25)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "CC:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Label2.Location = New System.Drawing.Point(54, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 25)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "To:"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.btnCancel.Location = New System.Drawing.Point(34, 519)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(129, 49)
        Me.btnCancel.TabIndex = 36
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnSend
        '
        Me.btnSend.BackColor = System.Drawing.Color.LightCoral
        Me.btnSend.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.btnSend.Location = New System.Drawing.Point(643, 519)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(129, 49)
        Me.btnSend.TabIndex = 35
        Me.btnSend.Text = "&Send"
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'txtBody
        '
        Me.txtBody.Location = New System.Drawing.Point(198, 317)
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "txtBody"
        Me.txtBody.Size = New System.Drawing.Size(499, 190)
        Me.txtBody.TabIndex = 31
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(198, 168)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(499, 23)
        Me.txtSubject.TabIndex = 33
        '
        'txtCC
        '
        Me.txtCC.Enabled = False
        Me.txtCC.Location = New System.Drawing.Point(198, 128)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(499, 23)
        Me.txtCC.TabIndex = 32
        '
        'txtTo
        '
        Me.txtTo.Enabled = False
        Me.txtTo.Location = New System.Drawing.Point(198, 90)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(499, 23)
        Me.txtTo.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Light", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Label1.Location = New System.Drawing.Point(533, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(164, 45)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Return Job"
        '
        'chkSpire
        '
        Me.chkSpire.AutoSize = True
        Me.chkSpire.BackColor = System.Drawing.Color.GreenYellow
        Me.chkSpire.Location = New System.Drawing.Point(198, 247)
        Me.chkSpire.Name = "chkSpire"
        Me.chkSpire.Size = New System.Drawing.Size(188, 19)
        Me.chkSpire.TabIndex = 48
        Me.chkSpire.Text = "Return audio to Spire, Unclears"
        Me.chkSpire.UseVisualStyleBackColor = False
        Me.chkSpire.Visible = False
        '
        'frmReturnJob
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(810, 576)
        Me.Controls.Add(Me.chkSpire)
        Me.Controls.Add(Me.lblCheck)
        Me.Controls.Add(Me.btnClarify)
        Me.Controls.Add(Me.lblAttachCount)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.chkSignNoReturn)
        Me.Controls.Add(Me.chkChangeEmail)
        Me.Controls.Add(Me.lblReturnNotification)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.txtBody)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.txtCC)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmReturnJob"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Return Job"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblCheck As Label
    Friend WithEvents btnClarify As Button
    Friend WithEvents lblAttachCount As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents chkSignNoReturn As CheckBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents chkChangeEmail As CheckBox
    Friend WithEvents lblReturnNotification As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSend As Button
    Friend WithEvents txtBody As TextBox
    Friend WithEvents txtSubject As TextBox
    Friend WithEvents txtCC As TextBox
    Friend WithEvents txtTo As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents chkSpire As CheckBox
End Class
End Namespace
