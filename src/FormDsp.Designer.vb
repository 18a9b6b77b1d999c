<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDsp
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
        Me.LsPlugins = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LsAllPlugins = New System.Windows.Forms.ListBox()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.BtDspDown = New System.Windows.Forms.Button()
        Me.BtDspUp = New System.Windows.Forms.Button()
        Me.BRefreshDsp = New System.Windows.Forms.Button()
        Me.BtRemovePlugin = New System.Windows.Forms.Button()
        Me.BtAddPlugin = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LsPlugins
        '
        Me.LsPlugins.FormattingEnabled = True
        Me.LsPlugins.Location = New System.Drawing.Point(11, 214)
        Me.LsPlugins.Name = "LsPlugins"
        Me.LsPlugins.Size = New System.Drawing.Size(306, 95)
        Me.LsPlugins.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnCancel)
        Me.GroupBox1.Controls.Add(Me.BtnSave)
        Me.GroupBox1.Controls.Add(Me.BtDspDown)
        Me.GroupBox1.Controls.Add(Me.BtDspUp)
        Me.GroupBox1.Controls.Add(Me.LsPlugins)
        Me.GroupBox1.Controls.Add(Me.BRefreshDsp)
        Me.GroupBox1.Controls.Add(Me.BtRemovePlugin)
        Me.GroupBox1.Controls.Add(Me.BtAddPlugin)
        Me.GroupBox1.Controls.Add(Me.LsAllPlugins)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(412, 393)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plugins"
        '
        'LsAllPlugins
        '
        Me.LsAllPlugins.FormattingEnabled = True
        Me.LsAllPlugins.Location = New System.Drawing.Point(11, 28)
        Me.LsAllPlugins.Name = "LsAllPlugins"
        Me.LsAllPlugins.Size = New System.Drawing.Size(387, 108)
        Me.LsAllPlugins.TabIndex = 0
        '
        'BtnCancel
        '
        Me.BtnCancel.Image = My.Resources.Resources._16x16fileclose
        Me.BtnCancel.Location = New System.Drawing.Point(323, 345)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 37)
        Me.BtnCancel.TabIndex = 8
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Image = My.Resources.Resources._16x16Check
        Me.BtnSave.Location = New System.Drawing.Point(242, 345)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(75, 37)
        Me.BtnSave.TabIndex = 7
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'BtDspDown
        '
        Me.BtDspDown.Image = My.Resources.Resources.down
        Me.BtDspDown.Location = New System.Drawing.Point(323, 272)
        Me.BtDspDown.Name = "BtDspDown"
        Me.BtDspDown.Size = New System.Drawing.Size(75, 37)
        Me.BtDspDown.TabIndex = 6
        Me.BtDspDown.UseVisualStyleBackColor = True
        '
        'BtDspUp
        '
        Me.BtDspUp.Image = My.Resources.Resources.up
        Me.BtDspUp.Location = New System.Drawing.Point(323, 214)
        Me.BtDspUp.Name = "BtDspUp"
        Me.BtDspUp.Size = New System.Drawing.Size(75, 37)
        Me.BtDspUp.TabIndex = 5
        Me.BtDspUp.UseVisualStyleBackColor = True
        '
        'BRefreshDsp
        '
        Me.BRefreshDsp.Image = My.Resources.Resources._loop
        Me.BRefreshDsp.Location = New System.Drawing.Point(206, 153)
        Me.BRefreshDsp.Name = "BRefreshDsp"
        Me.BRefreshDsp.Size = New System.Drawing.Size(192, 37)
        Me.BRefreshDsp.TabIndex = 3
        Me.BRefreshDsp.UseVisualStyleBackColor = True
        '
        'BtRemovePlugin
        '
        Me.BtRemovePlugin.Image = My.Resources.Resources._16x16Close
        Me.BtRemovePlugin.Location = New System.Drawing.Point(109, 155)
        Me.BtRemovePlugin.Name = "BtRemovePlugin"
        Me.BtRemovePlugin.Size = New System.Drawing.Size(75, 35)
        Me.BtRemovePlugin.TabIndex = 2
        Me.BtRemovePlugin.UseVisualStyleBackColor = True
        '
        'BtAddPlugin
        '
        Me.BtAddPlugin.Image = My.Resources.Resources._16x16Add
        Me.BtAddPlugin.Location = New System.Drawing.Point(11, 155)
        Me.BtAddPlugin.Name = "BtAddPlugin"
        Me.BtAddPlugin.Size = New System.Drawing.Size(75, 35)
        Me.BtAddPlugin.TabIndex = 1
        Me.BtAddPlugin.UseVisualStyleBackColor = True
        '
        'FormDsp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(423, 413)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FormDsp"
        Me.ShowIcon = False
        Me.Text = "DSP Host"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtDspDown As System.Windows.Forms.Button
    Friend WithEvents BtDspUp As System.Windows.Forms.Button
    Friend WithEvents LsPlugins As System.Windows.Forms.ListBox
    Friend WithEvents BRefreshDsp As System.Windows.Forms.Button
    Friend WithEvents BtRemovePlugin As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtAddPlugin As System.Windows.Forms.Button
    Friend WithEvents LsAllPlugins As System.Windows.Forms.ListBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
