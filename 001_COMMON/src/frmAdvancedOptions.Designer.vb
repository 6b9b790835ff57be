<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedOptions))
        Me.lblAdvanced = New System.Windows.Forms.Label
        Me.lblIntroParagraph = New System.Windows.Forms.Label
        Me.btnGenDB = New System.Windows.Forms.Button
        Me.btnLoadDB = New System.Windows.Forms.Button
        Me.lblGenDBDescription = New System.Windows.Forms.Label
        Me.lblLoadDBDesc = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblAdvanced
        '
        Me.lblAdvanced.AutoSize = True
        Me.lblAdvanced.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvanced.Location = New System.Drawing.Point(10, 9)
        Me.lblAdvanced.Name = "lblAdvanced"
        Me.lblAdvanced.Size = New System.Drawing.Size(366, 37)
        Me.lblAdvanced.TabIndex = 0
        Me.lblAdvanced.Text = "ADVANCED OPTIONS"
        '
        'lblIntroParagraph
        '
        Me.lblIntroParagraph.AutoSize = True
        Me.lblIntroParagraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntroParagraph.Location = New System.Drawing.Point(20, 52)
        Me.lblIntroParagraph.MaximumSize = New System.Drawing.Size(350, 0)
        Me.lblIntroParagraph.Name = "lblIntroParagraph"
        Me.lblIntroParagraph.Size = New System.Drawing.Size(326, 26)
        Me.lblIntroParagraph.TabIndex = 1
        Me.lblIntroParagraph.Text = "Advanced Options can be used by system administrators or support personnel to man" & _
            "age Data Entry Software database files. "
        '
        'btnGenDB
        '
        Me.btnGenDB.Location = New System.Drawing.Point(17, 101)
        Me.btnGenDB.Name = "btnGenDB"
        Me.btnGenDB.Size = New System.Drawing.Size(342, 43)
        Me.btnGenDB.TabIndex = 2
        Me.btnGenDB.Text = "&Generate Database File"
        Me.btnGenDB.UseVisualStyleBackColor = True
        '
        'btnLoadDB
        '
        Me.btnLoadDB.Location = New System.Drawing.Point(17, 211)
        Me.btnLoadDB.Name = "btnLoadDB"
        Me.btnLoadDB.Size = New System.Drawing.Size(342, 43)
        Me.btnLoadDB.TabIndex = 3
        Me.btnLoadDB.Text = "&Load Database File"
        Me.btnLoadDB.UseVisualStyleBackColor = True
        '
        'lblGenDBDescription
        '
        Me.lblGenDBDescription.AutoSize = True
        Me.lblGenDBDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenDBDescription.Location = New System.Drawing.Point(14, 158)
        Me.lblGenDBDescription.MaximumSize = New System.Drawing.Size(350, 0)
        Me.lblGenDBDescription.Name = "lblGenDBDescription"
        Me.lblGenDBDescription.Size = New System.Drawing.Size(327, 26)
        Me.lblGenDBDescription.TabIndex = 4
        Me.lblGenDBDescription.Text = "'Generate Database File' will allow you to save a current submission database in " & _
            "*.SDF format to a directory of your choosing."
        '
        'lblLoadDBDesc
        '
        Me.lblLoadDBDesc.AutoSize = True
        Me.lblLoadDBDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadDBDesc.Location = New System.Drawing.Point(14, 270)
        Me.lblLoadDBDesc.MaximumSize = New System.Drawing.Size(350, 0)
        Me.lblLoadDBDesc.Name = "lblLoadDBDesc"
        Me.lblLoadDBDesc.Size = New System.Drawing.Size(330, 52)
        Me.lblLoadDBDesc.TabIndex = 5
        Me.lblLoadDBDesc.Text = resources.GetString("lblLoadDBDesc.Text")
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(17, 343)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(342, 26)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmAdvancedOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(389, 381)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblLoadDBDesc)
        Me.Controls.Add(Me.lblGenDBDescription)
        Me.Controls.Add(Me.btnLoadDB)
        Me.Controls.Add(Me.btnGenDB)
        Me.Controls.Add(Me.lblIntroParagraph)
        Me.Controls.Add(Me.lblAdvanced)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Advanced Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAdvanced As System.Windows.Forms.Label
    Friend WithEvents lblIntroParagraph As System.Windows.Forms.Label
    Friend WithEvents btnGenDB As System.Windows.Forms.Button
    Friend WithEvents btnLoadDB As System.Windows.Forms.Button
    Friend WithEvents lblGenDBDescription As System.Windows.Forms.Label
    Friend WithEvents lblLoadDBDesc As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
