<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.UiButton1 = New Janus.Windows.EditControls.UIButton
        Me.UiComboBox1 = New Janus.Windows.EditControls.UIComboBox
        Me.UiProgressBar1 = New Janus.Windows.EditControls.UIProgressBar
        Me.GridEX1 = New Janus.Windows.GridEX.GridEX
        Me.UiCheckBox1 = New Janus.Windows.EditControls.UICheckBox
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UiButton1
        '
        Me.UiButton1.Location = New System.Drawing.Point(190, 253)
        Me.UiButton1.Name = "UiButton1"
        Me.UiButton1.Size = New System.Drawing.Size(75, 23)
        Me.UiButton1.TabIndex = 0
        Me.UiButton1.Text = "UiButton1"
        '
        'UiComboBox1
        '
        Me.UiComboBox1.Location = New System.Drawing.Point(173, 360)
        Me.UiComboBox1.Name = "UiComboBox1"
        Me.UiComboBox1.Size = New System.Drawing.Size(103, 20)
        Me.UiComboBox1.TabIndex = 1
        Me.UiComboBox1.Text = "UiComboBox1"
        '
        'UiProgressBar1
        '
        Me.UiProgressBar1.Location = New System.Drawing.Point(123, 153)
        Me.UiProgressBar1.Name = "UiProgressBar1"
        Me.UiProgressBar1.Size = New System.Drawing.Size(75, 23)
        Me.UiProgressBar1.TabIndex = 2
        '
        'GridEX1
        '
        Me.GridEX1.Location = New System.Drawing.Point(595, 216)
        Me.GridEX1.Name = "GridEX1"
        Me.GridEX1.Size = New System.Drawing.Size(400, 376)
        Me.GridEX1.TabIndex = 3
        '
        'UiCheckBox1
        '
        Me.UiCheckBox1.Location = New System.Drawing.Point(173, 228)
        Me.UiCheckBox1.Name = "UiCheckBox1"
        Me.UiCheckBox1.Size = New System.Drawing.Size(8, 8)
        Me.UiCheckBox1.TabIndex = 4
        Me.UiCheckBox1.Text = "UiCheckBox1"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.UiCheckBox1)
        Me.Controls.Add(Me.GridEX1)
        Me.Controls.Add(Me.UiProgressBar1)
        Me.Controls.Add(Me.UiComboBox1)
        Me.Controls.Add(Me.UiButton1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UiButton1 As Janus.Windows.EditControls.UIButton
    Friend WithEvents UiComboBox1 As Janus.Windows.EditControls.UIComboBox
    Friend WithEvents UiProgressBar1 As Janus.Windows.EditControls.UIProgressBar
    Friend WithEvents GridEX1 As Janus.Windows.GridEX.GridEX
    Friend WithEvents UiCheckBox1 As Janus.Windows.EditControls.UICheckBox

End Class
