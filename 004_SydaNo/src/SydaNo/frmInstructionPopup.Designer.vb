Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmInstructionPopup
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInstructionPopup))
        Me.lblDepartmentInstructions = New System.Windows.Forms.TextBox()
        Me.lblAuthorInstructions = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDepartmentInstructions
        '
        Me.lblDepartmentInstructions.BackColor = System.Drawing.Color.PapayaWhip
        Me.lblDepartmentInstructions.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.lblDepartmentInstructions.Location = New System.Drawing.Point(2, 198)
        Me.lblDepartmentInstructions.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.lblDepartmentInstructions.Multiline = True
        Me.lblDepartmentInstructions.Name = "lblDepartmentInstructions"
        Me.lblDepartmentInstructions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblDepartmentInstructions.Size = New System.Drawing.Size(1256, 442)
        Me.lblDepartmentInstructions.TabIndex = 100
        Me.lblDepartmentInstructions.Text = "<Department Instructions>"
        '
        'lblAuthorInstructions
        '
        Me.lblAuthorInstructions.BackColor = System.Drawing.Color.PapayaWhip
        Me.lblAuthorInstructions.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblAuthorInstructions.ForeColor = System.Drawing.Color.Blue
        Me.lblAuthorInstructions.Location = New System.Drawing.Point(2, 28)
        Me.lblAuthorInstructions.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.lblAuthorInstructions.Multiline = True
        Me.lblAuthorInstructions.Name = "lblAuthorInstructions"
        Me.lblAuthorInstructions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblAuthorInstructions.Size = New System.Drawing.Size(1256, 143)
        Me.lblAuthorInstructions.TabIndex = 99
        Me.lblAuthorInstructions.Text = "<Author Instructions>                                                                                                                                                                             "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 15.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label6.Location = New System.Drawing.Point(2, 166)
        Me.Label6.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(312, 30)
        Me.Label6.TabIndex = 98
        Me.Label6.Text = "DEPARTMENT INSTRUCTIONS"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 15.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label5.Location = New System.Drawing.Point(2, -4)
        Me.Label5.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(261, 30)
        Me.Label5.TabIndex = 97
        Me.Label5.Text = "AUTHOR INSTRUCTIONS"
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.LightCoral
        Me.btnNext.Font = New System.Drawing.Font("Segoe UI", 15.75!)
        Me.btnNext.Location = New System.Drawing.Point(2, 645)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(1256, 105)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'frmInstructionPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1274, 530)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lblDepartmentInstructions)
        Me.Controls.Add(Me.lblAuthorInstructions)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInstructionPopup"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CHECK INSTRUCTIONS"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblDepartmentInstructions As TextBox
    Friend WithEvents lblAuthorInstructions As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btnNext As Button
End Class
End Namespace
