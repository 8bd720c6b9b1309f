Partial Class formMain
    Inherits System.Windows.Forms.Form

#Region " Windows Designer Code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Grid As Janus.Windows.GridEX.GridEX
    Friend WithEvents cmdStart As Janus.Windows.EditControls.UIButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgBar As Janus.Windows.EditControls.UIProgressBar
    Friend WithEvents cmdClear As Janus.Windows.EditControls.UIButton
    Friend WithEvents chkAdd As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents comboManager As Janus.Windows.EditControls.UIComboBox
    Friend WithEvents lblManager As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(formMain))
        Me.Grid = New Janus.Windows.GridEX.GridEX()
        Me.cmdStart = New Janus.Windows.EditControls.UIButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgBar = New Janus.Windows.EditControls.UIProgressBar()
        Me.cmdClear = New Janus.Windows.EditControls.UIButton()
        Me.chkAdd = New Janus.Windows.EditControls.UICheckBox()
        Me.comboManager = New Janus.Windows.EditControls.UIComboBox()
        Me.lblManager = New System.Windows.Forms.Label()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grid.Location = New System.Drawing.Point(8, 8)
        Me.Grid.Name = "Grid"
        Me.Grid.Size = New System.Drawing.Size(584, 400)
        Me.Grid.TabIndex = 0
        '
        'cmdStart
        '
        Me.cmdStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
        Me.cmdStart.Location = New System.Drawing.Point(8, 483)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(584, 24)
        Me.cmdStart.StateStyles.FormatStyle.ForeColor = System.Drawing.Color.Red
        Me.cmdStart.TabIndex = 1
        Me.cmdStart.Text = "Aktuelle Suche mit ausgewählten Kriterien einschränken"
        Me.cmdStart.UseThemes = False
        Me.cmdStart.VisualStyle = CType(5, Janus.Windows.UI.VisualStyle)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 541)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(368, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Benutzerdatensätze sind nicht einschränkbar und werden ignoriert."
        '
        'ProgBar
        '
        Me.ProgBar.Location = New System.Drawing.Point(8, 442)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(584, 12)
        Me.ProgBar.TabIndex = 3
        Me.ProgBar.UseThemes = False
        Me.ProgBar.VisualStyle = CType(5, Janus.Windows.UI.VisualStyle)
        '
        'cmdClear
        '
        Me.cmdClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.Image = CType(resources.GetObject("cmdClear.Image"), System.Drawing.Image)
        Me.cmdClear.Location = New System.Drawing.Point(8, 511)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(584, 24)
        Me.cmdClear.StateStyles.FormatStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdClear.TabIndex = 4
        Me.cmdClear.Text = "Einschränkungen der aktuellen Suche komplett aufheben"
        Me.cmdClear.UseThemes = False
        Me.cmdClear.VisualStyle = CType(5, Janus.Windows.UI.VisualStyle)
        '
        'chkAdd
        '
        Me.chkAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdd.Location = New System.Drawing.Point(8, 461)
        Me.chkAdd.Name = "chkAdd"
        Me.chkAdd.Size = New System.Drawing.Size(376, 16)
        Me.chkAdd.TabIndex = 5
        Me.chkAdd.Text = "Rechte zu den ursprünglichen Rechten hinzufügen "
        Me.chkAdd.UseThemes = False
        Me.chkAdd.VisualStyle = CType(5, Janus.Windows.UI.VisualStyle)
        '
        'comboManager
        '
        Me.comboManager.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.comboManager.Location = New System.Drawing.Point(168, 416)
        Me.comboManager.Name = "comboManager"
        Me.comboManager.Size = New System.Drawing.Size(424, 20)
        Me.comboManager.TabIndex = 6
        Me.comboManager.UseThemes = False
        Me.comboManager.VisualStyle = CType(5, Janus.Windows.UI.VisualStyle)
        '
        'lblManager
        '
        Me.lblManager.BackColor = System.Drawing.Color.Transparent
        Me.lblManager.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblManager.Location = New System.Drawing.Point(8, 419)
        Me.lblManager.Name = "lblManager"
        Me.lblManager.Size = New System.Drawing.Size(160, 16)
        Me.lblManager.TabIndex = 7
        Me.lblManager.Text = "Datensatzverwalter setzen :"
        '
        'formMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(602, 560)
        Me.Controls.Add(Me.lblManager)
        Me.Controls.Add(Me.comboManager)
        Me.Controls.Add(Me.chkAdd)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.Grid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Benutzer und Teams auswählen"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
