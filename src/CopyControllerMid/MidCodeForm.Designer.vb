Namespace CopyControllerMid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MidCodeForm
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
        Me.lblCopyControlerVer = New System.Windows.Forms.Label()
        Me.lblMidCode = New System.Windows.Forms.Label()
        Me.txtMidCode = New System.Windows.Forms.TextBox()
        Me.lblActCode = New System.Windows.Forms.Label()
        Me.txtActCode = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblCopyControlerVer
        '
        Me.lblCopyControlerVer.AutoSize = True
        Me.lblCopyControlerVer.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyControlerVer.Location = New System.Drawing.Point(12, 12)
        Me.lblCopyControlerVer.Name = "lblCopyControlerVer"
        Me.lblCopyControlerVer.TabIndex = 0
        '
        'lblMidCode
        '
        Me.lblMidCode.AutoSize = True
        Me.lblMidCode.Location = New System.Drawing.Point(12, 47)
        Me.lblMidCode.Name = "lblMidCode"
        Me.lblMidCode.TabIndex = 1
        Me.lblMidCode.Text = "MID"
        '
        'txtMidCode
        '
        Me.txtMidCode.Location = New System.Drawing.Point(110, 44)
        Me.txtMidCode.Name = "txtMidCode"
        Me.txtMidCode.ReadOnly = True
        Me.txtMidCode.Size = New System.Drawing.Size(198, 20)
        Me.txtMidCode.TabIndex = 2
        '
        'lblActCode
        '
        Me.lblActCode.AutoSize = True
        Me.lblActCode.Location = New System.Drawing.Point(12, 73)
        Me.lblActCode.Name = "lblActCode"
        Me.lblActCode.TabIndex = 3
        Me.lblActCode.Text = "Activation code"
        '
        'txtActCode
        '
        Me.txtActCode.Location = New System.Drawing.Point(110, 70)
        Me.txtActCode.Name = "txtActCode"
        Me.txtActCode.Size = New System.Drawing.Size(198, 20)
        Me.txtActCode.TabIndex = 4
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(233, 100)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "OK"
        '
        'MidCodeForm
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 135)
        Me.Controls.Add(Me.lblCopyControlerVer)
        Me.Controls.Add(Me.lblMidCode)
        Me.Controls.Add(Me.txtMidCode)
        Me.Controls.Add(Me.lblActCode)
        Me.Controls.Add(Me.txtActCode)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "MidCodeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCopyControlerVer As System.Windows.Forms.Label
    Friend WithEvents lblMidCode As System.Windows.Forms.Label
    Friend WithEvents txtMidCode As System.Windows.Forms.TextBox
    Friend WithEvents lblActCode As System.Windows.Forms.Label
    Friend WithEvents txtActCode As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button

End Class
End Namespace
