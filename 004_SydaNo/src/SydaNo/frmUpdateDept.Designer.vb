Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmUpdateDept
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtUpdateDept = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 20)
        Me.Label1.Text = "Department instructions have been updated:"
        '
        'txtUpdateDept
        '
        Me.txtUpdateDept.Location = New System.Drawing.Point(12, 36)
        Me.txtUpdateDept.Name = "txtUpdateDept"
        Me.txtUpdateDept.Size = New System.Drawing.Size(460, 160)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(372, 206)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.Text = "Close"
        Me.txtUpdateDept.Multiline = True
        Me.txtUpdateDept.ReadOnly = True
        '
        'frmUpdateDept
        '
        Me.ClientSize = New System.Drawing.Size(484, 246)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtUpdateDept)
        Me.Controls.Add(Me.btnCancel)
        Me.Name = "frmUpdateDept"
        Me.Text = "UpdateDept"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents txtUpdateDept As TextBox
End Class
End Namespace
