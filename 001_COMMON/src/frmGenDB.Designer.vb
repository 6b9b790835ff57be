Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenDB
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
        Me.lblGenDB = New System.Windows.Forms.Label()
        Me.lblIntroParagraph = New System.Windows.Forms.Label()
        Me.cboSubmissions = New System.Windows.Forms.ComboBox()
        Me.btnSelectSaveLoc = New System.Windows.Forms.Button()
        Me.btnBegin = New System.Windows.Forms.Button()
        Me.lblSelectSub = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSelectedLocation = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.folderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblGenDB
        '
        Me.lblGenDB.AutoSize = True
        Me.lblGenDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenDB.Location = New System.Drawing.Point(4, 9)
        Me.lblGenDB.Name = "lblGenDB"
        Me.lblGenDB.Size = New System.Drawing.Size(403, 31)
        Me.lblGenDB.TabIndex = 1
        Me.lblGenDB.Text = "GENERATE DATABASE FILE"
        '
        'lblIntroParagraph
        '
        Me.lblIntroParagraph.AutoSize = True
        Me.lblIntroParagraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntroParagraph.Location = New System.Drawing.Point(12, 56)
        Me.lblIntroParagraph.MaximumSize = New System.Drawing.Size(400, 0)
        Me.lblIntroParagraph.Name = "lblIntroParagraph"
        Me.lblIntroParagraph.Size = New System.Drawing.Size(385, 26)
        Me.lblIntroParagraph.TabIndex = 2
        Me.lblIntroParagraph.Text = "'Generate Database File' will allow you to save a current submission database in " &
"*.SDF format to a directory of your choosing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cboSubmissions
        '
        Me.cboSubmissions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubmissions.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubmissions.FormattingEnabled = True
        Me.cboSubmissions.ItemHeight = 24
        Me.cboSubmissions.Location = New System.Drawing.Point(32, 139)
        Me.cboSubmissions.Name = "cboSubmissions"
        Me.cboSubmissions.Size = New System.Drawing.Size(331, 32)
        Me.cboSubmissions.TabIndex = 3
        '
        'btnSelectSaveLoc
        '
        Me.btnSelectSaveLoc.Location = New System.Drawing.Point(32, 219)
        Me.btnSelectSaveLoc.Name = "btnSelectSaveLoc"
        Me.btnSelectSaveLoc.Size = New System.Drawing.Size(331, 31)
        Me.btnSelectSaveLoc.TabIndex = 4
        Me.btnSelectSaveLoc.Text = "B&rowse"
        Me.btnSelectSaveLoc.UseVisualStyleBackColor = True
        '
        'btnBegin
        '
        Me.btnBegin.Enabled = False
        Me.btnBegin.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBegin.Location = New System.Drawing.Point(32, 330)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(331, 74)
        Me.btnBegin.TabIndex = 5
        Me.btnBegin.Text = "&Begin"
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'lblSelectSub
        '
        Me.lblSelectSub.AutoSize = True
        Me.lblSelectSub.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectSub.Location = New System.Drawing.Point(28, 101)
        Me.lblSelectSub.Name = "lblSelectSub"
        Me.lblSelectSub.Size = New System.Drawing.Size(212, 24)
        Me.lblSelectSub.TabIndex = 6
        Me.lblSelectSub.Text = "1) Select Submission "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 183)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(177, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "2) Select Location"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(28, 303)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 24)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "3) Engage"
        '
        'lblSelectedLocation
        '
        Me.lblSelectedLocation.AutoSize = True
        Me.lblSelectedLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedLocation.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblSelectedLocation.Location = New System.Drawing.Point(90, 253)
        Me.lblSelectedLocation.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lblSelectedLocation.Name = "lblSelectedLocation"
        Me.lblSelectedLocation.Size = New System.Drawing.Size(97, 13)
        Me.lblSelectedLocation.TabIndex = 9
        Me.lblSelectedLocation.Text = "Not Yet Selected..."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(42, 253)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Location:"
        '
        'folderBrowser
        '
        Me.folderBrowser.Description = "Select a location to save the selected submission..."
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(155, 424)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(97, 34)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmGenDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 470)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblSelectedLocation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSelectSub)
        Me.Controls.Add(Me.btnBegin)
        Me.Controls.Add(Me.btnSelectSaveLoc)
        Me.Controls.Add(Me.cboSubmissions)
        Me.Controls.Add(Me.lblIntroParagraph)
        Me.Controls.Add(Me.lblGenDB)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGenDB"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Generate Database File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblGenDB As System.Windows.Forms.Label
    Friend WithEvents lblIntroParagraph As System.Windows.Forms.Label
    Friend WithEvents cboSubmissions As System.Windows.Forms.ComboBox
    Friend WithEvents btnSelectSaveLoc As System.Windows.Forms.Button
    Friend WithEvents btnBegin As System.Windows.Forms.Button
    Friend WithEvents lblSelectSub As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSelectedLocation As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents folderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
