<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAskPhone
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NO = New System.Windows.Forms.Button
        Me.YES = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.LabelNumber = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'NO
        '
        Me.NO.Location = New System.Drawing.Point(6, 65)
        Me.NO.Name = "NO"
        Me.NO.Size = New System.Drawing.Size(80, 80)
        Me.NO.TabIndex = 1
        Me.NO.Text = "NO"
        '
        'YES
        '
        Me.YES.Location = New System.Drawing.Point(92, 65)
        Me.YES.Name = "YES"
        Me.YES.Size = New System.Drawing.Size(80, 80)
        Me.YES.TabIndex = 2
        Me.YES.Text = "YES"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(166, 16)
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelNumber
        '
        Me.LabelNumber.Location = New System.Drawing.Point(6, 28)
        Me.LabelNumber.Name = "LabelNumber"
        Me.LabelNumber.Size = New System.Drawing.Size(166, 16)
        Me.LabelNumber.Text = "LabelNumber"
        Me.LabelNumber.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FrmAskPhone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(179, 152)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelNumber)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.YES)
        Me.Controls.Add(Me.NO)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimizeBox = False
        Me.Name = "FrmAskPhone"
        Me.Text = "TouchCaller"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NO As System.Windows.Forms.Button
    Friend WithEvents YES As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelNumber As System.Windows.Forms.Label
End Class
