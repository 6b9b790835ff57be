<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoadDB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLoadDB))
        Me.lblLoadDBFile = New System.Windows.Forms.Label()
        Me.lblIntroParagraph = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSelectedLocation = New System.Windows.Forms.Label()
        Me.btnBegin = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLoadDBFile
        '
        Me.lblLoadDBFile.AutoSize = True
        Me.lblLoadDBFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadDBFile.Location = New System.Drawing.Point(42, 9)
        Me.lblLoadDBFile.Name = "lblLoadDBFile"
        Me.lblLoadDBFile.Size = New System.Drawing.Size(323, 31)
        Me.lblLoadDBFile.TabIndex = 2
        Me.lblLoadDBFile.Text = "LOAD DATABASE FILE"
        '
        'lblIntroParagraph
        '
        Me.lblIntroParagraph.AutoSize = True
        Me.lblIntroParagraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntroParagraph.Location = New System.Drawing.Point(12, 51)
        Me.lblIntroParagraph.MaximumSize = New System.Drawing.Size(400, 0)
        Me.lblIntroParagraph.Name = "lblIntroParagraph"
        Me.lblIntroParagraph.Size = New System.Drawing.Size(380, 65)
        Me.lblIntroParagraph.TabIndex = 3
        Me.lblIntroParagraph.Text = resources.GetString("lblIntroParagraph.Text")
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(34, 119)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(331, 31)
        Me.btnBrowse.TabIndex = 5
        Me.btnBrowse.Text = "B&rowse for File"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 169)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Selected File:"
        '
        'lblSelectedLocation
        '
        Me.lblSelectedLocation.AutoSize = True
        Me.lblSelectedLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedLocation.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblSelectedLocation.Location = New System.Drawing.Point(88, 169)
        Me.lblSelectedLocation.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lblSelectedLocation.Name = "lblSelectedLocation"
        Me.lblSelectedLocation.Size = New System.Drawing.Size(97, 13)
        Me.lblSelectedLocation.TabIndex = 11
        Me.lblSelectedLocation.Text = "Not Yet Selected..."
        '
        'btnBegin
        '
        Me.btnBegin.Enabled = False
        Me.btnBegin.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBegin.Location = New System.Drawing.Point(34, 208)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(331, 74)
        Me.btnBegin.TabIndex = 13
        Me.btnBegin.Text = "&Begin"
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(144, 298)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(122, 31)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmLoadDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 341)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBegin)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblSelectedLocation)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.lblIntroParagraph)
        Me.Controls.Add(Me.lblLoadDBFile)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoadDB"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Load Database File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLoadDBFile As System.Windows.Forms.Label
    Friend WithEvents lblIntroParagraph As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblSelectedLocation As System.Windows.Forms.Label
    Friend WithEvents btnBegin As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
