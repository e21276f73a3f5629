Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmWrongDoc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblErrorMessage = New System.Windows.Forms.Label()
        Me.lblError2 = New System.Windows.Forms.Label()
        Me.lblRightNumber = New System.Windows.Forms.Label()
        Me.lblWrongNumber = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.Location = New System.Drawing.Point(12, 12)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(420, 20)
        Me.lblErrorMessage.Text = "This document does not belong to the job you have open."
        '
        'lblError2
        '
        Me.lblError2.Location = New System.Drawing.Point(12, 40)
        Me.lblError2.Name = "lblError2"
        Me.lblError2.Size = New System.Drawing.Size(420, 20)
        Me.lblError2.Text = "Please check the document and the job number before you send."
        '
        'lblRightNumber
        '
        Me.lblRightNumber.Location = New System.Drawing.Point(12, 68)
        Me.lblRightNumber.Name = "lblRightNumber"
        Me.lblRightNumber.Size = New System.Drawing.Size(420, 20)
        '
        'lblWrongNumber
        '
        Me.lblWrongNumber.Location = New System.Drawing.Point(12, 92)
        Me.lblWrongNumber.Name = "lblWrongNumber"
        Me.lblWrongNumber.Size = New System.Drawing.Size(420, 20)
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(440, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(388, 120)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.Text = "OK"
        '
        'frmWrongDoc
        '
        Me.ClientSize = New System.Drawing.Size(500, 160)
        Me.Controls.Add(Me.lblErrorMessage)
        Me.Controls.Add(Me.lblError2)
        Me.Controls.Add(Me.lblRightNumber)
        Me.Controls.Add(Me.lblWrongNumber)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "frmWrongDoc"
        Me.Text = "WrongDoc"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblRightNumber As Label
    Friend WithEvents lblWrongNumber As Label
    Friend WithEvents lblError2 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents lblErrorMessage As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
End Namespace
