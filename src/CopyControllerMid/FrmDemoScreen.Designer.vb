Namespace CopyControllerMid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDemoScreen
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
        Me.LblDemoCopy = New System.Windows.Forms.Label()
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
        'LblDemoCopy
        '
        Me.LblDemoCopy.Location = New System.Drawing.Point(12, 44)
        Me.LblDemoCopy.Name = "LblDemoCopy"
        Me.LblDemoCopy.Size = New System.Drawing.Size(296, 40)
        Me.LblDemoCopy.TabIndex = 1
        Me.LblDemoCopy.Text = "Demo copy: this control is not activated on this machine."
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(233, 92)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        '
        'FrmDemoScreen
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 127)
        Me.Controls.Add(Me.lblCopyControlerVer)
        Me.Controls.Add(Me.LblDemoCopy)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmDemoScreen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCopyControlerVer As System.Windows.Forms.Label
    Friend WithEvents LblDemoCopy As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button

End Class
End Namespace
